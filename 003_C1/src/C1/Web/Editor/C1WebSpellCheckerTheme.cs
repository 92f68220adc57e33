/*
 * Groups seven ExtendedItemStyle objects and one C1WebDialogTheme into one component whose members
 * are created on first access and whose view state is saved, restored and tracked as a unit. The
 * private GetItem switch maps indexes 0 to 7 onto those members and their property names, and
 * Count fixes their number at eight, so the state methods and the IC1Style methods walk members by
 * index instead of naming each one. View state is an object array whose slot 0 holds this
 * component's own StateBag and whose slot n+1 holds member n. CopyFrom and MergeWith read the
 * matching members off another component by reflection, using the names that GetItem returns.
 */
using System.ComponentModel;
using System.Web.UI;
using System.Web.UI.WebControls;

using ExpandableObjectConverter = System.ComponentModel.ExpandableObjectConverter;
using C1.Util.Localization;

namespace C1.Web.Editor
{
	///<summary>
	///Represents the spell checker theme.
	///</summary>
	[PersistenceMode(PersistenceMode.InnerProperty), Themeable(true), TypeConverter(typeof(ExpandableObjectConverter))]
    public class C1WebSpellCheckerTheme : Component, IStateManager, IC1Style
    {
        #region Fields

        // Dialog theme
        private C1WebDialogTheme _theme;
            
        /// <summary>
        /// Created on first read of ViewState; its saved state always goes in slot 0 of the array
        /// built by SaveViewState.
        /// </summary>
        private StateBag _viewState;
        /// <summary>
        /// Set only at the end of IStateManager.TrackViewState; the lazy getters read it so that
        /// members created afterwards start tracking at once and their changes reach the saved
        /// state.
        /// </summary>
        private bool _isTrackingViewState;

        /// <summary>
        /// These seven styles and _theme stay null until their property is read or a GetItem call
        /// with creteDefault true creates them; SaveViewState and TrackViewState skip any that are
        /// still null.
        /// </summary>
        private ExtendedItemStyle _textElements;
        private ExtendedItemStyle _textInputElements;
        private ExtendedItemStyle _textInputElementsDisabled;

        private ExtendedItemStyle _buttonsElements;
        private ExtendedItemStyle _buttonsElementsHot;
        private ExtendedItemStyle _buttonsElementsPressed;
        private ExtendedItemStyle _buttonsElementsDisabled;

        #endregion

        #region Style properties

        ///<summary>
        /// Gets the style that is applied to text elements.
        ///</summary>
        [Themeable(true), Bindable(false)]
        [NotifyParentProperty(true), PersistenceMode(PersistenceMode.InnerProperty)]
        [TypeConverter(typeof(ExpandableObjectConverter))]
        [C1Description("C1WebSpellChecker.TextElementsStyle", "TextElements Style.")]
        [C1Category("Appearance")]
        [Browsable(true)]
        [EditorBrowsable(EditorBrowsableState.Always)]
        public ExtendedItemStyle TextElementsStyle
        {
            // Creates the style on first read. If tracking has already begun, the new style is
            // told to track as well, because otherwise changes made to it during this request
            // would not be recorded and would be missing from the saved view state.
            get
            {
                if (_textElements == null)
                {
                    _textElements = new ExtendedItemStyle();
                    if (IsTrackingViewState)
                        ((IStateManager)_textElements).TrackViewState();
                }
                return _textElements;
            }
        }
        ///<summary>
        /// Gets the style that is applied to text input elements.
        ///</summary>
        [Themeable(true), Bindable(false)]
        [NotifyParentProperty(true), PersistenceMode(PersistenceMode.InnerProperty)]
        [TypeConverter(typeof(ExpandableObjectConverter))]
        [C1Description("C1WebSpellChecker.TextInputElementsStyle", "TextInputElements Style.")]
        [C1Category("Appearance")]
        [Browsable(true)]
        [EditorBrowsable(EditorBrowsableState.Always)]
        public ExtendedItemStyle TextInputElementsStyle
        {
            // Same lazy pattern as TextElementsStyle: created once, and brought into tracking if
            // it appears after TrackViewState ran.
            get
            {
                if (_textInputElements == null)
                {
                    _textInputElements = new ExtendedItemStyle();
                    if (IsTrackingViewState)
                        ((IStateManager)_textInputElements).TrackViewState();
                }
                return _textInputElements;
            }
        }
        ///<summary>
        /// Gets the style that is applied to disabled text input elements.
        ///</summary>
        [Themeable(true), Bindable(false)]
        [NotifyParentProperty(true), PersistenceMode(PersistenceMode.InnerProperty)]
        [TypeConverter(typeof(ExpandableObjectConverter))]
        [C1Description("C1WebSpellChecker.TextInputElementsDisabledStyle", "TextInputElementsDisabled Style.")]
        [C1Category("Appearance")]
        [Browsable(true)]
        [EditorBrowsable(EditorBrowsableState.Always)]
        public ExtendedItemStyle TextInputElementsDisabledStyle
        {
            get
            {
                if (_textInputElementsDisabled == null)
                {
                    _textInputElementsDisabled = new ExtendedItemStyle();
                    if (IsTrackingViewState)
                        ((IStateManager)_textInputElementsDisabled).TrackViewState();
                }
                return _textInputElementsDisabled;
            }
        }

