using System;
using System.Drawing;
using System.ComponentModel;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using C1.Util.Localization;

namespace C1.Web.Editor
{
	/// <summary>
	/// Contains properties, that specify how table cells should look like.
	/// </summary>
	[
	Themeable(true),
	TypeConverter(typeof(ExpandableObjectConverter)),
	PersistenceModeAttribute(PersistenceMode.InnerProperty)
	]
	public class ExtendedItemStyle : TableItemStyle
	{
        /// <summary>
        /// Reference of IC1UrlResolutionService.
        /// </summary>
        public IC1UrlResolutionService c1UrlResolver;

		/// <summary>
		/// Created on first use over this style's own ViewState, so border settings are stored,
		/// tracked and restored with the rest of this style's state.
		/// </summary>
		private BorderDetailedStyle _borderDetailed;
		
		/// <summary>
		/// Value, used to show whether current environment is design mode.
		/// </summary>
		internal bool isDesignTime = HttpContext.Current == null;

        /// <summary>
        /// In contrast to WebControl class, this style describes only usual table cell (not the entire table)
        /// and can't have Width and Height properties.
        /// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public new Unit Width
		{
			get
			{
                return base.Width;
			}
			// Assignments through this type are dropped. A value set through a Style or
			// TableItemStyle reference still reaches base.Width, and the getter returns it.
			set 
			{
			}
		}

        /// <summary>
        /// In contrast to WebControl class, this style describes only usual table cell (not the entire table)
        /// and can't have Width and Height properties.
        /// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public new Unit Height
		{
			get
			{
				return base.Height;
			}
			// Assignments through this type are dropped. A value set through a base-class
			// reference still reaches base.Height, and the getter returns it.
			set 
			{
			}
		}

        /// <summary>
        /// Gets or sets the foreground color.
        /// </summary>
        [
        C1Category("Style"),
        C1Description("C1TableItemStyle.ForeColor", "Gets or sets the foreground color."),
        Themeable(true),
        NotifyParentProperty(true),
        TypeConverter(typeof(WebColorConverter))
        ]
        public new Color ForeColor
        {
            get { return base.ForeColor; }
            set
            {
                base.ForeColor = value;
            }
        }

        /// <summary>
        /// Gets or sets the background color.
        /// </summary>
        [
        C1Category("Style"),
        C1Description("C1TableItemStyle.BackColor", "Gets or sets the background color."),
        Themeable(true),
        NotifyParentProperty(true),
        TypeConverter(typeof(WebColorConverter))
        ]
        public new Color BackColor
        {
            get { return base.BackColor; }
            set
            {
                base.BackColor = value;
            }
        }

        /// <summary>
        /// Gets or sets the border color.
        /// </summary>
        [
        C1Category("Style"),
        C1Description("C1TableItemStyle.BorderColor", "Gets or sets the border color."),
        Themeable(true),
        NotifyParentProperty(true)
        ]
        public new Color BorderColor
        {
            get { return base.BorderColor; }
            set
            {
                base.BorderColor = value;
            }
        }

        /// <summary>
        /// Gets or sets the border style.
        /// </summary>
        [
        C1Category("Style"),
        C1Description("C1TableItemStyle.BorderStyle", "Gets or sets the border style."),
        Themeable(true),
        NotifyParentProperty(true),
        ]
        public new BorderStyle BorderStyle
        {
            get { return base.BorderStyle; }
            set
            {
                base.BorderStyle = value;
            }
        }

        /// <summary>
        /// Gets or sets the border width.
        /// </summary>
        [
        C1Category("Style"),
        C1Description("C1TableItemStyle.BorderWidth", "Gets or sets the border width."),
        Themeable(true),
        NotifyParentProperty(true),
        ]
        public new Unit BorderWidth
        {
            get { return base.BorderWidth; }
            set
            {
                base.BorderWidth = value;
            }
        }

        /// <summary>
        /// Gets or sets the cascading style sheet (CSS) class rendered by the Web server control on the client.
        /// </summary>
        [
        C1Category("Style"),
        C1Description("C1TableItemStyle.CssClass", "Gets or sets the cascading style sheet (CSS) class rendered on the client."),
        Themeable(true),
        NotifyParentProperty(true),
        RefreshProperties(RefreshProperties.All),
        DefaultValue(""),
        ]
        public new string CssClass
        {
            get { return base.CssClass; }
            set
            {
                base.CssClass = value;
            }
        }

