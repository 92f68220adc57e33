/*
 * Renders a text label as a child span holding its text, which is kept in view state and defaults
 * to empty. The same text is sent to the client script object.
 */
using System;
using System.Drawing;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.ComponentModel.Design;

[ToolboxData("<{0}:TextElement runat=server></{0}:TextElement>")]
internal class TextElement : UIElement
{
	public TextElement() : base() {}
	public TextElement(string text) : this() 
	{ 
		SetText(text); 
	}

	public TextElement(Rectangle bounds, string text) : base (bounds) 
	{ 
		SetText(text);
	}

	public TextElement(Rectangle bounds, string tagName, string text) : base(bounds, tagName) 
	{ 
		SetText(text);
	}

	virtual public string GetText()
	{ 
		object stored = ViewState["Text"];
		return (stored != null) ? (string)ViewState["Text"] : ""; 
	}

	virtual public void SetText(string value)
	{
		ViewState["Text"] = value;
	}

	protected override void AddStyleAttributes(System.Web.UI.HtmlTextWriter writer)
	{
		base.AddStyleAttributes(writer);
		// Only a fixed height is copied to line-height, so a single line of text centres
		// vertically; an empty or percentage height adds nothing.
		if( !IsHeightEmpty() && !IsHeightPercent())
			StyleHelper.AddStyleAttribute(writer, "line-height", Height.ToString());
	}

	protected override void AddChildControls()
	{
		HtmlGenericControl labelSpan= new HtmlGenericControl();
		// InnerText encodes the text, so markup in it shows as literal characters.
		labelSpan.InnerText = GetText();

		Controls.Add(labelSpan);
	}

	protected override String GetControlName()
	{
		return "TextUIElement";
	}

	override protected void AddScriptProperties(System.Web.UI.ScriptControlDescriptor descriptor)
	{
		base.AddScriptProperties (descriptor);
		descriptor.AddProperty("text", GetText());
	}
}
