/*
 * Two separate pieces live here. ImageTextItem paints an owner-drawn list entry with an
 * embedded-resource icon and a caption. UIElement is an ASP.NET composite script control that
 * keeps its layout, visibility, drag and style settings in ViewState, renders itself as a div, and
 * passes those settings to a client-side component through a ScriptControlDescriptor. Named styles
 * are shared per request in a Hashtable under Page.Items: at PreRender they become header CSS
 * rules, and during an async postback they are written inline before the element. At runtime
 * OnPreRender must run before Render, because it fetches the ScriptManager that Render uses to
 * register descriptors, and TableUIElement adds helpers that build zero-spacing tables tagged with
 * the retargettouielem attribute.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Drawing;

	/// <summary>
	/// Holds one caption and icon pair plus the command handler it belongs to; the two static
	/// drawing objects are created by the first instance and then shared by all instances.
	/// </summary>
	class ImageTextItem
	{
		#region fields

		private string captionText;
		private Image img;
		private	ICommandHandler	owner;

		/// <summary>
		/// Translucent white fill (alpha 40 of 255) painted behind selected items.
		/// </summary>
		static private SolidBrush selectionBrush;
		/// <summary>
		/// Vertically centers the caption inside the rectangle it is drawn in.
		/// </summary>
		static private StringFormat StringFormatBase;

		
		/// <summary>
		/// The icon is found by appending .png to resource and matching that against the assembly's
		/// embedded resource names; img stays null when no name matches.
		/// </summary>
		internal ImageTextItem(string caption, string resource, ICommandHandler owner)
		{
			captionText = caption;			
			this.owner = owner;

			img = GetResourceImage(resource + ".png");

			if (StringFormatBase == null)
			{
				StringFormatBase = new StringFormat();
				StringFormatBase.LineAlignment = StringAlignment.Center;
			}

			if (selectionBrush == null)
			{				
				Color selectionColor = Color.FromArgb(40, Color.White);
				selectionBrush = new SolidBrush(selectionColor);
			}
		}


		#endregion

		#region auto-prop

		internal	ICommandHandler GetOwner()
		{
			return owner;
		}

		/// <summary>
		/// Has an effect only when the owner is a Windows Forms Control; for any other owner the
		/// call does nothing.
		/// </summary>
		internal	void SetVisible( bool value)
		{
			System.Windows.Forms.Control ctrl = owner as System.Windows.Forms.Control;
			if ( ctrl != null)
			{
				ctrl.Visible = value;
			}
		}
		


		#endregion

		#region methods
		/// <summary>
		/// Paints the background, then the icon 2 px from the left and vertically centered, then
		/// the caption to its right, and finally a raised 3D border when the item is hot or is both
		/// selected and focused.
		/// </summary>
		internal void DrawItem(MenuListBox listBox ,System.Windows.Forms.DrawItemEventArgs e)
		{
			System.Drawing.Graphics g = e.Graphics;

			bool isSelected = (e.State & System.Windows.Forms.DrawItemState.Selected) != 0;
			bool isHot = (e.State & System.Windows.Forms.DrawItemState.HotLight) != 0;
			bool isFocused = (e.State & System.Windows.Forms.DrawItemState.Focus) != 0;
			// Selected items get the translucent selection brush; all others get the system
			// Control color.
			Brush b = (isSelected) ? selectionBrush : System.Drawing.SystemBrushes.Control;
			g.FillRectangle(b, e.Bounds);
			Rectangle r = e.Bounds;
			
			r.Width = img.Width;r.Height = img.Height;
			// Example: with a bounds height of 20 and a 16x16 icon, the vertical offset is
			// (20-16)/2 = 2, so the icon is drawn at Bounds.X+2, Bounds.Y+2.
			r.Offset(2, (e.Bounds.Height - r.Height) / 2);
		
			e.Graphics.DrawImage(img, r);
			// The caption starts 2 px after the icon. Its width is e.Bounds.Width minus the
			// absolute X, which equals the remaining space when the bounds start at x = 0.
			r.X = r.Right + 2;r.Width = e.Bounds.Width - r.X;
			
			e.Graphics.DrawString(
				captionText, listBox.Font,System.Drawing.SystemBrushes.ControlText, r, StringFormatBase);
			if ((isSelected && isFocused) || isHot)
				System.Windows.Forms.ControlPaint.DrawBorder3D(g, e.Bounds, System.Windows.Forms.Border3DStyle.RaisedInner);
			
		}
		/// <summary>
		/// Matching is a case-insensitive suffix test over every manifest resource name, and the
		/// first name that ends with the requested file name wins, so 'a.png' also matches
		/// 'xa.png'. Returns null when nothing matches.
		/// </summary>
		private static Image GetResourceImage(string imageName)
		{
			imageName = imageName.ToLower();
	
			System.Reflection.Assembly myAssembly = System.Reflection.Assembly.GetExecutingAssembly();
			string[] names = myAssembly.GetManifestResourceNames();

			foreach (string resourceName in names)
			{
				if ( resourceName.ToLower().EndsWith(imageName) )
					return Image.FromStream(myAssembly.GetManifestResourceStream(resourceName));
			}

			return null;
		}

		#endregion
	}

	/// <summary>
	/// Nested markup is mapped to a property named Children rather than added as controls, and
	/// PersistChildren(false) keeps designers from persisting child controls as content.
	/// </summary>
	[
	System.Web.UI.ToolboxData("<{0}:UIElement runat=server></{0}:UIElement>")
	]
	[System.Web.UI.ParseChildren(true, "Children")]
	[System.Web.UI.PersistChildren(false)]
	internal class UIElement :
	System.Web.UI.WebControls.CompositeControl,
	System.Web.UI.IScriptControl,
	C1.Web.Editor.IC1UrlResolutionService
	{
	#region fields
	/// <summary>
	/// Logical parent in the element tree, kept apart from the ASP.NET Controls hierarchy;
	/// GetRootElement and ResolveClientUrlOrResource walk this chain.
	/// </summary>
	private UIElement parentElement;
	/// <summary>
	/// Evaluated once per instance at construction. With no HttpContext the element treats itself
	/// as design-time, which skips page style registration and all ScriptManager use.
	/// </summary>
	internal		bool		isDesignTime = (System.Web.HttpContext.Current == null);

	/// <summary>
	/// Fixed sizes and positions are in pixels, and any value not above zero counts as unset. When
	/// set, they take precedence over Width, Height, Left and Top in AddStyleAttributes. They are
	/// plain fields, not ViewState, so they do not survive a postback.
	/// </summary>
	private		int			fixedWidth	= -1;
	private		int			fixedHeight = -1;
	private		int			fixedTop = -1;
	private		int			fixedLeft = -1;
	/// <summary>
	/// An empty string means no CSS float is written.
	/// </summary>
	private		string		floatValue = "";


	/// <summary>
	/// Page passed to the most recent RegisterStyle call. Until one is made, GetRegisteredStyle
	/// finds no table and returns new empty styles.
	/// </summary>
	private		System.Web.UI.Page		stylePage;
	/// <summary>
	/// Set in OnPreRender at runtime and read by Render and the async style overload; it stays null
	/// at design time.
	/// </summary>
	private		System.Web.UI.ScriptManager		scriptManagerCurrent;


	private		bool		retargetEnabled = false;
	private		ElementCollection		children;
	/// <summary>
	/// Static, so shared by every instance across requests: it holds the last page that resolved a
	/// res: URL and is used when an element has no Page of its own.
	/// </summary>
	internal	static	System.Web.UI.Page		cachedPage;
	#endregion

	public UIElement()
	{
		children = new ElementCollection(this);
	}

	/// <summary>
	/// Bounds become the ViewState Left and Top plus pixel Width and Height.
	/// </summary>
	public UIElement(System.Drawing.Rectangle bounds)
	{
		children = new ElementCollection(this);
		this.SetLeft(bounds.X);
		this.SetTop(bounds.Y);
		Width = System.Web.UI.WebControls.Unit.Pixel(bounds.Width);
		Height = System.Web.UI.WebControls.Unit.Pixel(bounds.Height);
	}

	/// <summary>
	/// One CSS class is used for all four states: default, disabled, hot and pressed.
	/// </summary>
	public UIElement(string cssClass)
	{
		children = new ElementCollection(this);
		CssClass = cssClass;
		this.SetCssClassDisabled(cssClass);
		this.SetCssClassHot(cssClass);
		this.SetCssClassPressed(cssClass);
	}

	public UIElement(System.Drawing.Rectangle bounds, string cssClass)
	{
		children = new ElementCollection(this);
		this.SetLeft(bounds.X);
		this.SetTop(bounds.Y);
		Width = System.Web.UI.WebControls.Unit.Pixel(bounds.Width);
		Height = System.Web.UI.WebControls.Unit.Pixel(bounds.Height);
		CssClass = cssClass;
		this.SetCssClassDisabled(cssClass);
		this.SetCssClassHot(cssClass);
		this.SetCssClassPressed(cssClass);
	}

	#region auto-prop

	public UIElement GetParentElement()
	{
		return parentElement;
	}

	internal void SetParentElement(UIElement value)
	{
		parentElement = value;
	}
	
	/// <summary>
	/// Stores the style under name in a Hashtable kept in page.Items, keyed by the UIElement type,
	/// so all elements in one request share a single table and a later registration with the same
	/// name replaces the earlier one. ExtendedItemStyle instances also get this element as their
	/// URL resolver. With a null page nothing is stored, but stylePage is still overwritten with
	/// null.
	/// </summary>
	public virtual void RegisterStyle(System.Web.UI.WebControls.Style s, string name, System.Web.UI.Page page)
	{
	    stylePage = page;

		GetRootElement();

		if ( s is C1.Web.Editor.ExtendedItemStyle )
		{
			((C1.Web.Editor.ExtendedItemStyle)s).c1UrlResolver = this;
		}

		if (stylePage != null)
		{
		    if (stylePage.Items[typeof(UIElement)] == null)
				stylePage.Items[typeof(UIElement)] = new System.Collections.Hashtable();

			System.Collections.Hashtable styles = (System.Collections.Hashtable)stylePage.Items[typeof(UIElement)];
			if ( styles != null ) styles[name] = s;
		}
	}

    /// <summary>
    /// Falls back to a new empty Style when no page has been registered or the name is unknown, so
    /// callers never receive null.
    /// </summary>
    public virtual System.Web.UI.WebControls.Style GetRegisteredStyle(string className)
	{
		System.Web.UI.WebControls.Style o = null;

		if (stylePage != null)
		{
			System.Collections.Hashtable styles = (System.Collections.Hashtable)stylePage.Items[typeof(UIElement)];
			if ( styles != null ) o = (System.Web.UI.WebControls.Style)styles[className];
		}
	
		if (o == null)
			o = new System.Web.UI.WebControls.Style();
			
		return o;
	}

	/// <summary>
	/// Registers the default styles, then turns each Style in the shared table into a header rule
	/// with the selector .name. A per-name marker entry in the same table records that the rule was
	/// written, so later elements on the same page skip it.
	/// </summary>
	private void ensurePageStyleCreated()
	{
		if (isDesignTime)
			return;

		CreateDefaultStyles();
		
		if (stylePage != null)
		{
			System.Collections.Hashtable styles = (System.Collections.Hashtable)stylePage.Items[typeof(UIElement)];
			if (styles != null)
			{
				// Keys and values are copied into arrays first because the loop adds marker
				// entries to the Hashtable, which would break a live enumeration. Both copies come
				// from the same unchanged table, so names[i] and values[i] belong together.
				int c = styles.Count;
				string[] names = new string[c];
				object[]  values  = new object[c];

				styles.Keys.CopyTo(names, 0);
				styles.Values.CopyTo(values, 0);

				for (int i = 0; i < names.Length; i++)
				{
					string name = names[i];
					// Marker entries hold a bool rather than a Style, so the type test also skips
					// the markers themselves.
					if (	styles[("d_zx32as23s93_rules_writed_" + name)] == null &&
							values[i] is System.Web.UI.WebControls.Style )
					{
						System.Web.UI.WebControls.Style style = (System.Web.UI.WebControls.Style)values[i];
						// Needs Page.Header, so the page must have a server-side head element.
						stylePage.Header.StyleSheet.CreateStyleRule(style, this, "." + name);
						styles[("d_zx32as23s93_rules_writed_" + name)] = true;
					}
				}
			}
		}
	}
	
	/// <summary>
	/// Acts only during an async postback. It then writes every style not yet emitted as an inline
	/// style block just before the element's tag. It uses its own marker prefix, separate from the
	/// PreRender one, so a style already placed in the header is still emitted once inline.
	/// </summary>
	private void ensurePageStyleCreated(System.Web.UI.HtmlTextWriter writer)
	{
		if (isDesignTime)
			return;

		if (scriptManagerCurrent != null && scriptManagerCurrent.IsInAsyncPostBack)
		{
			CreateDefaultStyles();

			if (stylePage != null)
			{
				System.Collections.Hashtable styles = (System.Collections.Hashtable)stylePage.Items[typeof(UIElement)];
				if (styles != null)
				{
					int c = styles.Count;
					string[] names = new string[c];
					object[]  values  = new object[c];

					styles.Keys.CopyTo(names, 0);
					styles.Values.CopyTo(values, 0);

					string _styles = "";

					for (int i = 0; i < names.Length; i++)
					{
						string name = names[i];
						if (	styles["async_d_zx32as23s93_rules_writed_" + name] == null &&
								values[i] is System.Web.UI.WebControls.Style )
						{								
							System.Web.UI.WebControls.Style style = (System.Web.UI.WebControls.Style)values[i];

							// Each rule is the class selector followed by the style's attributes
							// as CSS text inside braces. Rules are appended one after another with
							// no separator.
							_styles += "." + name + " { ";
							System.Web.UI.CssStyleCollection styleCollection = style.GetStyleAttributes(this);
							_styles += styleCollection.Value;
							_styles += " }";							

							styles["async_d_zx32as23s93_rules_writed_" + name] = true;
						}
					}					
					if ( _styles != "" )
					{
						writer.AddAttribute(System.Web.UI.HtmlTextWriterAttribute.Type, "text/css");
						writer.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Style);
						writer.Write( _styles );
						writer.RenderEndTag();
						writer.WriteLine();
					}
				}
			}
		}
	}
	
	/// <summary>
	/// Follows parentElement up to the element that has no parent and returns this when there is
	/// none; the chain must not form a cycle.
	/// </summary>
	public UIElement GetRootElement()
	{
		UIElement element = this;
		while (element.parentElement != null)
			element = element.parentElement;
		return element;
	}
	
	#region overrides
	public override 	System.Drawing.Color BackColor
	{
		get { return base.BackColor; }
		set { base.BackColor = value; }
	}

	public override		System.Drawing.Color BorderColor
	{
		get { return base.BorderColor; }
		set { base.BorderColor = value; }
	}

	public override		System.Web.UI.WebControls.BorderStyle BorderStyle
	{
		get { return base.BorderStyle; }
		set { base.BorderStyle = value; }
	}

	public override		System.Web.UI.WebControls.Unit BorderWidth
	{
		get { return base.BorderWidth; }
		set { base.BorderWidth = value; }
	}

	public override		System.Web.UI.WebControls.FontInfo Font
	{
		get { return base.Font; }
	}

	public override		System.Drawing.Color ForeColor
	{
		get { return base.ForeColor; }
		set { base.ForeColor = value; }
	}
	
	public System.Web.UI.WebControls.Style GetControlStyleObject()
	{	return this.ControlStyle; }

	public bool HasStyleCreated()
	{
		return this.ControlStyleCreated;
	}
	#endregion

	#region AmbientProperty offset
	/// <summary>
	/// Returns an empty string when no hint has been set.
	/// </summary>
	public virtual string GetHint()
	{
		object obj = ViewState["Hint"];
		return ((obj != null) ? ((string)ViewState["Hint"]) : "");
	}

	public virtual void SetHint(string value)
	{
		ViewState["Hint"] = value;
	}
	#endregion

	#region DisplayVisible property
	public	void SetRetargetEnabled(bool value)			{	retargetEnabled = value;		}
	public bool IsRetargetEnabled()					{	return retargetEnabled;		}
	
	/// <summary>
	/// Visible by default: only an explicitly stored false hides the element.
	/// </summary>
	public virtual bool IsDisplayVisible()
	{	
		object obj = ViewState["DisplayVisible"];
		return ((obj == null || (bool)ViewState["DisplayVisible"]));
	}
	
	public virtual void SetDisplayVisible(bool value)
	{	ViewState["DisplayVisible"] = value;		}

	
	/// <summary>
	/// Created on the first GetBrowserInfo call and reused for the rest of the element's life.
	/// </summary>
	C1.Web.Editor.BrowserInfo browserInfo;

	public C1.Web.Editor.BrowserInfo GetBrowserInfo()
	{
		if (browserInfo == null)
			browserInfo = new C1.Web.Editor.BrowserInfo(this);

		return browserInfo;
	}
	#endregion


	#region position property

	/// <summary>
	/// Left and Top live in ViewState and default to 0. They reach the markup only for children of
	/// a CanvasPanel, where they become absolute px offsets.
	/// </summary>
	public	int GetLeft()
	{
		object obj = ViewState["Left"];
		return ((obj != null) ? ((int)ViewState["Left"]) : 0);
	    
	}
	public		void SetLeft(int value)
	{	ViewState["Left"] = value;		}
	
	public	int GetTop()
	{
		object obj = ViewState["Top"];
		return ((obj != null) ? ((int)ViewState["Top"]) : 0);
	}
	public		void SetTop(int value)
	{	ViewState["Top"] = value;	}

	#endregion
	#region size property
	/// <summary>
	/// Width and Height are stored directly in ViewState, and each returns Unit.Empty when unset.
	/// </summary>
	public override		System.Web.UI.WebControls.Unit Height
	{
		get
		{
			object obj = ViewState["Height"];
			return ((obj != null) ? ((System.Web.UI.WebControls.Unit)ViewState["Height"]) : 
									System.Web.UI.WebControls.Unit.Empty);
		}
		set 	{	ViewState["Height"] = value;	}
	}
	public override		System.Web.UI.WebControls.Unit Width
	{
		get
		{
			object obj = ViewState["Width"];
			return ((obj != null) ? ((System.Web.UI.WebControls.Unit)ViewState["Width"]) : 
									System.Web.UI.WebControls.Unit.Empty);
		}
		set 	{	ViewState["Width"] = value;		}

	}
	
	/// <summary>
	/// True only for a non-empty Width whose unit is Percentage.
	/// </summary>
	public bool IsWidthPercent()	
	{	
		System.Web.UI.WebControls.Unit tUnit = this.Width;
		if (!tUnit.IsEmpty)
		{
			if (this.Width.Type == System.Web.UI.WebControls.UnitType.Percentage)
				return true;
		}
		return false;
	}
	
	public bool IsHeightPercent()	
	{	
		System.Web.UI.WebControls.Unit tUnit = this.Height;
		if (!tUnit.IsEmpty)
		{
			if (this.Height.Type == System.Web.UI.WebControls.UnitType.Percentage)
				return true;
		}
		return false;
	}
	
	internal	bool IsWidthEmpty()	{	if (Width.IsEmpty)	return true; return false;		}
	internal	bool IsHeightEmpty()	{	if (Height.IsEmpty)	return true; return false;		}
	#endregion
	
	#region Enabled property
	/// <summary>
	/// 获取控制是否可用对象。
	/// </summary>
	public override bool Enabled
	{
		get
		{
			return base.Enabled;
		}
		// Assigning the current value does nothing. Any other value is copied to every child in
		// the ElementCollection, and each child's own setter carries it further down.
		set
		{
			if (base.Enabled == value)
				return;

			base.Enabled = value;
			for (int i = 0; i < this.GetChildren().Count; i++)
				this.GetChildren().GetItem(i).Enabled = value;
		}
	}
	#endregion
	#region style property
	/// <summary>
	/// Stored under the ViewState key CssClassDefault and falls back to PalominoUIElementDefault,
	/// the name CreateDefaultStyles registers. The hot, pressed and disabled classes below follow
	/// the same pattern.
	/// </summary>
	public override		string CssClass
	{
		get
		{
			string	cssClass = "PalominoUIElementDefault";
			object stored = ViewState["CssClassDefault"];
			if (stored != null) cssClass = (string)ViewState["CssClassDefault"];
			return cssClass;
		}
		set { ViewState["CssClassDefault"] = value; }
	}

	public virtual string GetCssClassHot()
	{
		object obj = ViewState["CssClassHot"];
		return ((obj != null) ? ((string)ViewState["CssClassHot"]) : "PalominoUIElementHot");		
	}
	public virtual void SetCssClassHot(string value)
	{	ViewState["CssClassHot"] = value;	}
		

	public virtual string GetCssClassPressed()
	{
		object obj = ViewState["CssClassPressed"];
		return ((obj != null) ? ((string)ViewState["CssClassPressed"]) : "PalominoUIElementPressed");	
	}

	public virtual void SetCssClassPressed(string value)
	{	ViewState["CssClassPressed"] = value;	}

	public virtual string GetCssClassDisabled()
	{
		object obj = ViewState["CssClassDisabled"];
		return ((obj != null) ? ((string)ViewState["CssClassDisabled"]) : "PalominoUIElementDisabled");		
	}
		
	public virtual void SetCssClassDisabled(string value)
	{	ViewState["CssClassDisabled"] = value;	}
	#endregion
	#region Mouse Behaviour
	/// <summary>
	/// HitTestable, Dragable, DropContainer and Floatable all read as false unless explicitly set
	/// to true.
	/// </summary>
	public	bool IsHitTestable()
	{	
		object obj = ViewState["HitTestable"];
		return ((obj != null && (bool)ViewState["HitTestable"])); 
	}
	
	public	void SetHitTestable(bool value)		{	ViewState["HitTestable"] = value;	}

	public	bool IsDragable()	
	{	
		object obj = ViewState["Dragable"];
		return ((obj != null && (bool)ViewState["Dragable"])); 
	}
	
	public 	void SetDragable(bool value)		{	ViewState["Dragable"] = value;	}
	#endregion
	
	#region drag'n drop
	public	bool IsDropContainer()	
	{	
		object obj = ViewState["DropContainer"];
		return ((obj != null && (bool)ViewState["DropContainer"])); 
	}
	public	void SetDropContainer(bool value)			{	ViewState["DropContainer"] = value;	}

	public	string GetDropGroup()
	{	
		object obj = ViewState["DropGroup"];
		return ((obj != null) ? ((string)ViewState["DropGroup"]) : ""); 
	}
	public	void SetDropGroup(string value)		{	ViewState["DropGroup"] = value;	}
	#endregion
	#region float
	public virtual bool IsFloatable()
	{	
		object obj = ViewState["Floatable"];
		return ((obj != null && (bool)ViewState["Floatable"])); 
	}
	
	public virtual void SetFloatable(bool value)	{	ViewState["Floatable"] = value;	}
	
	public virtual C1.Web.Editor.PositionTypeEnum GetPositionState()
	{
		object obj = ViewState["PositionState"];
		return ((obj != null) ? ((C1.Web.Editor.PositionTypeEnum)ViewState["PositionState"]) : 
			C1.Web.Editor.PositionTypeEnum.Docked);
	}

	public virtual void SetPositionState(C1.Web.Editor.PositionTypeEnum value)
	{	ViewState["PositionState"] = value;	}
	
	public virtual C1.Web.Editor.DockStyleEnum GetDockStyle()
	{
		object obj = ViewState["DockStyle"];
		return ((obj != null) ? ((C1.Web.Editor.DockStyleEnum)ViewState["DockStyle"]) : 
								C1.Web.Editor.DockStyleEnum.None);
	}
	
	public virtual void SetDockStyle(C1.Web.Editor.DockStyleEnum value)
	{	ViewState["DockStyle"] = value;	}
	#endregion

	/// <summary>
	/// Opacity percentage, 100 by default; only values below 100 produce opacity styles in
	/// AddStyleAttributes.
	/// </summary>
	public int GetTransparent()
	{
		object obj = ViewState["Transparent"];
		return ((obj != null) ? ((int)ViewState["Transparent"]) : 100);
	}

	/// <summary>
	/// Values outside 0 to 100 throw ArgumentException and are not stored.
	/// </summary>
	public void SetTransparent(int value)
	{
		if (value < 0 || value > 100)
			throw new ArgumentException("Value for the Transparent property is out of range (0-100).");
		ViewState["Transparent"] = value;
	}

	public ElementCollection GetChildren()
	{
		return children;
	}
	
	/// <summary>
	/// Elements in the ElementCollection become real child controls only here, after the base class
	/// has built its own.
	/// </summary>
	protected override void CreateChildControls()
	{
		base.CreateChildControls();
		this.AddChildControls();
	}
	
	/// <summary>
	/// Registers four styles under the default class names: a white box with a 1 px solid black
	/// border, plus three copies of it that differ only in background color. Runs on every
	/// PreRender and, at design time, on every Render; re-registering replaces the table entries,
	/// but rules already marked as written are not emitted again.
	/// </summary>
	public virtual void CreateDefaultStyles()
	{
		#region initial control styles
		System.Web.UI.WebControls.Style s = new System.Web.UI.WebControls.Style();
		s.BackColor = System.Drawing.Color.White;
		s.BorderColor = System.Drawing.Color.Black;
		s.BorderStyle = System.Web.UI.WebControls.BorderStyle.Solid;
		s.BorderWidth = System.Web.UI.WebControls.Unit.Pixel(1);

		// With a null Page, RegisterStyle stores nothing, so these defaults can be looked up only
		// when the element sits on a page.
		this.RegisterStyle(s, "PalominoUIElementDefault", this.Page);
		
		System.Web.UI.WebControls.Style s1 = new System.Web.UI.WebControls.Style();
		s1.CopyFrom(s);
		s1.BackColor = C1.Web.Editor.C1WebColorConverter.ParseHtmlColor("Gray");
		this.RegisterStyle(s1, "PalominoUIElementDisabled", this.Page);
		
		System.Web.UI.WebControls.Style s2 = new System.Web.UI.WebControls.Style();
		s2.CopyFrom(s);
		s2.BackColor = C1.Web.Editor.C1WebColorConverter.ParseHtmlColor("#FFDFA9");
		this.RegisterStyle(s2, "PalominoUIElementHot", this.Page);
		
		System.Web.UI.WebControls.Style s3 = new System.Web.UI.WebControls.Style();
		s3.CopyFrom(s);
		s3.BackColor = C1.Web.Editor.C1WebColorConverter.ParseHtmlColor("#FFB663");
		this.RegisterStyle(s3, "PalominoUIElementPressed", this.Page);
		#endregion		
	}
	
	/// <summary>
	/// Order matters: header style rules are written first, then the ScriptManager is fetched and
	/// this control registered with it. At runtime a page without a ScriptManager throws
	/// HttpException here.
	/// </summary>
	protected override void OnPreRender(EventArgs e)
	{
		base.OnPreRender(e);
		this.ensurePageStyleCreated();
			
		if (!isDesignTime)
		{
			scriptManagerCurrent = System.Web.UI.ScriptManager.GetCurrent(this.Page);
			if (scriptManagerCurrent == null)
				throw new System.Web.HttpException(
					C1.Util.Localization.C1Localizer.GetString(
					"A ScriptManager control must exist on the current page."));
			
			scriptManagerCurrent.RegisterScriptControl<UIElement>(this);
		}
			
			
	}
	
	/// <summary>
	/// At design time the PreRender style work is skipped, so default styles are registered here
	/// and children are rendered straight from Controls. At runtime RenderContents is used instead.
	/// After the div closes, descriptors are registered with the ScriptManager obtained in
	/// OnPreRender.
	/// </summary>
	protected override void Render(System.Web.UI.HtmlTextWriter w)
	{
		if (isDesignTime)
			this.CreateDefaultStyles();
		this.ensurePageStyleCreated(w);
		this.AddStyleAttributes(w);
		this.RenderOpenTag(w);
		if (!isDesignTime)
		{
			this.RenderContents(w);
		}
		else
		{
			foreach (System.Web.UI.Control childElement in this.Controls)
			{
				childElement.RenderControl(w);
			}
		}
		this.RenderCloseTag(w);
		if (!isDesignTime)
			scriptManagerCurrent.RegisterScriptDescriptors(this);
	}

	/// <summary>
	/// Returns 0x0 for a hidden element. Otherwise each dimension keeps its value only when it is
	/// in pixels and is 0 for any other unit; for example, Width 50% and Height 30px give (0, 30).
	/// </summary>
	internal System.Drawing.Size GetPixelSize()
	{
		System.Drawing.Size s = new System.Drawing.Size(0, 0);

		if ( !this.IsDisplayVisible() )
			return s;

		System.Web.UI.WebControls.Unit tUnit = this.Width;
		if (tUnit.Type == System.Web.UI.WebControls.UnitType.Pixel)
		{
			s.Width = (int)tUnit.Value;
		}
		tUnit = this.Height;
		if (tUnit.Type == System.Web.UI.WebControls.UnitType.Pixel)
		{
			s.Height = (int)this.Height.Value;
		}
		return s;
	}

	/// <summary>
	/// The disabled class replaces CssClass only at design time; at runtime CssClass is returned
	/// whatever Enabled is.
	/// </summary>
	protected virtual string GetCssClassName()
	{
		if (isDesignTime && !this.Enabled)
			return this.GetCssClassDisabled();
		return this.CssClass;
	}
	
	protected virtual System.Web.UI.WebControls.Style GetCurrentStyle()
	{
		System.Web.UI.WebControls.Style style;
		if (isDesignTime && !this.Enabled)
			style = this.GetRegisteredStyle(this.GetCssClassDisabled());
		else
			style = this.GetRegisteredStyle(this.CssClass);
		return style;
	}
	
	internal 			int GetFixedWidth()	{	return this.fixedWidth;	}
	internal 			void SetFixedWidth(int value)	
	{	this.fixedWidth = value;	}
		
	internal 			int GetFixedHeight()	{	return this.fixedHeight;	}
	internal 			void SetFixedHeight(int value)	
	{	this.fixedHeight = value;	}
	internal 			int GetFixedTop()	{	return this.fixedTop;	}
	internal 			void SetFixedTop(int value)	
	{	this.fixedTop = value;	}
	internal 			int GetFixedLeft()	{	return this.fixedLeft;	}
	internal 			void SetFixedLeft(int value)	
	{	this.fixedLeft = value;	}
	internal 			string GetFloatValue()	{	return this.floatValue;	}
	internal 			void SetFloatValue(string value)	
	{	this.floatValue = value;	}
	#endregion

	#region ScriptControl
	/// <summary>
	/// 添加脚本描述信息
	/// </summary>
	public System.Collections.Generic.IEnumerable<System.Web.UI.ScriptDescriptor> GetScriptDescriptors()
	{
		System.Collections.Generic.List<System.Web.UI.ScriptDescriptor> descriptors = new System.Collections.Generic.List<System.Web.UI.ScriptDescriptor>();
		// The client type name comes from GetClientTypeName, so a subclass changes its client
		// component by overriding GetControlName.
		System.Web.UI.ScriptControlDescriptor descriptor = new System.Web.UI.ScriptControlDescriptor(this.GetClientTypeName(), this.ClientID);
		this.AddScriptProperties(descriptor);
		descriptors.Add(descriptor);
		return descriptors;
	}
	
	/// <summary>
	/// 添加脚本引用信息
	/// </summary>
	public System.Collections.Generic.IEnumerable<System.Web.UI.ScriptReference> GetScriptReferences()
	{
		// Returns an empty list, so this control registers no script files of its own.
		return new System.Collections.Generic.List<System.Web.UI.ScriptReference>();
	}
	#endregion

	#region overridable      
	/// <summary>
	/// Builds the div's attributes. Fixed sizes take precedence over Width and Height, and fixed
	/// left and top are written whenever positive. ViewState Left, Top and position:absolute are
	/// written only for children of a CanvasPanel, and overflow:hidden is always added.
	/// </summary>
	protected virtual void AddStyleAttributes(System.Web.UI.HtmlTextWriter writer)
	{
		writer.AddAttribute(System.Web.UI.HtmlTextWriterAttribute.Id, this.ClientID);
		if (this.IsRetargetEnabled())
			writer.AddAttribute("retargettouielem", "1");

		if (this.GetFixedWidth() > 0)
			writer.AddStyleAttribute(System.Web.UI.HtmlTextWriterStyle.Width, this.GetFixedWidth() + "px");
		else if (!this.Width.IsEmpty)
			writer.AddStyleAttribute(System.Web.UI.HtmlTextWriterStyle.Width, this.Width.ToString());

		if (this.GetFixedHeight() > 0)
			writer.AddStyleAttribute(System.Web.UI.HtmlTextWriterStyle.Height, this.GetFixedHeight() + "px");
		else if (!this.Height.IsEmpty)
			writer.AddStyleAttribute(System.Web.UI.HtmlTextWriterStyle.Height, this.Height.ToString());
			
		bool isSetLeft = false;
		bool isSetTop = false;
		// Example: a fixed left of 0 or -1 counts as unset, so a CanvasPanel child with Left 12
		// renders left:12px.
		if (this.GetFixedLeft() > 0)
		{
			writer.AddStyleAttribute(System.Web.UI.HtmlTextWriterStyle.Left, this.GetFixedLeft() + "px");
			isSetLeft = true;
		}
		if (this.GetFixedTop() > 0)
		{
			writer.AddStyleAttribute(System.Web.UI.HtmlTextWriterStyle.Top, this.GetFixedTop() + "px");
			isSetTop = true;
		}

		if (this.parentElement != null)
		{
			if (this.parentElement is CanvasPanel)
			{
				writer.AddStyleAttribute(System.Web.UI.HtmlTextWriterStyle.Position, "absolute");

				if (!isSetLeft)
				{
					writer.AddStyleAttribute(System.Web.UI.HtmlTextWriterStyle.Left, this.GetLeft() + "px");
					isSetLeft = true;
				}
				if (!isSetTop)
				{
					writer.AddStyleAttribute(System.Web.UI.HtmlTextWriterStyle.Top, this.GetTop() + "px");
					isSetTop = true;
				}
			}
		}
		writer.AddStyleAttribute(System.Web.UI.HtmlTextWriterStyle.Overflow, "hidden");
			
		string cssClass = this.GetCssClassName();
		System.Web.UI.WebControls.Style style = this.GetCurrentStyle();
		// The registered style's inline attributes are written only at design time; at runtime the
		// page's CSS rules provide them.
		if (this.isDesignTime)
		{
			style.AddAttributesToRender(writer, this);
		}
		// Example: class PalominoUIElementDefault with a registered style whose CssClass is 'x'
		// renders class="PalominoUIElementDefault x".
		if (style.CssClass != "")
		{
			cssClass = ((cssClass == "") ? "" : (cssClass + " ")) + style.CssClass;
		}
		writer.AddAttribute(System.Web.UI.HtmlTextWriterAttribute.Class, cssClass);

		if (!this.IsDisplayVisible())
			writer.AddStyleAttribute(System.Web.UI.HtmlTextWriterStyle.Display, "none");

		// Example: Transparent 40 renders filter alpha(opacity = 40) for IE and opacity 0.4
		// elsewhere. The invariant culture keeps the decimal separator a dot.
		if (this.GetTransparent() < 100)
		{
			if (this.GetBrowserInfo().IsIE)
				writer.AddStyleAttribute(System.Web.UI.HtmlTextWriterStyle.Filter, "alpha(opacity = " + this.GetTransparent() + ")");
			else
				writer.AddStyleAttribute("opacity", (this.GetTransparent() / 100.0).ToString(System.Globalization.CultureInfo.InvariantCulture));
		}

		if (this.GetFloatValue() != "")
			writer.AddStyleAttribute("float", this.GetFloatValue());
	}

	protected virtual void RenderOpenTag(System.Web.UI.HtmlTextWriter writer)
	{
		writer.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Div);
	}
	
	protected virtual void RenderCloseTag(System.Web.UI.HtmlTextWriter writer)
	{
	    writer.RenderEndTag();
	}

	/// <summary>
	/// Children are added to Controls in ElementCollection order, and each item is cast to
	/// UIElement by the foreach.
	/// </summary>
	protected virtual void AddChildControls()
	{
		foreach (UIElement o in this.GetChildren())
		{
			this.Controls.Add(o);
		}
	}

	/// <summary>
	/// Example: the base class yields C1.JS.WebEditor.UIElement.
	/// </summary>
	protected virtual string GetClientTypeName()
	{
		return "C1.JS.WebEditor." + GetControlName();
	}

	protected virtual string GetControlName()
	{
		return "UIElement";
	}

	/// <summary>
	/// Collects the server state the client component receives. displayVisible is sent only when
	/// false, and width and height only when set. Children are sent as their client IDs separated
	/// by semicolons, for example 'a;b;c'.
	/// </summary>
	protected virtual void AddScriptProperties(System.Web.UI.ScriptControlDescriptor descriptor)
	{
		descriptor.AddProperty("hitTestable", this.IsHitTestable());
		descriptor.AddProperty("cssClass", ResolveCssClass(CssClass));
		descriptor.AddProperty("cssClassHot",  ResolveCssClass(GetCssClassHot()));
		descriptor.AddProperty("cssClassPressed",ResolveCssClass(GetCssClassPressed()));
		descriptor.AddProperty("cssClassDisabled", ResolveCssClass(GetCssClassDisabled()));
		descriptor.AddProperty("enabled", Enabled);
		descriptor.AddProperty("dragable", IsDragable());
		descriptor.AddProperty("dropContainer", IsDropContainer());
		descriptor.AddProperty("dropGroup", GetDropGroup());
		descriptor.AddProperty("floatable", IsFloatable());
		descriptor.AddProperty("positionState", GetPositionState());
		descriptor.AddProperty("dockStyle", GetDockStyle());
		descriptor.AddProperty("transparent", GetTransparent());
		if (!IsDisplayVisible())
			descriptor.AddProperty("displayVisible", IsDisplayVisible());

		if (!Height.IsEmpty)
		{
			descriptor.AddProperty("height", Height.ToString());
		}
		if (!Width.IsEmpty)
		{
			descriptor.AddProperty("width", Width.ToString());
		}
		descriptor.AddProperty("left", GetLeft());
		descriptor.AddProperty("top", GetTop());
		descriptor.AddProperty("hint", GetHint());

		string childIds = "";
		for (int i = 0; i < GetChildren().Count; i++)
		{
			UIElement c = GetChildren().GetItem(i);
			if (i > 0) childIds += ";";
			childIds += c.ClientID;
		}
		descriptor.AddProperty("children", childIds);

	}

	/// <summary>
	/// Appends the registered style's own CssClass after the name, for example
	/// 'PalominoUIElementHot extra'. An empty name, or a style with an empty CssClass, returns the
	/// input unchanged.
	/// </summary>
	protected string ResolveCssClass(string cssClass)
	{
		System.Web.UI.WebControls.Style style = this.GetRegisteredStyle(cssClass);
		if ( cssClass != "" && style != null && style.CssClass != "" )
			cssClass = cssClass + " " + style.CssClass;
		return cssClass;
	}
    #endregion

	#region ResolveUrl

	/// <summary>
	/// Hides Control.ResolveUrl, so every call through a UIElement reference is resolved by the
	/// root element.
	/// </summary>
	public new string ResolveUrl(string url)
	{
		return ResolveClientUrlOrResource(url);
	}

	public string ResolveClientUrlOrResource(string file)
	{
		return this.GetRootElement().ResolveClientUrlOrResourceInternal(file);
	}
	/// <summary>
	/// A res: URL becomes a WebResource URL for an embedded resource under resourcePrefix. With no
	/// Page, the static cachedPage from an earlier call is used, and with neither the result is an
	/// empty string. Any other URL goes through ResolveClientUrl.
	/// </summary>
	private string ResolveClientUrlOrResourceInternal(string relativeFile)
{
		System.Web.UI.Page usePage = this.Page;
		if (cachedPage != null && usePage == null)
		{
			usePage = cachedPage;
		}

		if (relativeFile.StartsWith("res:"))
		{
			if (usePage == null)
				return "";

			// Example: 'res:img/a.gif' loses its four-character prefix to become 'img/a.gif',
			// which GetFullResourceName qualifies with resourcePrefix.
			string resFilePathUrl = relativeFile.Remove(0, 4);
			string url = usePage.ClientScript.GetWebResourceUrl(ownerType, this.GetFullResourceName(resFilePathUrl));
			cachedPage = usePage;
			return url;
		}
		else
			return this.ResolveClientUrl(relativeFile);
    }

	/// <summary>
	/// Adds the prefix unless it already appears anywhere in the name, so names that are already
	/// qualified pass through unchanged.
	/// </summary>
	internal		string GetFullResourceName(string resFilePathUrl)
	{
		if (resFilePathUrl.IndexOf(resourcePrefix) != -1)
			return resFilePathUrl;

		return string.Format(resourcePrefix + "{0}", resFilePathUrl);		
	}

	/// <summary>
	/// ownerType picks the assembly that GetWebResourceUrl looks in, and resourcePrefix is
	/// prepended to resource names; both are public fields that other code can reassign.
	/// </summary>
	public System.Type ownerType = typeof(UIElement);
	public string resourcePrefix = "C1.Web.Palomino.Resources.";
    #endregion
}

	/// <summary>
	/// Helpers for elements that lay out content in an HTML table: tables get zero cell padding and
	/// spacing, cells are top-aligned, and each table, row and cell carries retargettouielem=1, the
	/// same attribute the div gets when retargeting is enabled.
	/// </summary>
	abstract class TableUIElement : UIElement
	{
		public	TableUIElement()
		{
		}
		
		protected override void AddScriptProperties(System.Web.UI.ScriptControlDescriptor descriptor)
		{
			base.AddScriptProperties(descriptor);
		}
		
		protected    System.Web.UI.WebControls.Table CreateTable()
		{
			System.Web.UI.WebControls.Table table = new System.Web.UI.WebControls.Table();
			table.Attributes.Add("retargettouielem", "1");
			table.CellPadding = 0;
			table.CellSpacing = 0;
			return table;
		}	
		
		/// <summary>
		/// Rows and cells are appended to their parent's Controls, so the order of calls fixes
		/// their order in the output.
		/// </summary>
		protected     System.Web.UI.WebControls.TableRow CreateRow(System.Web.UI.WebControls.Table table)
		{
			System.Web.UI.WebControls.TableRow row = new System.Web.UI.WebControls.TableRow();
			row.Attributes.Add("retargettouielem", "1");
			table.Controls.Add(row);
			return row;
		}
		
		protected     System.Web.UI.WebControls.TableCell CreateCell(System.Web.UI.WebControls.TableRow row)
		{
			System.Web.UI.WebControls.TableCell cell = new System.Web.UI.WebControls.TableCell();
			cell.Attributes.Add("retargettouielem", "1");
			cell.VerticalAlign = System.Web.UI.WebControls.VerticalAlign.Top;
			row.Controls.Add(cell);
			return cell;
		}
	}