        /// <summary>
        /// Gets or sets the horizontal alignment of the contents in a cell.
        /// </summary>
        [
        C1Category("Style"),
        C1Description("C1TableItemStyle.HorizontalAlign", "Gets or sets the horizontal alignment of the contents in a cell."),
        Themeable(true),
        NotifyParentProperty(true)
        ]
        public override HorizontalAlign HorizontalAlign
        {
            get { return base.HorizontalAlign; }
            set
            {
                base.HorizontalAlign = value;
            }
        }

        /// <summary>
        /// Gets or sets the vertical alignment of the contents in a cell.
        /// </summary>
        [
        C1Category("Style"),
        C1Description("C1TableItemStyle.VerticalAlign", "Gets or sets the vertical alignment of the contents in a cell."),
        Themeable(true),
        NotifyParentProperty(true),
        ]
        public override VerticalAlign VerticalAlign
        {
            get { return base.VerticalAlign; }
            set
            {
                base.VerticalAlign = value;
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether the contents of a cell wrap in the cell.
        /// </summary>
        [
        C1Category("Style"),
        C1Description("C1TableItemStyle.Wrap", "Gets or sets a value indicating whether the contents of a cell wrap in the cell."),
        Themeable(true),
        NotifyParentProperty(true),
        ]
        public override bool Wrap
        {
            get { return base.Wrap;	}
            set
            {
                base.Wrap = value;
            }
        }		
		
		/// <summary>
        /// Transparent value. Accepts value in range 0 - 100.
		/// </summary>
		[
        C1Category("Style"),
        C1Description("ExtendedItemStyle.Transparent", "Transparent value. Accepts value in range 0 - 100."),
        Themeable(true),
        NotifyParentProperty(true),
        DefaultValue(100),
		]
		public virtual int Transparent 
		{
			get 
			{
                // An unset key reads as 100, fully opaque, which is the value the render paths
                // skip.
                object t = ViewState["Transparent"];
                if (t == null)
                    t = 100;
				return (int)t;
			}
			set
			{
                // Out-of-range input is handled in two ways. At design time it throws. At run time
                // it is ignored, and the previously stored value stays.
                if (value < 0 || value > 100)
                {
                    if (isDesignTime)
                        throw new ArgumentException("Valid value for Transparent property must be in range from 0 (fully transparent) to 100 (fully opaque).");
                    return;
                }
				ViewState["Transparent"] = value;
			}
		}

		/// <summary>
		/// Cursor style.
		/// </summary>
		[
        C1Category("Style"),
        C1Description("C1TableItemStyle.Cursor", "Cursor style."),
        Themeable(true),
        NotifyParentProperty(true),
        DefaultValue(CursorStyleEnum.NotSet),
        Editor(typeof(System.Web.UI.Design.ImageUrlEditor), typeof(System.Drawing.Design.UITypeEditor)),
		]
		public virtual CursorStyleEnum Cursor 
		{
			get 
			{
                // An unset key reads as NotSet, and no cursor CSS is written for that value.
                object t = ViewState["Cursor"];
                if (t == null)
                    t = CursorStyleEnum.NotSet;
				return (CursorStyleEnum)t;
			}
			set
			{
				ViewState["Cursor"] = value;
			}
		}

		/// <summary>
		/// URL to background image.
		/// </summary>
		[
        C1Category("Style"),
        C1Description("C1TableItemStyle.BackgroundImage", "URL to background image."),
        Themeable(true),
        NotifyParentProperty(true),
        DefaultValue(""),
        Editor(typeof(System.Web.UI.Design.ImageUrlEditor), typeof(System.Drawing.Design.UITypeEditor)),
		]
		public virtual string BackgroundImage 
		{
			get 
			{
                // An unset key reads as an empty string, which both render paths treat as no
                // image.
                if (ViewState["BackgroundImage"] == null)
                    return "";
				return (string)ViewState["BackgroundImage"];
			}
			set
			{
				ViewState["BackgroundImage"] = value;
			}
		}

        /// <summary>
        /// Style for each border side.
        /// </summary>
		[
        C1Category("Appearance"),
        C1Description("C1TableItemStyle.BorderDetailed", "Style for each border side."),
        NotifyParentProperty(true),
        Themeable(true),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Content)
		]
		public virtual BorderDetailedStyle BorderDetailed
		{ 
			get
			{
                // Shares the ViewState bag instead of keeping its own, so Reset and view state
                // tracking on this style cover the border keys too.
                if (this._borderDetailed == null)
                    this._borderDetailed = new BorderDetailedStyle(ViewState);
				return this._borderDetailed;
			}
		}
        		
		/// <summary>
        /// Represent resulting string that will apply to style HTML attribute.
		/// </summary>
		[C1Category("Style"),
        C1Description("C1TableItemStyle.StyleString", "Represent resulting string that will apply to style HTML attribute.")]
		public virtual string StyleString
		{
			get
			{
                // Any exception while building the attributes yields an empty string. A null
                // resolver means the BackgroundImage URL is resolved only through c1UrlResolver,
                // or is written as given when that field is null.
                try
                {
                    CssStyleCollection styleAttributes = GetStyleAttributes((IUrlResolutionService)null);
                    return styleAttributes.Value;
                }
                catch (Exception) { }
                return "";
			}
		}

        /// <summary>
        /// Add HTML attributes associated with these style settings.
        /// </summary>
        /// <param name="writer">Writer to render into.</param>
        /// <param name="owner">The control that owns this style.</param>
        public override void AddAttributesToRender(HtmlTextWriter writer, WebControl owner)
        {
            base.AddAttributesToRender(writer, owner);
            // Without an owner the URL is written exactly as stored.
            if (this.BackgroundImage != "")
            {
                string url = this.BackgroundImage;
                if (owner != null)
                {
                    // An owner that implements IC1UrlResolutionService resolves the URL through
                    // ResolveClientUrlOrResource. Any other owner uses the standard
                    // ResolveClientUrl.
                    if (owner is IC1UrlResolutionService)
                        url = ((IC1UrlResolutionService)owner).ResolveClientUrlOrResource(this.BackgroundImage);
                    else
                        url = owner.ResolveClientUrl(this.BackgroundImage);
                }
                StyleHelper.AddStyleAttribute(writer, HtmlTextWriterStyle.BackgroundImage, url);
            }
            if (Cursor != CursorStyleEnum.NotSet)
                StyleHelper.AddStyleAttribute(writer, HtmlTextWriterStyle.Cursor, CursorStyleConverter.ToCssValue(Cursor));
			// Only a partly transparent style writes opacity CSS. The value 100 writes nothing.
			if (Transparent != 100)
			{
				// Current-culture formatting may give a comma separator, but CSS needs a dot. For
				// example, Transparent 45 gives "0.45" for opacity and -moz-opacity, and
				// "alpha(opacity=45)" for filter.
				string stringOpacity = ((double)this.Transparent / 100).ToString().Replace(',', '.');
				StyleHelper.AddStyleAttribute(writer, "filter", "alpha(opacity=" + this.Transparent + ")");
				StyleHelper.AddStyleAttribute(writer, "-moz-opacity", stringOpacity);
				StyleHelper.AddStyleAttribute(writer, "opacity", stringOpacity);
			}
			// for borders
            BorderDetailed.AddAttributesToRender(writer, owner);
        }

        /// <summary>
        /// Fills the System.Web.UI.CssStyleCollection.
        /// </summary>
        /// <param name="attributes">CssStyleCollection.</param>
        /// <param name="urlResolver">IUrlResolutionService.</param>
        protected override void FillStyleAttributes(CssStyleCollection attributes, IUrlResolutionService urlResolver)
		{
			base.FillStyleAttributes(attributes, urlResolver);
            // Wrap set to false becomes white-space: nowrap.
            if (!Wrap)
                attributes.Add(HtmlTextWriterStyle.WhiteSpace, "nowrap");
            if (!StyleHelper.IsEmptyValue(this.VerticalAlign))
                attributes.Add(HtmlTextWriterStyle.VerticalAlign, this.VerticalAlign.ToString());
            if (!StyleHelper.IsEmptyValue(this.HorizontalAlign))
                attributes.Add(HtmlTextWriterStyle.TextAlign, this.HorizontalAlign.ToString());
            // Only a value stored in ViewState is written, and an empty string counts as no image.
            if (this.IsValueSet("BackgroundImage") && this.BackgroundImage != "")
            {
                string url = this.BackgroundImage;
                // The c1UrlResolver field takes precedence over the resolver passed in. With
                // neither present, the raw URL is used.
                if (c1UrlResolver != null)
                    url = c1UrlResolver.ResolveClientUrlOrResource(this.BackgroundImage);
                else if (urlResolver != null)
                    url = urlResolver.ResolveClientUrl(this.BackgroundImage);
                attributes.Add(HtmlTextWriterStyle.BackgroundImage, url);
            }
            // A Cursor explicitly stored as NotSet still writes nothing.
            if (this.IsValueSet("Cursor") && Cursor != CursorStyleEnum.NotSet)
                attributes.Add(HtmlTextWriterStyle.Cursor, CursorStyleConverter.ToCssValue(Cursor));
			if (this.Transparent != 100)
			{
				string stringOpacity = ((double)this.Transparent / 100).ToString().Replace(',', '.');
				attributes.Add("filter", "alpha(opacity=" + this.Transparent + ")");
				attributes.Add("-moz-opacity", stringOpacity);
				attributes.Add("opacity", stringOpacity);
			}
            // for borders
            BorderDetailed.ApplyToCssStyles(attributes, urlResolver);
        }

        /// <summary>
        /// Copies the non-empty StyleElement properties of another style into this style.
        /// </summary>
        /// <param name="s">ExtendedStyle.</param>
        /// <remarks>All styles, that was set on current style before are discarded.</remarks>
        public override void CopyFrom(Style s)
        {
            // A null source leaves this style unchanged.
            if (s != null)
            {
                base.CopyFrom(s);
                // A source that is not an ExtendedItemStyle contributes only the base properties.
                ExtendedItemStyle es = s as ExtendedItemStyle;
                if (es != null)
                {
                    // Only values explicitly set on the source overwrite this style. Keys unset on
                    // the source keep their current values here.
                    if (es.IsValueSet("BackgroundImage"))
                        BackgroundImage = es.BackgroundImage;
                    if (es.IsValueSet("Cursor"))
                        Cursor = es.Cursor;
                    if (es.IsValueSet("Transparent"))
                        Transparent = es.Transparent;
                    BorderDetailed.CopyFrom(es.BorderDetailed);
                }
            }
        }

        /// <summary>
        /// Merges the StyleElement properties of another style with this instance.
        /// </summary>
        /// <param name="s">ExtendedStyle.</param>
        /// <remarks>Styles, explicitly set on current style are not merged.</remarks>
        public override void MergeWith(Style s)
        {
            if (s != null)
            {
                base.MergeWith(s);
                if (s is ExtendedItemStyle)
                {
                    ExtendedItemStyle es = (ExtendedItemStyle)s;
                    // Merge fills only the keys that are unset here, so values already set on this
                    // style win over the source.
                    if (es.IsValueSet("BackgroundImage") && !IsValueSet("BackgroundImage"))
                        BackgroundImage = es.BackgroundImage;
                    if (es.IsValueSet("Cursor") && !IsValueSet("Cursor"))
                        Cursor = es.Cursor;
                    if (es.IsValueSet("Transparent") && !IsValueSet("Transparent"))
                        Transparent = es.Transparent;
                    BorderDetailed.MergeWith(es.BorderDetailed);
                }
            }
        }

        /// <summary>
        /// Clears all style information that is included in the Style object.
        /// </summary>
        public override void Reset()
        {
            // The extra keys are removed here explicitly. Border keys in the shared ViewState are
            // cleared by BorderDetailed.Reset before base.Reset runs.
            if (IsValueSet("BackgroundImage"))
                this.ViewState.Remove("BackgroundImage");
            if (IsValueSet("Cursor"))
                this.ViewState.Remove("Cursor");
            if (IsValueSet("Transparent"))
                this.ViewState.Remove("Transparent");
            BorderDetailed.Reset();
            base.Reset();
        }

        /// <summary>
        /// Gets a value indicating whether this instance contains attributes.
        /// </summary>
        public override bool IsEmpty
        {
            get
            {
                // Empty only when the base style, all three extra keys and the border settings hold no value.
                return base.IsEmpty && !IsValueSet("BackgroundImage") && !IsValueSet("Cursor") && !IsValueSet("Transparent") && BorderDetailed.StyleString.Length == 0;
            }
        }

        /// <summary>
        /// Gets a value indicating whether particular style attribure is set.
        /// </summary>
        internal bool IsValueSet(string key)
        {
            // A key counts as set whenever it is stored, even at its default. For example,
            // Transparent explicitly set to 100 is set but renders nothing.
            return ViewState[key] != null;
        }
        
        #region CSS Text
        /// <summary>
        /// Gets the string representation of CSS styles.
        /// </summary>
		public override string ToString()
		{
            // Always returns an empty string. CSS text is available through StyleString instead.
            return "";
        }
        #endregion
    }

