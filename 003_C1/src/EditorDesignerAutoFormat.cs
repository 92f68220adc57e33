using System.ComponentModel.Design;
using System.Web.UI.Design;
using System.Web.UI.WebControls;
using C1.Web.Editor;
using System.Web.UI;

/// <summary>
/// Designer-facing wrapper around an AutoFormatFactory, so one style preset can appear in the
/// design-time auto format list under the factory's name.
/// </summary>
internal class EditorDesignerAutoFormat : DesignerAutoFormat
{
	private AutoFormatFactory wHostC1EditorAutoFormat;
	internal EditorDesignerAutoFormat(AutoFormatFactory HostC1EditorAutoFormat)
		: base(HostC1EditorAutoFormat.Name)
	{
		wHostC1EditorAutoFormat = HostC1EditorAutoFormat;
	}


	/// <summary>
	/// Applies the formatting to the control.
	/// </summary>
	public override void Apply(System.Web.UI.Control Control)
	{
		ApplyStyles(Control, false);
	}

	/// <summary>
	/// With transparent set, only the control style is copied over the current one; otherwise every
	/// style group is reset and replaced by the preset's copy.
	/// </summary>
	internal void ApplyStyles(System.Web.UI.Control Control, bool transparent)
	{
		// A control that is not a C1WebEditor leaves editor null, and the style calls below then
		// throw.
		C1WebEditor editor = Control as C1WebEditor;

		if (transparent)
		{
			editor.ControlStyle.CopyFrom(wHostC1EditorAutoFormat.Style);
		}
		else
		{
			// form properties.
			Unit w = editor.Width;
			Unit h = editor.Height;
			editor.ControlStyle.Reset();
			editor.ControlStyle.CopyFrom(wHostC1EditorAutoFormat.Style);
			editor.PathSelectorStyle.Reset();
			editor.PathSelectorStyle.CopyFrom(wHostC1EditorAutoFormat.PathSelectorStyle);
			editor.SpellCheckerTheme.Reset();
			editor.SpellCheckerTheme.CopyFrom(wHostC1EditorAutoFormat.SpellCheckerTheme);
			editor.DropDownDialogStyle.Reset();
			editor.DropDownDialogStyle.CopyFrom(wHostC1EditorAutoFormat.DropDownDialogStyle);
			editor.ToolBarStyle.Reset();
			editor.ToolBarStyle.CopyFrom(wHostC1EditorAutoFormat.ToolBarStyle);

			editor.ToolBarItemStyle.Reset();
			editor.ToolBarItemStyle.CopyFrom(wHostC1EditorAutoFormat.ToolBarItemStyle);
			editor.ToolBarItemDisabledStyle.Reset();
			editor.ToolBarItemDisabledStyle.CopyFrom(wHostC1EditorAutoFormat.ToolBarItemDisabledStyle);
			editor.ToolBarItemPressedStyle.Reset();
			editor.ToolBarItemPressedStyle.CopyFrom(wHostC1EditorAutoFormat.ToolBarItemPressedStyle);
			editor.ToolBarItemSelectedStyle.Reset();
			editor.ToolBarItemSelectedStyle.CopyFrom(wHostC1EditorAutoFormat.ToolBarItemSelectedStyle);
			editor.ToolBarItemHotStyle.Reset();
			editor.ToolBarItemHotStyle.CopyFrom(wHostC1EditorAutoFormat.ToolBarItemHotStyle);
			editor.ToolBarDragHolderSeparatorStyle.Reset();
			editor.ToolBarDragHolderSeparatorStyle.CopyFrom(wHostC1EditorAutoFormat.ToolBarDragHolderSeparatorStyle);
			editor.ToolBarSeparatorStyle.Reset();
			editor.ToolBarSeparatorStyle.CopyFrom(wHostC1EditorAutoFormat.ToolBarSeparatorStyle);

			editor.TopToolBarPanelStyle.Reset();
			editor.TopToolBarPanelStyle.CopyFrom(wHostC1EditorAutoFormat.TopToolBarPanelStyle);
			editor.BottomToolBarPanelStyle.Reset();
			editor.BottomToolBarPanelStyle.CopyFrom(wHostC1EditorAutoFormat.BottomToolBarPanelStyle);
			editor.Width = w;
			editor.Height = h;

			// Only the preset named "Empty" turns the built-in default style back on; every other
			// preset turns it off so its own styles take effect.
			if (this.Name == "Empty")
				editor.UseDefaultStyle = true;
			else
				editor.UseDefaultStyle = false;
		}

		// update design time html.
		IDesignerHost host = (editor != null && editor.Site != null) ? editor.Site.GetService(typeof(IDesignerHost)) as IDesignerHost : null;
		ControlDesigner designer = (host is IDesignerHost) ? host.GetDesigner(editor) as ControlDesigner : null;
		if (!(designer is ControlDesigner)) return;
		designer.UpdateDesignTimeHtml();
	}
}
