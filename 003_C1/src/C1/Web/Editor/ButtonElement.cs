using System.Web.UI;
using System.Web.UI.WebControls;
using System.Drawing;
using C1.Web.Editor;

namespace C1.Web.Editor
{
	/// <summary>
	/// A toolbar button that shows one image and can hold a toggled state, persisted in view state
	/// so it survives postback.
	/// </summary>
	[ToolboxData("<{0}:ButtonElement runat=server></{0}:ButtonElement>")]
	internal class ButtonElement: UIElement
	{
		#region constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="ButtonElement"/> class.
		/// </summary>
		public ButtonElement()
			: base()
		{ }

		/// <summary>
		/// Initializes a new instance of the <see cref="ButtonElement"/> class.
		/// </summary>
		public ButtonElement(string imageUrl)
			: base()
		{
			this.SetImageUrl(imageUrl);
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="ButtonElement"/> class.
		/// </summary>
		public ButtonElement(Rectangle bounds, string imageUrl)
			: base(bounds)
		{
			this.SetImageUrl(imageUrl);
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="ButtonElement"/> class.
		/// </summary>
		public ButtonElement(Rectangle bounds, string text, string imageUrl)
			: base(bounds, text)
		{
			this.SetImageUrl(imageUrl);
		}

		#endregion

		#region public

		/// <summary>
		/// Gets button image URL.
		/// </summary>
		public virtual string GetImageUrl()
		{
			// Missing view state yields an empty string, never null, so callers can resolve or
			// concatenate it directly.
			return (null != this.ViewState["ImageUrl"]) ? (string)this.ViewState["ImageUrl"] : "";
		}

		/// <summary>
		/// Sets button image URL.
		/// </summary>
		public virtual void SetImageUrl(string value)
		{
			this.ViewState["ImageUrl"] = value;
		}
		
		/// <summary>
		/// Gets value indicating whether this button is toggled.
		/// </summary>
		public virtual bool GetIsToggled()
		{
			// An unset flag reads as not toggled.
			return null != this.ViewState["IsToggled"] && (bool)this.ViewState["IsToggled"];
		}

		/// <summary>
		/// Sets value indicating whether this button is toggled.
		/// </summary>
		public virtual void SetIsToggled(bool value)
		{
			this.ViewState["IsToggled"] = value;
		}
		
		/// <summary>
		/// Gets button command name.
		/// </summary>
		public virtual string GetCommandName()
		{
			return (null != this.ViewState["CommandName"]) ? (string)this.ViewState["CommandName"] : "";
		}

		/// <summary>
		/// Sets button command name.
		/// </summary>
		public virtual void SetCommandName(string value)
		{
			this.ViewState["CommandName"] = value;
		}
		
		/// <summary>
		/// Gets button toggled CSS class.
		/// </summary>
		public virtual string GetCssClassToggled()
		{
			// Falls back to the class registered in CreateDefaultStyles, so the two names must
			// stay in step.
			return (null != this.ViewState["CssClassToggled"]) ? (string)this.ViewState["CssClassToggled"] : "PalominoUIElementToggled";
		}

		/// <summary>
		/// Sets button toggled CSS class.
		/// </summary>
		public virtual void SetCssClassToggled(string value)
		{
			this.ViewState["CssClassToggled"] = value;
		}
		
		#endregion

		#region non-public

		/// <summary>
		/// Registers the default styles.
		/// </summary>
		override public void CreateDefaultStyles()
		{
			base.CreateDefaultStyles();
			// default states (toggled)
			Style styleT = new Style();
			// BackColor is set again below with the parsed colour, so only that later value takes
			// effect.
			styleT.BackColor = Color.White;
			styleT.BorderColor = Color.Black;
			styleT.BorderStyle = BorderStyle.Solid;
			styleT.BorderWidth = Unit.Pixel(1);
			styleT.BackColor = C1WebColorConverter.ParseHtmlColor("#FFB663");
			// The name registered here is the default returned by GetCssClassToggled.
			this.RegisterStyle(styleT, "PalominoUIElementToggled", this.Page);
		}

		#region style handling

		/// <summary>
		/// Gets the current CSS class name.
		/// </summary>
		override protected string GetCssClassName()
		{
			// The toggled class is chosen only at design time and only when enabled. At run time
			// the client controller applies cssClassToggled from the script properties.
			return (isDesignTime && this.GetIsToggled() && this.Enabled) ? GetCssClassToggled() : base.GetCssClassName();
		}

		/// <summary>
		/// Gets the current style.
		/// </summary>
		override protected Style GetCurrentStyle()
		{
			// Must follow the same condition as GetCssClassName so the design-time class and style
			// agree.
			return (isDesignTime && this.GetIsToggled() && this.Enabled)
				? GetRegisteredStyle(this.GetCssClassToggled()) 
				: base.GetCurrentStyle();
		}

		#endregion

		#region html output

		override protected void AddStyleAttributes(HtmlTextWriter writer)
		{
			base.AddStyleAttributes(writer);
		}

		override protected void RenderOpenTag(HtmlTextWriter writer)
		{
			base.RenderOpenTag(writer);
		}

		override protected void RenderCloseTag(HtmlTextWriter writer)
		{
			base.RenderCloseTag(writer);
		}

		/// <summary>
		/// Called by the ASP.NET page framework to notify server controls that use composition-based implementation to create any child controls they contain in preparation for posting back or rendering.
		/// </summary>
		override protected void AddChildControls()
		{
			// The image is rebuilt on each call from the current ImageUrl, so changes to the URL
			// before rendering are picked up.
			System.Web.UI.WebControls.Image i = new System.Web.UI.WebControls.Image();
			string imageUrl = this.ResolveClientUrlOrResource(this.GetImageUrl());
			i.ImageUrl = imageUrl;
			// Only IE gets the ondragstart handler, which stops the image being dragged out of the
			// toolbar.
			if (this.GetBrowserInfo().IsIE)
			{
				i.Attributes.Add("ondragstart", "return false;");
			}
			this.Controls.Add(i);
		}

		#endregion

		#endregion

		#region object model

		/// <summary>
		/// Gets client controller name.
		/// </summary>
		override protected string GetControlName()
		{
			return "ButtonElement";
		}

		override protected void AddScriptProperties(ScriptControlDescriptor descriptor)
		{
			base.AddScriptProperties(descriptor);
			// These property names must match the fields the client "ButtonElement" controller
			// reads.
			descriptor.AddProperty("commandName", this.GetCommandName());
			// The URL is resolved here with ResolveUrl, while the rendered image uses
			// ResolveClientUrlOrResource, so the two can differ.
			descriptor.AddProperty("imageUrl", this.ResolveUrl(this.GetImageUrl()));
			descriptor.AddProperty("cssClassToggled", this.ResolveCssClass(this.GetCssClassToggled()));
			descriptor.AddProperty("isToggled", this.GetIsToggled());
		}

		#endregion
	}

}