	/// <summary>
	/// Represent table styles.
	/// </summary>
	[
	Themeable(true),
	PersistenceMode(PersistenceMode.InnerProperty),
	TypeConverter(typeof(ExpandableObjectConverter))
	]
    public class ExtendedTableStyle : ExtendedItemStyle
	{
        /// <summary>
        /// Gets or sets the space in pixels between the wall of a cell and its content.
        /// </summary>
		[
        C1Category("Style"),
        C1Description("ExtendedTableStyle.Cellpadding", "Cell Padding."),
        Themeable(true),
        NotifyParentProperty(true),
        DefaultValue(0)
		]
		public virtual int Cellpadding 
		{
			get
			{
                // An unset key reads as 0.
                object t = ViewState["Cellpadding"];
                if (t == null)
                    t = 0;
				return (int)t;
			}
			set
			{
				ViewState["Cellpadding"] = value;
			}
		}

        /// <summary>
        /// Gets or sets the amount of space in pixels between the border of a cell and the content of an adjacent cell.
        /// </summary>
		[
        C1Category("Style"),
        C1Description("ExtendedTableStyle.Cellspacing", "Cell Spacing."),
        Themeable(true),
        NotifyParentProperty(true),
        DefaultValue(0)
		]
		public virtual int Cellspacing 
		{
			get
			{
                object t = ViewState["Cellspacing"];
                if (t == null)
                    t = 0;
				return (int)t;
			}
			set
			{
				ViewState["Cellspacing"] = value;
			}
		}

