/*
 * Holds the six caption parts of a dialog, five CaptionButton objects and one CaptionElement icon,
 * each created on first access with the owner passed to the constructor. View state is a
 * seven-slot array: slot 0 for the base class, then one slot per part in the fixed order close,
 * icon, maximize, minimize, reload, restore, which SaveViewState and LoadViewState must keep in
 * step. SetDirty, TrackViewState and Reset reach only the parts already created, while CopyFrom,
 * MergeWith and the client wrapper go through the getters and so create every part they touch. The
 * nested _CaptionButtons wrapper exposes each part's own client object.
 */
using System.ComponentModel;
using System.Web.UI;
using C1.Util.Localization;
using System.ComponentModel.Design.Serialization;

namespace C1.Web.Editor
{
    [TypeConverter(typeof(CaptionTypeConverter))]
    public class CaptionButtons : ViewStateClass, IC1Style, IClientObjectProvider
    {
        #region ** fields
        /// <summary>
        /// Handed to each part when its getter creates it.
        /// </summary>
        private IC1UrlResolutionService _owner;
        private CaptionButton _closeBtn;
        /// <summary>
        /// The icon is a plain CaptionElement, so it has no HoverImageUrl or Tooltip.
        /// </summary>
        private CaptionElement _icon;
        private CaptionButton _maximizeBtn;
        private CaptionButton _minimizeBtn;
        private CaptionButton _reloadBtn;
        private CaptionButton _restoreBtn;
        #endregion

        internal CaptionButtons(IC1UrlResolutionService owner)
        {
            _owner = owner;
        }