        ///<summary>
        /// Gets the style that is applied to buttons.
        ///</summary>
        [Themeable(true), Bindable(false)]
        [NotifyParentProperty(true), PersistenceMode(PersistenceMode.InnerProperty)]
        [TypeConverter(typeof(ExpandableObjectConverter))]
        [Browsable(true)]
        [EditorBrowsable(EditorBrowsableState.Always)]
        public ExtendedItemStyle ButtonsStyle
        {
            // GetItem index 3 maps here and to the string ButtonsStyle, which CopyFrom and
            // MergeWith look up on the source by reflection, so renaming this property means
            // changing that string too.
            get
            {
                if (_buttonsElements == null)
                {
                    _buttonsElements = new ExtendedItemStyle();
                    if (IsTrackingViewState)
                        ((IStateManager)_buttonsElements).TrackViewState();
                }
                return _buttonsElements;
            }
        }
        ///<summary>
        /// Gets the style that is applied to the buttons when the mouse 
        /// pointer is located over the buttons.
        ///</summary>
        [Themeable(true), Bindable(false)]
        [NotifyParentProperty(true), PersistenceMode(PersistenceMode.InnerProperty)]
        [TypeConverter(typeof(ExpandableObjectConverter))]
        [Browsable(true)]
        [EditorBrowsable(EditorBrowsableState.Always)]
        public ExtendedItemStyle ButtonsHotStyle
        {
            get
            {
                if (_buttonsElementsHot == null)
                {
                    _buttonsElementsHot = new ExtendedItemStyle();
                    if (IsTrackingViewState)
                        ((IStateManager)_buttonsElementsHot).TrackViewState();
                }
                return _buttonsElementsHot;
            }
        }
        ///<summary>
        /// Gets the style that is applied to the buttons when pressed.
        ///</summary>
        [Themeable(true), Bindable(false)]
        [NotifyParentProperty(true), PersistenceMode(PersistenceMode.InnerProperty)]
        [TypeConverter(typeof(ExpandableObjectConverter))]
        [Browsable(true)]
        [EditorBrowsable(EditorBrowsableState.Always)]
        public ExtendedItemStyle ButtonsPressedStyle
        {
            get
            {
                if (_buttonsElementsPressed == null)
                {
                    _buttonsElementsPressed = new ExtendedItemStyle();
                    if (IsTrackingViewState)
                        ((IStateManager)_buttonsElementsPressed).TrackViewState();
                }
                return _buttonsElementsPressed;
            }
        }
        ///<summary>
        /// Gets the style that is applied to disabled buttons.
        ///</summary>
        [Themeable(true), Bindable(false)]
        [NotifyParentProperty(true), PersistenceMode(PersistenceMode.InnerProperty)]
        [TypeConverter(typeof(ExpandableObjectConverter))]
        [Browsable(true)]
        [EditorBrowsable(EditorBrowsableState.Always)]
        public ExtendedItemStyle ButtonsDisabledStyle
        {
            get
            {
                if (_buttonsElementsDisabled == null)
                {
                    _buttonsElementsDisabled = new ExtendedItemStyle();
                    if (IsTrackingViewState)
                        ((IStateManager)_buttonsElementsDisabled).TrackViewState();
                }
                return _buttonsElementsDisabled;
            }
        }

        #endregion

        ///<summary>
        /// Gets the dialog theme.
        ///</summary>
        [Themeable(true), Bindable(false)]
        [NotifyParentProperty(true), PersistenceMode(PersistenceMode.InnerProperty)]
        [TypeConverter(typeof(ExpandableObjectConverter))]
        [C1Description("C1WebEditor.Theme", "Dialog Theme.")]
        [C1Category("Style")]
        [Browsable(true)]
        [EditorBrowsable(EditorBrowsableState.Always)]
        public C1WebDialogTheme DialogTheme
        {
            get
            {
                if (_theme == null)
                {
                    // Built with a null argument; tracking is started for it in the same way as
                    // for the styles, and it is index 7 in GetItem.
                    _theme = new C1WebDialogTheme(null);
                    if (IsTrackingViewState)
                        ((IStateManager)_theme).TrackViewState();
                }
                return _theme;
            }
        }

