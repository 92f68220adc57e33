/*
 * Extends CaptionElement with a hover image URL and a tooltip, both kept in the inherited
 * ViewState, and supplies a client-side wrapper that exposes them, resolving the hover URL through
 * the owner's resolution service. CopyFrom overwrites both strings from another CaptionButton,
 * while MergeWith fills only the ones still empty.
 */
using System.ComponentModel;
using System.Drawing.Design;
using System.Web.UI.Design;
using System.Web.UI;
using C1.Util.Localization;

namespace C1.Web.Editor
{
    [TypeConverter(typeof(CaptionTypeConverter))]
    public class CaptionButton : CaptionElement
    {
        internal CaptionButton(IC1UrlResolutionService owner)
            : base(owner)
        {
        }

        [DefaultValue("")]
        [C1Description("CaptionButton.HoverImageUrl", "Gets or sets the location of an image to display when the mouse pointer hovers over the button.")]
        [Editor(typeof(ImageUrlEditor), typeof(UITypeEditor))]
        [NotifyParentProperty(true)]
        [RefreshProperties(RefreshProperties.All)]
        public string HoverImageUrl
        {
            // An unset key reads as an empty string, which is also the value MergeWith treats as
            // not set.
            get
            { return (string)(ViewState["HoverImageUrl"] ?? string.Empty); }
            set
            { ViewState["HoverImageUrl"] = value; }
        }

        [DefaultValue("")]
        [C1Description("CaptionButton.Tooltip", "Gets or sets the text displayed when the mouse pointer hovers over the button.")]
        [NotifyParentProperty(true)]
        [RefreshProperties(RefreshProperties.All)]
        public string Tooltip
        {
            get
            { return (string)(ViewState["Tooltip"] ?? string.Empty); }
            set
            { ViewState["Tooltip"] = value; }
        }

        /// <summary>
        /// Each read builds a new _CaptionButton over the owner and this button; nothing is cached.
        /// </summary>
        internal override object ClientObj
        {
            get
            {
                return new CaptionButton._CaptionButton(_owner, this);
            }
        }

        #region ** IC1Style interface

        /// <summary>
        /// The base part runs for any source. The two strings are copied only from a CaptionButton,
        /// and they overwrite this button's values even when the source's are empty.
        /// </summary>
        public override void CopyFrom(object aStyle)
        {
            base.CopyFrom(aStyle);
            if (aStyle != null && aStyle is CaptionButton)
            {
                CaptionButton s = (CaptionButton)aStyle;
                HoverImageUrl = s.HoverImageUrl;
                Tooltip = s.Tooltip;
            }
        }

        public override void MergeWith(object aStyle)
        {
            base.MergeWith(aStyle);
            if (aStyle != null && aStyle is CaptionButton)
            {
                CaptionButton s = (CaptionButton)aStyle;
                // Example: if HoverImageUrl is empty and Tooltip already has text, only
                // HoverImageUrl takes the source's value.
                if (HoverImageUrl == string.Empty)
                    HoverImageUrl = s.HoverImageUrl;
                if (Tooltip == string.Empty)
                    Tooltip = s.Tooltip;
            }
        }

        #endregion

        internal class _CaptionButton : _CaptionElement
        {
            public _CaptionButton(IC1UrlResolutionService root, CaptionButton node)
                : base(root, node)
            {
            }

            public string hoverImageUrl
            {
                get
                {
                    // Resolved on each read, so it follows the current HoverImageUrl; the tooltip
                    // below is passed through unchanged.
                    return Resolver.ResolveClientUrlOrResource(((CaptionButton)Node).HoverImageUrl);
                }
            }

            public string tooltip
            {
                get
                {
                    return ((CaptionButton)Node).Tooltip;
                }
            }
        }
    }
}
