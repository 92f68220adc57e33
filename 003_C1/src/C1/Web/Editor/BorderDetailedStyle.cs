/*
 * Holds per-side border color, style and width for an owning control and turns them into CSS. Each
 * of the twelve properties reads and writes an entry in a StateBag handed in by the owner, so an
 * unset side reads back as Color.Empty, BorderStyle.NotSet or Unit.Empty. StyleString,
 * AddAttributesToRender and ApplyToCssStyles send every side through shared helpers. Those helpers
 * emit one shorthand declaration when color, style and width are all non-empty, and separate
 * -color, -style and -width declarations otherwise. CopyFrom, MergeWith and Reset work on the same
 * twelve keys and test presence through IsSet rather than by comparing values.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Text;
using System.Web.UI;
using System.Web.UI.WebControls;
using C1.Util.Localization;

namespace C1.Web.Editor
{
    /// <summary>
    /// Keeps no state of its own beyond the owner's bag, so saving and restoring the values depends
    /// on the owner persisting that bag.
    /// </summary>
    [PersistenceMode(PersistenceMode.InnerProperty)]
    [TypeConverter(typeof(ExpandableObjectConverter))]
    [Themeable(true)]
    public class BorderDetailedStyle : Component, IStateManager
    {
        /// <summary>
        /// Shared with the owner, not created here, so writes and Reset's removals change the
        /// owner's bag directly.
        /// </summary>
        private StateBag viewState;

        /// <summary>
        /// The bag must be non-null, because every property reads or writes it and nothing here
        /// checks it.
        /// </summary>
        public BorderDetailedStyle(StateBag ownerViewState)
        {
            viewState = ownerViewState;
        }

        [Themeable(true)]
        [C1Category("Style")]
        [DefaultValue(typeof(Color), "")]
        [NotifyParentProperty(true)]
        [RefreshProperties(RefreshProperties.All)]
        [TypeConverter(typeof(WebColorConverter))]
        [C1Description("BorderDetailedStyle.BorderLeftColor", "Left border color.")]
        public virtual Color BorderLeftColor
        {
            // An entry exists only after a setter, CopyFrom or MergeWith has written it. Assigning
            // Color.Empty still stores an entry, so IsSet turns true even though the value reads
            // the same as unset.
            get { return IsSet("BorderLeftColor") ? (Color)viewState["BorderLeftColor"] : Color.Empty; }
            set { viewState["BorderLeftColor"] = value; }
        }

        [Themeable(true)]
        [C1Category("Style")]
        [DefaultValue(typeof(Color), "")]
        [NotifyParentProperty(true)]
        [RefreshProperties(RefreshProperties.All)]
        [TypeConverter(typeof(WebColorConverter))]
        [C1Description("BorderDetailedStyle.BorderRightColor", "Right border color.")]
        public virtual Color BorderRightColor
        {
            get { return IsSet("BorderRightColor") ? (Color)viewState["BorderRightColor"] : Color.Empty; }
            set { viewState["BorderRightColor"] = value; }
        }

        [Themeable(true)]
        [C1Category("Style")]
        [DefaultValue(typeof(Color), "")]
        [NotifyParentProperty(true)]
        [RefreshProperties(RefreshProperties.All)]
        [TypeConverter(typeof(WebColorConverter))]
        [C1Description("BorderDetailedStyle.BorderTopColor", "Top border color.")]
        public virtual Color BorderTopColor
        {
            get { return IsSet("BorderTopColor") ? (Color)viewState["BorderTopColor"] : Color.Empty; }
            set { viewState["BorderTopColor"] = value; }
        }

        [Themeable(true)]
        [C1Category("Style")]
        [DefaultValue(typeof(Color), "")]
        [NotifyParentProperty(true)]
        [RefreshProperties(RefreshProperties.All)]
        [TypeConverter(typeof(WebColorConverter))]
        [C1Description("BorderDetailedStyle.BorderBottomColor", "Bottom border color.")]
        public virtual Color BorderBottomColor
        {
            get { return IsSet("BorderBottomColor") ? (Color)viewState["BorderBottomColor"] : Color.Empty; }
            set { viewState["BorderBottomColor"] = value; }
        }

        [Themeable(true)]
        [C1Category("Style")]
        [DefaultValue(BorderStyle.NotSet)]
        [NotifyParentProperty(true)]
        [RefreshProperties(RefreshProperties.All)]
        [C1Description("BorderDetailedStyle.BorderLeftStyle", "Left border style.")]
        public virtual BorderStyle BorderLeftStyle
        {
            // Follows the same pattern as the colors. Storing NotSet explicitly counts as set, so
            // MergeWith will no longer fill this side's style from another instance.
            get { return IsSet("BorderLeftStyle") ? (BorderStyle)viewState["BorderLeftStyle"] : BorderStyle.NotSet; }
            set { viewState["BorderLeftStyle"] = value; }
        }

        [Themeable(true)]
        [C1Category("Style")]
        [DefaultValue(BorderStyle.NotSet)]
        [NotifyParentProperty(true)]
        [RefreshProperties(RefreshProperties.All)]
        [C1Description("BorderDetailedStyle.BorderRightStyle", "Right border style.")]
        public virtual BorderStyle BorderRightStyle
        {
            get { return IsSet("BorderRightStyle") ? (BorderStyle)viewState["BorderRightStyle"] : BorderStyle.NotSet; }
            set { viewState["BorderRightStyle"] = value; }
        }

        [Themeable(true)]
        [C1Category("Style")]
        [DefaultValue(BorderStyle.NotSet)]
        [NotifyParentProperty(true)]
        [RefreshProperties(RefreshProperties.All)]
        [C1Description("BorderDetailedStyle.BorderTopStyle", "Top border style.")]
        public virtual BorderStyle BorderTopStyle
        {
            get { return IsSet("BorderTopStyle") ? (BorderStyle)viewState["BorderTopStyle"] : BorderStyle.NotSet; }
            set { viewState["BorderTopStyle"] = value; }
        }

        [Themeable(true)]
        [C1Category("Style")]
        [DefaultValue(BorderStyle.NotSet)]
        [NotifyParentProperty(true)]
        [RefreshProperties(RefreshProperties.All)]
        [C1Description("BorderDetailedStyle.BorderBottomStyle", "Bottom border style.")]
        public virtual BorderStyle BorderBottomStyle
        {
            get { return IsSet("BorderBottomStyle") ? (BorderStyle)viewState["BorderBottomStyle"] : BorderStyle.NotSet; }
            set { viewState["BorderBottomStyle"] = value; }
        }

        [Themeable(true)]
        [C1Category("Style")]
        [DefaultValue(typeof(Unit), "")]
        [NotifyParentProperty(true)]
        [RefreshProperties(RefreshProperties.All)]
        [C1Description("BorderDetailedStyle.BorderLeftWidth", "Left border width.")]
        public virtual Unit BorderLeftWidth
        {
            get { return IsSet("BorderLeftWidth") ? (Unit)viewState["BorderLeftWidth"] : Unit.Empty; }
            set
            {
                // A negative width is discarded silently and the earlier value, or the unset
                // state, stays. For example, Unit.Pixel(-2) leaves BorderLeftWidth unchanged,
                // while a zero width is stored.
                if (value.Value < 0d)
                {
                    return;
                }
                viewState["BorderLeftWidth"] = value;
            }
        }

        [Themeable(true)]
        [C1Category("Style")]
        [DefaultValue(typeof(Unit), "")]
        [NotifyParentProperty(true)]
        [RefreshProperties(RefreshProperties.All)]
        [C1Description("BorderDetailedStyle.BorderRightWidth", "Right border width.")]
        public virtual Unit BorderRightWidth
        {
            get { return IsSet("BorderRightWidth") ? (Unit)viewState["BorderRightWidth"] : Unit.Empty; }
            set
            {
                // Follows the same negative-width rule as BorderLeftWidth.
                if (value.Value < 0d)
                {
                    return;
                }
                viewState["BorderRightWidth"] = value;
            }
        }

        [Themeable(true)]
        [C1Category("Style")]
        [DefaultValue(typeof(Unit), "")]
        [NotifyParentProperty(true)]
        [RefreshProperties(RefreshProperties.All)]
        [C1Description("BorderDetailedStyle.BorderTopWidth", "Top border width.")]
        public virtual Unit BorderTopWidth
        {
            get { return IsSet("BorderTopWidth") ? (Unit)viewState["BorderTopWidth"] : Unit.Empty; }
            set
            {
                // Follows the same negative-width rule as BorderLeftWidth.
                if (value.Value < 0d)
                {
                    return;
                }
                viewState["BorderTopWidth"] = value;
            }
        }

        [Themeable(true)]
        [C1Category("Style")]
        [DefaultValue(typeof(Unit), "")]
        [NotifyParentProperty(true)]
        [RefreshProperties(RefreshProperties.All)]
        [C1Description("BorderDetailedStyle.BorderBottomWidth", "Bottom border width.")]
        public virtual Unit BorderBottomWidth
        {
            get { return IsSet("BorderBottomWidth") ? (Unit)viewState["BorderBottomWidth"] : Unit.Empty; }
            set
            {
                // Follows the same negative-width rule as BorderLeftWidth.
                if (value.Value < 0d)
                {
                    return;
                }
                viewState["BorderBottomWidth"] = value;
            }
        }

        [C1Description("BorderDetailedStyle.StyleString", "Represent resulting string that will apply to style HTML attribute.")]
        [C1Category("Style")]
        public string StyleString
        {
            // A null condition table skips nothing, so all four sides are included; ToString
            // returns this same text.
            get { return StyleStringUsingConditionParams(null); }
        }

        /// <summary>
        /// Builds inline style text in left, right, top, bottom order, with each declaration ending
        /// in a semicolon and no spaces between them. A complete side becomes one shorthand: left
        /// color #336699, style Solid and width 1px give "border-left:1px Solid #336699;". A side
        /// with only a 2px width gives "border-left-width:2px;". With nothing set, the result is an
        /// empty string.
        /// </summary>
        public virtual string StyleStringUsingConditionParams(Hashtable aConditionParams)
        {
            if (aConditionParams == null)
            {
                // Replacing null with an empty table lets the lookups below run unchanged, and
                // then no side is skipped.
                aConditionParams = new Hashtable();
            }
            StringBuilder result = new StringBuilder();
            // Only a non-null value under the key matters, so a stored value of false still skips
            // this side.
            if (aConditionParams["skip-border-left"] == null)
            {
                AppendSide(result, "border-left", BorderLeftColor, BorderLeftStyle, BorderLeftWidth);
            }
            if (aConditionParams["skip-border-right"] == null)
            {
                AppendSide(result, "border-right", BorderRightColor, BorderRightStyle, BorderRightWidth);
            }
            if (aConditionParams["skip-border-top"] == null)
            {
                AppendSide(result, "border-top", BorderTopColor, BorderTopStyle, BorderTopWidth);
            }
            if (aConditionParams["skip-border-bottom"] == null)
            {
                AppendSide(result, "border-bottom", BorderBottomColor, BorderBottomStyle, BorderBottomWidth);
            }
            return result.ToString();
        }

        /// <summary>
        /// Emits the same per-side choice as StyleStringUsingConditionParams and honors the same
        /// skip keys. The declarations are added as style attributes on the writer through
        /// StyleHelper instead of being built into a string.
        /// </summary>
        public virtual void AddAttributesToRender(HtmlTextWriter w, WebControl owner, Hashtable aConditionParams)
        {
            // Any exception raised while adding the sides is caught and not rethrown. Sides after
            // the one that raised it are then not added.
            try
            {
                // A null writer ends the call with nothing added.
                if (w == null)
                {
                    return;
                }
                if (aConditionParams == null)
                {
                    aConditionParams = new Hashtable();
                }
                if (aConditionParams["skip-border-left"] == null)
                {
                    RenderSide(w, "border-left", BorderLeftColor, BorderLeftStyle, BorderLeftWidth);
                }
                if (aConditionParams["skip-border-right"] == null)
                {
                    RenderSide(w, "border-right", BorderRightColor, BorderRightStyle, BorderRightWidth);
                }
                if (aConditionParams["skip-border-top"] == null)
                {
                    RenderSide(w, "border-top", BorderTopColor, BorderTopStyle, BorderTopWidth);
                }
                if (aConditionParams["skip-border-bottom"] == null)
                {
                    RenderSide(w, "border-bottom", BorderBottomColor, BorderBottomStyle, BorderBottomWidth);
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Passes a null table, so every side is rendered.
        /// </summary>
        public virtual void AddAttributesToRender(HtmlTextWriter w, WebControl owner)
        {
            AddAttributesToRender(w, owner, null);
        }

        /// <summary>
        /// Moves any general border-color, border-style or border-width in the collection onto the
        /// four sides. The general entries are read and removed first, and each side uses the
        /// removed value only for a part it lacks. For example, with border-color:red in the
        /// collection and only a 2px left width set here, the left side gets border-left-color:red
        /// and border-left-width:2px, and border-color is gone.
        /// </summary>
        internal void ApplyToCssStyles(CssStyleCollection styles, IUrlResolutionService urlResolver)
        {
            // These are read before the removals below, which would otherwise lose them. A null
            // means the collection held no such entry.
            string oldColor = styles[HtmlTextWriterStyle.BorderColor];
            string oldStyle = styles[HtmlTextWriterStyle.BorderStyle];
            string oldWidth = styles[HtmlTextWriterStyle.BorderWidth];
            if (oldColor != null)
            {
                styles.Remove(HtmlTextWriterStyle.BorderColor);
            }
            if (oldStyle != null)
            {
                styles.Remove(HtmlTextWriterStyle.BorderStyle);
            }
            if (oldWidth != null)
            {
                styles.Remove(HtmlTextWriterStyle.BorderWidth);
            }
            // Every side gets the same three fallbacks, so a general value is copied to all four
            // sides except for parts a side supplies itself or sides that are complete.
            ApplySide(styles, "border-left", BorderLeftColor, BorderLeftStyle, BorderLeftWidth, oldColor, oldStyle, oldWidth);
            ApplySide(styles, "border-right", BorderRightColor, BorderRightStyle, BorderRightWidth, oldColor, oldStyle, oldWidth);
            ApplySide(styles, "border-top", BorderTopColor, BorderTopStyle, BorderTopWidth, oldColor, oldStyle, oldWidth);
            ApplySide(styles, "border-bottom", BorderBottomColor, BorderBottomStyle, BorderBottomWidth, oldColor, oldStyle, oldWidth);
        }

        /// <summary>
        /// Overwrites entries here only for the keys the source has set; keys unset in the source
        /// keep their current values. The values pass through the setters, so the negative-width
        /// check applies again.
        /// </summary>
        public void CopyFrom(BorderDetailedStyle s)
        {
            if (s == null)
            {
                return;
            }
            if (s.IsSet("BorderLeftColor")) BorderLeftColor = s.BorderLeftColor;
            if (s.IsSet("BorderRightColor")) BorderRightColor = s.BorderRightColor;
            if (s.IsSet("BorderTopColor")) BorderTopColor = s.BorderTopColor;
            if (s.IsSet("BorderBottomColor")) BorderBottomColor = s.BorderBottomColor;
            if (s.IsSet("BorderLeftStyle")) BorderLeftStyle = s.BorderLeftStyle;
            if (s.IsSet("BorderRightStyle")) BorderRightStyle = s.BorderRightStyle;
            if (s.IsSet("BorderTopStyle")) BorderTopStyle = s.BorderTopStyle;
            if (s.IsSet("BorderBottomStyle")) BorderBottomStyle = s.BorderBottomStyle;
            if (s.IsSet("BorderLeftWidth")) BorderLeftWidth = s.BorderLeftWidth;
            if (s.IsSet("BorderRightWidth")) BorderRightWidth = s.BorderRightWidth;
            if (s.IsSet("BorderTopWidth")) BorderTopWidth = s.BorderTopWidth;
            if (s.IsSet("BorderBottomWidth")) BorderBottomWidth = s.BorderBottomWidth;
        }

        /// <summary>
        /// Fills only the gaps. A key is copied when the source has it and this instance does not,
        /// so any value already stored here wins, including an explicitly stored Color.Empty or
        /// NotSet.
        /// </summary>
        public void MergeWith(BorderDetailedStyle s)
        {
            if (s == null)
            {
                return;
            }
            if (s.IsSet("BorderLeftColor") && !IsSet("BorderLeftColor")) BorderLeftColor = s.BorderLeftColor;
            if (s.IsSet("BorderRightColor") && !IsSet("BorderRightColor")) BorderRightColor = s.BorderRightColor;
            if (s.IsSet("BorderTopColor") && !IsSet("BorderTopColor")) BorderTopColor = s.BorderTopColor;
            if (s.IsSet("BorderBottomColor") && !IsSet("BorderBottomColor")) BorderBottomColor = s.BorderBottomColor;
            if (s.IsSet("BorderLeftStyle") && !IsSet("BorderLeftStyle")) BorderLeftStyle = s.BorderLeftStyle;
            if (s.IsSet("BorderRightStyle") && !IsSet("BorderRightStyle")) BorderRightStyle = s.BorderRightStyle;
            if (s.IsSet("BorderTopStyle") && !IsSet("BorderTopStyle")) BorderTopStyle = s.BorderTopStyle;
            if (s.IsSet("BorderBottomStyle") && !IsSet("BorderBottomStyle")) BorderBottomStyle = s.BorderBottomStyle;
            if (s.IsSet("BorderLeftWidth") && !IsSet("BorderLeftWidth")) BorderLeftWidth = s.BorderLeftWidth;
            if (s.IsSet("BorderRightWidth") && !IsSet("BorderRightWidth")) BorderRightWidth = s.BorderRightWidth;
            if (s.IsSet("BorderTopWidth") && !IsSet("BorderTopWidth")) BorderTopWidth = s.BorderTopWidth;
            if (s.IsSet("BorderBottomWidth") && !IsSet("BorderBottomWidth")) BorderBottomWidth = s.BorderBottomWidth;
        }

        /// <summary>
        /// Removes the twelve border keys from the owner's bag so that every property reads as
        /// unset again. Other entries in that bag are left alone.
        /// </summary>
        public void Reset()
        {
            string[] keys =
            {
                "BorderLeftColor", "BorderRightColor", "BorderTopColor", "BorderBottomColor",
                "BorderLeftStyle", "BorderRightStyle", "BorderTopStyle", "BorderBottomStyle",
                "BorderLeftWidth", "BorderRightWidth", "BorderTopWidth", "BorderBottomWidth"
            };
            foreach (string key in keys)
            {
                if (IsSet(key))
                {
                    viewState.Remove(key);
                }
            }
        }

        /// <summary>
        /// Serves as the presence test for the getters, CopyFrom, MergeWith and Reset. It is true
        /// for any non-null entry, whatever its value.
        /// </summary>
        private bool IsSet(string key)
        {
            return viewState[key] != null;
        }

        /// <summary>
        /// Decides whether a side can be written as one shorthand; StyleHelper.IsEmptyValue judges
        /// whether each part is empty.
        /// </summary>
        private static bool IsComplete(Color color, BorderStyle style, Unit width)
        {
            return !StyleHelper.IsEmptyValue(color) && !StyleHelper.IsEmptyValue(style) && !StyleHelper.IsEmptyValue(width);
        }

        /// <summary>
        /// Orders the parts as width, style, color; Unit.Pixel(1), BorderStyle.Dashed and Color.Red
        /// give "1px Dashed Red".
        /// </summary>
        private static string ShorthandValue(Color color, BorderStyle style, Unit width)
        {
            return width.ToString() + " " + style.ToString() + " " + C1WebColorConverter.ToHtmlColor(color);
        }

        /// <summary>
        /// For a side that is not complete, each non-empty part becomes its own declaration. A side
        /// with color and style but no width yields two declarations, and a side with nothing set
        /// yields none.
        /// </summary>
        private static void AppendSide(StringBuilder result, string side, Color color, BorderStyle style, Unit width)
        {
            if (IsComplete(color, style, width))
            {
                result.Append(side + ":" + ShorthandValue(color, style, width) + ";");
                return;
            }
            if (!StyleHelper.IsEmptyValue(color))
            {
                result.Append(side + "-color:" + C1WebColorConverter.ToHtmlColor(color) + ";");
            }
            if (!StyleHelper.IsEmptyValue(style))
            {
                result.Append(side + "-style:" + style.ToString() + ";");
            }
            if (!StyleHelper.IsEmptyValue(width))
            {
                result.Append(side + "-width:" + width.ToString() + ";");
            }
        }

        /// <summary>
        /// Makes the same shorthand-or-parts choice as AppendSide, but passes property names and
        /// values to the writer without colons or semicolons.
        /// </summary>
        private static void RenderSide(HtmlTextWriter w, string side, Color color, BorderStyle style, Unit width)
        {
            if (IsComplete(color, style, width))
            {
                StyleHelper.AddStyleAttribute(w, side, ShorthandValue(color, style, width));
                return;
            }
            if (!StyleHelper.IsEmptyValue(color))
            {
                StyleHelper.AddStyleAttribute(w, side + "-color", C1WebColorConverter.ToHtmlColor(color));
            }
            if (!StyleHelper.IsEmptyValue(style))
            {
                StyleHelper.AddStyleAttribute(w, side + "-style", style.ToString());
            }
            if (!StyleHelper.IsEmptyValue(width))
            {
                StyleHelper.AddStyleAttribute(w, side + "-width", width.ToString());
            }
        }

        /// <summary>
        /// Works like AppendSide, except that an empty part falls back to the general value
        /// ApplyToCssStyles removed, when one was present. A complete side ignores the fallbacks.
        /// </summary>
        private static void ApplySide(CssStyleCollection styles, string side, Color color, BorderStyle style, Unit width,
            string fallbackColor, string fallbackStyle, string fallbackWidth)
        {
            if (IsComplete(color, style, width))
            {
                styles.Add(side, ShorthandValue(color, style, width));
                return;
            }
            if (!StyleHelper.IsEmptyValue(color))
            {
                styles.Add(side + "-color", C1WebColorConverter.ToHtmlColor(color));
            }
            else if (fallbackColor != null)
            {
                styles.Add(side + "-color", fallbackColor);
            }
            if (!StyleHelper.IsEmptyValue(style))
            {
                styles.Add(side + "-style", style.ToString());
            }
            else if (fallbackStyle != null)
            {
                styles.Add(side + "-style", fallbackStyle);
            }
            if (!StyleHelper.IsEmptyValue(width))
            {
                styles.Add(side + "-width", width.ToString());
            }
            else if (fallbackWidth != null)
            {
                styles.Add(side + "-width", fallbackWidth);
            }
        }

        public override string ToString()
        {
            return StyleString;
        }

        /// <summary>
        /// Reports false because the values sit in the owner's StateBag; the three methods below
        /// keep no state of their own.
        /// </summary>
        [Browsable(false)]
        public bool IsTrackingViewState
        {
            get { return false; }
        }

        public void LoadViewState(object state)
        {
        }

        public object SaveViewState()
        {
            return new object();
        }

        public void TrackViewState()
        {
        }
    }
}