        /// <summary>
        /// Add HTML attributes associated with these style settings.
        /// </summary>
        /// <param name="writer">Writer to render into.</param>
        /// <param name="owner">The control that owns this style.</param>
        public override void AddAttributesToRender(HtmlTextWriter writer, WebControl owner)
		{
			base.AddAttributesToRender (writer, owner);
			// Both attributes are always written, as "0" when unset, so the rendered table always
			// carries explicit cellpadding and cellspacing.
			writer.AddAttribute (HtmlTextWriterAttribute.Cellpadding, this.Cellpadding.ToString());
			writer.AddAttribute (HtmlTextWriterAttribute.Cellspacing, this.Cellspacing.ToString());
		}

        /// <summary>
        /// Fills the System.Web.UI.CssStyleCollection.
        /// </summary>
        /// <param name="attributes">CssStyleCollection.</param>
        /// <param name="urlResolver">IUrlResolutionService.</param>
        protected override void FillStyleAttributes(CssStyleCollection attributes, IUrlResolutionService urlResolver)
		{
			base.FillStyleAttributes(attributes, urlResolver);
        }

        /// <summary>
        /// Copies the non-empty StyleElement properties of another style into this style.
        /// </summary>
        /// <param name="s">ExtendedStyle.</param>
        /// <remarks>All styles, that was set on current style before are discarded.</remarks>
        public override void CopyFrom(Style s)
		{
			if(s!= null)
			{
				base.CopyFrom(s);
				// Padding and spacing are copied only from another ExtendedTableStyle, and only
				// when set on it.
				if(s is ExtendedTableStyle)
				{
					ExtendedTableStyle es = (ExtendedTableStyle)s;
					if(es.IsValueSet("Cellpadding")) Cellpadding = es.Cellpadding;
					if(es.IsValueSet("Cellspacing")) Cellspacing = es.Cellspacing;
				}
			}
		}