        /// <summary>
        /// Hidden from the designer and its serializer. When the bag is created after tracking has
        /// begun, this object's whole TrackViewState runs again; that does not recurse, because
        /// _viewState is already assigned by then, and it tracks the new bag and every member
        /// already created.
        /// </summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        internal StateBag ViewState
        {
            get
            {
                if (_viewState == null)
                {
                    // The false argument makes the bag's keys case-sensitive.
                    _viewState = new StateBag(false);
                    if (_isTrackingViewState)
                        ((IStateManager)this).TrackViewState();
                }
                return _viewState;
            }
        }

        private bool IsTrackingViewState
        {
            get { return _isTrackingViewState; }
        }

        #region IStateManager members

        /// <summary>
        /// Reports the same flag as the private IsTrackingViewState property, which the lazy
        /// getters use.
        /// </summary>
        bool IStateManager.IsTrackingViewState
        {
            get { return _isTrackingViewState; }
        }

        /// <summary>
        /// Expects the array produced by SaveViewState and throws on the cast if state is another
        /// type; a null state loads nothing. A member is created only when its slot holds a value,
        /// so members that were never saved stay null. A shorter array ends the loop early: an
        /// array of length 3 loads the bag and members 0 and 1, and leaves members 2 to 7
        /// untouched.
        /// </summary>
        void IStateManager.LoadViewState(object state)
        {
            if (state != null)
            {
                object[] states = (object[])state;
                int cnt = states.Length;

                // The cnt check covers an empty array; a null slot 0 leaves the bag unchanged.
                if (cnt > 0 && states[0] != null)
                    ((IStateManager)ViewState).LoadViewState(states[0]);

                int idx = 0, max = this.Count();
                while (idx < max)
                {
                    if (cnt > idx + 1)
                    {
                        if (states[idx + 1] != null)
                        {
                            // creteDefault true goes through the public getter, so the member is
                            // created and, if tracking is on, tracked before its state is loaded
                            // into it.
                            object obj = GetItem(idx, true);
                            ((IStateManager)obj).LoadViewState(states[idx + 1]);
                        }
                    }
                    else
                        break;
                    idx++;
                }
            }
        }

        /// <summary>
        /// Returns an array of Count() + 1, that is 9, entries even when nothing was set. Reading
        /// ViewState here creates the bag if needed. Members not yet created are fetched with
        /// creteDefault false, come back null and leave their slot null, so saving never creates
        /// them.
        /// </summary>
        object IStateManager.SaveViewState()
        {
            int cnt = this.Count();
            object[] states = new object[cnt + 1];

            states[0] = ((IStateManager)ViewState).SaveViewState();

            for (int idx = 0; idx < cnt; idx++)
            {
                object obj = GetItem(idx, false);
                if (obj != null)
                    states[idx + 1] = ((IStateManager)obj).SaveViewState();
            }

            return states;
        }

        /// <summary>
        /// Tracks the StateBag and each member already created; members created later are tracked
        /// by their getters, which read the flag set at the end of this method.
        /// </summary>
        void IStateManager.TrackViewState()
        {
            ((IStateManager)ViewState).TrackViewState();

            for (int idx = 0, max = this.Count(); idx < max; idx++)
            {
                object obj = GetItem(idx, false);

                if (obj != null)
                    ((IStateManager)obj).TrackViewState();
            }     
            _isTrackingViewState = true;
        } 
        #endregion

        #region IC1Style members

        ///<summary>
        /// Restores the properties of the current object to their default values.
        ///</summary>
        public void Reset()
        {
            // Uses creteDefault true, so all eight members are created before being reset. A
            // member that is a Style uses Style.Reset, one that implements IC1Style uses its own
            // Reset, and a member matching neither is skipped.
            for (int idx = 0, max = this.Count(); idx < max; idx++)
            {
                object obj = GetItem(idx, true);
                if (obj is Style)
                    ((Style)obj).Reset();
                else if (obj is IC1Style)
                    ((IC1Style)obj).Reset();
            }
        }