        #region ** properties

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        [C1Description("CaptionButtons.CloseButton", "Button that closes the C1WebDialog.")]
        [PersistenceMode(PersistenceMode.InnerProperty)]
        [NotifyParentProperty(true)]
        [RefreshProperties(RefreshProperties.All)]
        public CaptionButton CloseButton
        {
            // Creates the button on first read; if tracking began earlier it starts tracking now,
            // so later changes to it are recorded and saved.
            get
            {
                if (_closeBtn == null)
                {
                    _closeBtn = new CaptionButton(_owner);
                    if (IsTrackingViewState)
                        ((IStateManager)_closeBtn).TrackViewState();
                }
                return _closeBtn;
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        [C1Description("CaptionButtons.Icon", "An image shown on the left side of the C1WebDialog title area.")]
        [PersistenceMode(PersistenceMode.InnerProperty)]
        [NotifyParentProperty(true)]
        [RefreshProperties(RefreshProperties.All)]
        public CaptionElement Icon
        {
            // Same lazy pattern as CloseButton, but builds a CaptionElement.
            get
            {
                if (_icon == null)
                {
                    _icon = new CaptionElement(_owner);
                    if (IsTrackingViewState)
                        ((IStateManager)_icon).TrackViewState();
                }
                return _icon;
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        [C1Description("CaptionButtons.MaximizeButton", "Button that resizes the C1WebDialog to fit all available space in the browser window.")]
        [PersistenceMode(PersistenceMode.InnerProperty)]
        [NotifyParentProperty(true)]
        [RefreshProperties(RefreshProperties.All)]
        public CaptionButton MaximizeButton
        {
            get
            {
                if (_maximizeBtn == null)
                {
                    _maximizeBtn = new CaptionButton(_owner);
                    if (IsTrackingViewState)
                        ((IStateManager)_maximizeBtn).TrackViewState();
                }
                return _maximizeBtn;
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        [C1Description("CaptionButtons.MinimizeButton", "Button that minimizes the C1WebDialog window.")]
        [PersistenceMode(PersistenceMode.InnerProperty)]
        [NotifyParentProperty(true)]
        [RefreshProperties(RefreshProperties.All)]
        public CaptionButton MinimizeButton
        {
            get
            {
                if (_minimizeBtn == null)
                {
                    _minimizeBtn = new CaptionButton(_owner);
                    if (IsTrackingViewState)
                        ((IStateManager)_minimizeBtn).TrackViewState();
                }
                return _minimizeBtn;
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        [C1Description("CaptionButtons.ReloadButton", "Button that reloads the C1WebDialog content set by the C1WebDialog.ContentUrl property.")]
        [PersistenceMode(PersistenceMode.InnerProperty)]
        [NotifyParentProperty(true)]
        [RefreshProperties(RefreshProperties.All)]
        public CaptionButton ReloadButton
        {
            get
            {
                if (_reloadBtn == null)
                {
                    _reloadBtn = new CaptionButton(_owner);
                    if (IsTrackingViewState)
                        ((IStateManager)_reloadBtn).TrackViewState();
                }
                return _reloadBtn;
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        [C1Description("CaptionButtons.RestoreButton", "Button that is shown instead of the MinimizeButton button or MaximizeButton button of C1WebDialog. Clicking this button restores the window to the previous size.")]
        [PersistenceMode(PersistenceMode.InnerProperty)]
        [NotifyParentProperty(true)]
        [RefreshProperties(RefreshProperties.All)]
        public CaptionButton RestoreButton
        {
            get
            {
                if (_restoreBtn == null)
                {
                    _restoreBtn = new CaptionButton(_owner);
                    if (IsTrackingViewState)
                        ((IStateManager)_restoreBtn).TrackViewState();
                }
                return _restoreBtn;
            }
        }

        #endregion

        #region ** view state

        /// <summary>
        /// Calls SetDirty on the base and on each part already created; parts that are still null
        /// are skipped rather than created.
        /// </summary>
        protected internal override void SetDirty()
        {
            base.SetDirty();
            if (_closeBtn != null)
                _closeBtn.SetDirty();
            if (_icon != null)
                _icon.SetDirty();
            if (_maximizeBtn != null)
                _maximizeBtn.SetDirty();
            if (_minimizeBtn != null)
                _minimizeBtn.SetDirty();
            if (_reloadBtn != null)
                _reloadBtn.SetDirty();
            if (_restoreBtn != null)
                _restoreBtn.SetDirty();
        }

        /// <summary>
        /// Expects the seven-slot array from SaveViewState, in the same slot order. Every part is
        /// created through its getter and given its slot, null slots included, so after a load all
        /// six parts exist. A null saved state skips all of this and leaves the parts as they are.
        /// </summary>
        protected override void LoadViewState(object savedState)
        {
            if (savedState != null)
            {
                object[] states = (object[])savedState;
                base.LoadViewState(states[0]);
                ((IStateManager)CloseButton).LoadViewState(states[1]);
                ((IStateManager)Icon).LoadViewState(states[2]);
                ((IStateManager)MaximizeButton).LoadViewState(states[3]);
                ((IStateManager)MinimizeButton).LoadViewState(states[4]);
                ((IStateManager)ReloadButton).LoadViewState(states[5]);
                ((IStateManager)RestoreButton).LoadViewState(states[6]);
            }
        }

        /// <summary>
        /// Parts never created contribute null without being created. For example, when no part
        /// exists and the base saves null, all seven entries are null and AllIsNull lets the method
        /// return null instead of the array.
        /// </summary>
        protected override object SaveViewState()
        {
            object[] states = new object[] 
				{
					base.SaveViewState(),
					(_closeBtn != null ? ((IStateManager)_closeBtn).SaveViewState() : null),
					(_icon != null ? ((IStateManager)_icon).SaveViewState() : null),
					(_maximizeBtn != null ? ((IStateManager)_maximizeBtn).SaveViewState() : null),
					(_minimizeBtn != null ? ((IStateManager)_minimizeBtn).SaveViewState() : null),
                    (_reloadBtn != null ? ((IStateManager)_reloadBtn).SaveViewState() : null),
                    (_restoreBtn != null ? ((IStateManager)_restoreBtn).SaveViewState() : null)
                };
            return (ViewStateClass.AllIsNull(states) ? null : states);
        }

        /// <summary>
        /// Tracks the base and the parts already created; parts created later are tracked by their
        /// getters through IsTrackingViewState.
        /// </summary>
        protected override void TrackViewState()
        {
            base.TrackViewState();
            if (_closeBtn != null)
                ((IStateManager)_closeBtn).TrackViewState();
            if (_icon != null)
                ((IStateManager)_icon).TrackViewState();
            if (_maximizeBtn != null)
                ((IStateManager)_maximizeBtn).TrackViewState();
            if (_minimizeBtn != null)
                ((IStateManager)_minimizeBtn).TrackViewState();
            if (_reloadBtn != null)
                ((IStateManager)_reloadBtn).TrackViewState();
            if (_restoreBtn != null)
                ((IStateManager)_restoreBtn).TrackViewState();
        }

        #endregion

        #region ** IC1Style members

        /// <summary>
        /// Returns a new wrapper on each call; the wrapper reads the parts only when its properties
        /// are read.
        /// </summary>
        object IClientObjectProvider.Value()
        {
            return new _CaptionButtons(this);
        }

        /// <summary>
        /// Does nothing unless the source is a CaptionButtons, which also rules out null. Each part
        /// copies from the matching source part; the getters on both sides create any missing part,
        /// so after the call all six parts exist on both objects.
        /// </summary>
        public void CopyFrom(object aStyle)
        {
            if (aStyle is CaptionButtons)
            {
                CaptionButtons s = (CaptionButtons)aStyle;
                this.CloseButton.CopyFrom(s.CloseButton);
                this.Icon.CopyFrom(s.Icon);
                this.MaximizeButton.CopyFrom(s.MaximizeButton);
                this.MinimizeButton.CopyFrom(s.MinimizeButton);
                this.ReloadButton.CopyFrom(s.ReloadButton);
                this.RestoreButton.CopyFrom(s.RestoreButton);
            }
        }

        /// <summary>
        /// Pairs parts as CopyFrom does, but each part keeps its own values and takes only those it
        /// lacks; for a CaptionButton that means an empty HoverImageUrl or Tooltip.
        /// </summary>
        public void MergeWith(object aStyle)
        {
            if (aStyle is CaptionButtons)
            {
                CaptionButtons s = (CaptionButtons)aStyle;
                this.CloseButton.MergeWith(s.CloseButton);
                this.Icon.MergeWith(s.Icon);
                this.MaximizeButton.MergeWith(s.MaximizeButton);
                this.MinimizeButton.MergeWith(s.MinimizeButton);
                this.ReloadButton.MergeWith(s.ReloadButton);
                this.RestoreButton.MergeWith(s.RestoreButton);
            }
        }

        /// <summary>
        /// Resets the base and then only the parts already created; missing parts are not created.
        /// </summary>
        public void Reset()
        {
            base.Reset();
            if (_closeBtn != null)
                _closeBtn.Reset();
            if (_icon != null)
                _icon.Reset();
            if (_maximizeBtn != null)
                _maximizeBtn.Reset();
            if (_minimizeBtn != null)
                _minimizeBtn.Reset();
            if (_reloadBtn != null)
                _reloadBtn.Reset();
            if (_restoreBtn != null)
                _restoreBtn.Reset();
        }

        #endregion

        /// <summary>
        /// Each property returns the client object of one part and reads that part through its
        /// getter, so an absent part is created on access.
        /// </summary>
        private class _CaptionButtons
        {
            private CaptionButtons _root;
            public _CaptionButtons(CaptionButtons root)
            {
                _root = root;
            }

            public object closeButton
            {
                get
                {
                    return ((IClientObjectProvider)_root.CloseButton).Value();
                }
            }

            public object icon
            {
                get
                {
                    return ((IClientObjectProvider)_root.Icon).Value();
                }
            }

            public object maximizeButton
            {
                get
                {
                    return ((IClientObjectProvider)_root.MaximizeButton).Value();
                }
            }

            public object minimizeButton
            {
                get
                {
                    return ((IClientObjectProvider)_root.MinimizeButton).Value();
                }
            }

            public object reloadButton
            {
                get
                {
                    return ((IClientObjectProvider)_root.ReloadButton).Value();
                }
            }

            public object restoreButton
            {
                get
                {
                    return ((IClientObjectProvider)_root.RestoreButton).Value();
                }
            }
        }
    }
}