        /// <summary>
        /// Merges the StyleElement properties of another style with this instance.
        /// </summary>
        /// <param name="s">ExtendedStyle.</param>
        /// <remarks>Styles, explicitly set on current style are not merged.</remarks>
        public override void MergeWith(Style s)
		{
			if(s != null)
			{
				base.MergeWith(s);
				if(s is ExtendedTableStyle)
				{
					ExtendedTableStyle es = (ExtendedTableStyle)s;
					// A value set here is kept, and the source fills only unset keys.
					if(es.IsValueSet("Cellpadding") && !this.IsValueSet("Cellpadding"))
						Cellpadding = es.Cellpadding;
					if(es.IsValueSet("Cellspacing") && !this.IsValueSet("Cellspacing")) 
						Cellspacing = es.Cellspacing;
				}
			}
		}

        /// <summary>
        /// Clears all style information that is included in the Style object.
        /// </summary>
        public override void Reset()
		{
			
			// The table keys are removed first, then the item-style and base keys are cleared by
			// base.Reset.
			if (this.IsValueSet("Cellpadding"))
					this.ViewState.Remove("Cellpadding");
			if (this.IsValueSet("Cellspacing"))
					this.ViewState.Remove("Cellspacing");
			base.Reset();
		}

        /// <summary>
        /// Gets a value indicating whether this instance contains attributes.
        /// </summary>
        public override bool IsEmpty
		{
			get 
			{
				// The two table keys must also be unset for the style to count as empty.
				return base.IsEmpty && !this.IsValueSet("Cellpadding") && !this.IsValueSet("Cellspacing");
			}
		}
	}
}
