/*
 * Renders as a single input element of type text whose value attribute carries the stored text,
 * and adds no child controls. The text and text mode live in view state, defaulting to empty and
 * SingleLine; only the text is sent to the client script object.
 */
using System;
using System.Drawing;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.ComponentModel.Design;

[ToolboxData("<{0}:TextInputElement runat=server></{0}:TextInputElement>")]
internal class TextInputElement : UIElement
{
	public TextInputElement() : base() {}
	public TextInputElement(string text) : this() 
	{ 
		SetText(text); 
	}

	public TextInputElement(Rectangle bounds, string text) : base (bounds) 
	{ 
		SetText(text);
	}

	public TextInputElement(Rectangle bounds, string tagName, string text) : base(bounds, tagName) 
	{ 
		SetText(text);
	}

	virtual public TextBoxMode GetTextMode()
	{ 
		object stored = ViewState["TextMode"];
		return (stored != null) ? (TextBoxMode)ViewState["TextMode"] : TextBoxMode.SingleLine; 
	}

	virtual public void SetTextMode(TextBoxMode value)
	{
		ViewState["TextMode"] = value;
	}

	virtual public string GetText()
	{ 
		object stored = ViewState["Text"];
		// An unset text reads as empty, so the value attribute is still written with no
		// characters.
		return (stored != null) ? (string)ViewState["Text"] : ""; 
	}

	virtual public void SetText(string value)
	{
		ViewState["Text"] = value;
	}

	protected override void AddStyleAttributes(System.Web.UI.HtmlTextWriter writer)
	{
		base.AddStyleAttributes(writer);
		writer.AddAttribute("type", "text");
		writer.AddAttribute(HtmlTextWriterAttribute.Value, GetText());
		// The disabled attribute is written only when the control is not enabled.
		if (!Enabled)
			writer.AddAttribute(HtmlTextWriterAttribute.Disabled, "true");

		switch (GetTextMode())
		{
			case TextBoxMode.SingleLine:
			{
				break;
			}
			case TextBoxMode.MultiLine:
			{
				break; 
			}
			case TextBoxMode.Password:
			{
				break;
			}
		}
	}

	protected override void RenderOpenTag(HtmlTextWriter writer)
	{
		// Attributes queued on the writer before this call, including type and value, attach to
		// this input tag.
		writer.RenderBeginTag(HtmlTextWriterTag.Input);
	}

	protected override void RenderCloseTag(HtmlTextWriter writer)
	{
		writer.RenderEndTag();
	}

	/// <summary>
	/// Left empty because an input element carries no content.
	/// </summary>
	protected override void AddChildControls()
	{
	}

	protected override String GetControlName()
	{
		return "TextInputElement";
	}

	override protected void AddScriptProperties(System.Web.UI.ScriptControlDescriptor descriptor)
	{
		base.AddScriptProperties (descriptor);
		descriptor.AddProperty("text", GetText());
	}
}