        ///<summary>
        /// Copies all not null properties from the specified object.
        ///</summary>
        public void CopyFrom(object aStyleTheme)
        {
            // A non-Component argument makes the cast throw. For each member that is a Style or
            // IC1Style, the source's property with the name from GetName is read by reflection;
            // InvokeMember throws if the source type has no such property. A null or mismatched
            // value gives null from the as cast and leaves the member unchanged. For example,
            // index 4 yields ButtonsHotStyle, and the source's ButtonsHotStyle is copied into
            // this.ButtonsHotStyle. All members are created along the way.
            Component styleTheme = (Component)aStyleTheme;
            for (int idx = 0, max = this.Count(); idx < max; idx++)
            {
                object obj = GetItem(idx, true);

                if (obj is Style)
                {
                    string name = GetName(idx);
                    Style src = styleTheme.GetType().InvokeMember(name, System.Reflection.BindingFlags.GetProperty, null, styleTheme, null) as Style;

                    if (src != null)
                        ((Style)obj).CopyFrom(src);
                }
                else if (obj is IC1Style)
                {
                    string name = GetName(idx);
                    IC1Style src = styleTheme.GetType().InvokeMember(name, System.Reflection.BindingFlags.GetProperty, null, styleTheme, null) as IC1Style;

                    if (src != null)
                        ((IC1Style)obj).CopyFrom(src);
                }
            }
        }

        ///<summary>
        /// Copies all the null properties from the specified object.
        ///</summary>
        public void MergeWith(object aStyleTheme)
        {
            // Walks the members as CopyFrom does, with the same cast, lookup by name and skip on a
            // null value, but calls MergeWith, so for a Style member the source only fills
            // properties that the member has not set.
            Component styleTheme = (Component)aStyleTheme;
            for (int idx = 0, max = this.Count(); idx < max; idx++)
            {
                object obj = GetItem(idx, true);

                if (obj is Style)
                {
                    string name = GetName(idx);
                    Style src = styleTheme.GetType().InvokeMember(name, System.Reflection.BindingFlags.GetProperty, null, styleTheme, null) as Style;

                    if (src != null)
                        ((Style)obj).MergeWith(src);
                }
                else if (obj is IC1Style)
                {
                    string name = GetName(idx);
                    IC1Style src = styleTheme.GetType().InvokeMember(name, System.Reflection.BindingFlags.GetProperty, null, styleTheme, null) as IC1Style;

                    if (src != null)
                        ((IC1Style)obj).MergeWith(src);
                }
            }
        }

        #endregion

        #region Theme members enum 
        private object GetItem(int idx, bool creteDefault)
        {
            return GetItem(idx, creteDefault, false);
        }

        /// <summary>
        /// With creteDefault false it returns the backing field, possibly null, and returnName is
        /// ignored. With creteDefault true it returns the property value, created if needed, or
        /// that property's name when returnName is true. Indexes outside 0 to 7 return null. For
        /// example, GetItem(5, true, true) gives ButtonsPressedStyle, while GetItem(5, false) gives
        /// _buttonsElementsPressed as it stands.
        /// </summary>
        private object GetItem(int idx, bool creteDefault, bool returnName)
        {
            switch (idx)
            {
                case 0: return creteDefault ? (returnName ? "TextElementsStyle" : this.TextElementsStyle) : _textElements;
                case 1: return creteDefault ? (returnName ? "TextInputElementsStyle" : this.TextInputElementsStyle) : _textInputElements;
                case 2: return creteDefault ? (returnName ? "TextInputElementsDisabledStyle" : this.TextInputElementsDisabledStyle) : _textInputElementsDisabled;
                case 3: return creteDefault ? (returnName ? "ButtonsStyle" : this.ButtonsStyle) : _buttonsElements;
                case 4: return creteDefault ? (returnName ? "ButtonsHotStyle" : this.ButtonsHotStyle) : _buttonsElementsHot;
                case 5: return creteDefault ? (returnName ? "ButtonsPressedStyle" : this.ButtonsPressedStyle) : _buttonsElementsPressed;
                case 6: return creteDefault ? (returnName ? "ButtonsDisabledStyle" : this.ButtonsDisabledStyle) : _buttonsElementsDisabled;
                case 7: return creteDefault ? (returnName ? "DialogTheme" : this.DialogTheme) : _theme;
                default: return null;
            }
        }

        /// <summary>
        /// Returns null for an index outside 0 to 7.
        /// </summary>
        private string GetName(int idx)
        {
            return (string)GetItem(idx, true, true);
        }

        /// <summary>
        /// Must equal the number of cases in GetItem; SaveViewState sizes its array from it, and
        /// the loops in LoadViewState, TrackViewState, Reset, CopyFrom and MergeWith stop at it.
        /// </summary>
        private int Count()
        {
            return 8;
        }

        #endregion
    }
}
