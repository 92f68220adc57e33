/*
 * Adapts an AutoFormatFactory to the DesignerAutoFormat base so it can be offered as a design-time
 * format. It takes its name from the factory. On Apply, it copies the factory's styles onto a
 * C1WebEditor in the same order and under the same rules as the factory's own ApplyStyles, then
 * refreshes the designer.
 */
using System.ComponentModel.Design;
using System.Web.UI.Design;
using System.Web.UI.WebControls;
using C1.Web.Editor;
using System.Web.UI;

internal class EditorDesignerAutoFormat : DesignerAutoFormat
{
	/// <summary>
	/// Read on every apply rather than copied at construction, so the factory's current style
	/// objects are always used.
	/// </summary>
	private AutoFormatFactory _factory;
	internal EditorDesignerAutoFormat(AutoFormatFactory factory)
		: base(factory.Name)
	{
		_factory = factory;
	}


	/// <summary>
	/// Applies the formatting to the control.
	/// </summary>
	public override void Apply(System.Web.UI.Control Control)
	{
		ApplyStyles(Control, false);
	}

	/// <summary>
	/// Mirrors AutoFormatFactory.ApplyStyles step for step, so both paths leave the editor in the
	/// same state for the same factory; changes to one need matching changes in the other.
	/// </summary>
	internal void ApplyStyles(System.Web.UI.Control Control, bool transparent)
	{
		C1WebEditor editor = Control as C1WebEditor;

		if (transparent)
		{
			editor.ControlStyle.CopyFrom(_factory.Style);
		}
		else
		{
			// form properties.
			Unit w = editor.Width;
			// Size is saved before ControlStyle.Reset clears it and is written back after all
			// copies.
			Unit h = editor.Height;
			editor.ControlStyle.Reset();
			editor.ControlStyle.CopyFrom(_factory.Style);
			editor.PathSelectorStyle.Reset();
			editor.PathSelectorStyle.CopyFrom(_factory.PathSelectorStyle);
			editor.SpellCheckerTheme.Reset();
			editor.SpellCheckerTheme.CopyFrom(_factory.SpellCheckerTheme);
			editor.DropDownDialogStyle.Reset();
			editor.DropDownDialogStyle.CopyFrom(_factory.DropDownDialogStyle);
			editor.ToolBarStyle.Reset();
			editor.ToolBarStyle.CopyFrom(_factory.ToolBarStyle);

			editor.ToolBarItemStyle.Reset();
			editor.ToolBarItemStyle.CopyFrom(_factory.ToolBarItemStyle);
			editor.ToolBarItemDisabledStyle.Reset();
			editor.ToolBarItemDisabledStyle.CopyFrom(_factory.ToolBarItemDisabledStyle);
			editor.ToolBarItemPressedStyle.Reset();
			editor.ToolBarItemPressedStyle.CopyFrom(_factory.ToolBarItemPressedStyle);
			editor.ToolBarItemSelectedStyle.Reset();
			editor.ToolBarItemSelectedStyle.CopyFrom(_factory.ToolBarItemSelectedStyle);
			editor.ToolBarItemHotStyle.Reset();
			editor.ToolBarItemHotStyle.CopyFrom(_factory.ToolBarItemHotStyle);
			editor.ToolBarDragHolderSeparatorStyle.Reset();
			editor.ToolBarDragHolderSeparatorStyle.CopyFrom(_factory.ToolBarDragHolderSeparatorStyle);
			editor.ToolBarSeparatorStyle.Reset();
			editor.ToolBarSeparatorStyle.CopyFrom(_factory.ToolBarSeparatorStyle);

			editor.TopToolBarPanelStyle.Reset();
			editor.TopToolBarPanelStyle.CopyFrom(_factory.TopToolBarPanelStyle);
			editor.BottomToolBarPanelStyle.Reset();
			editor.BottomToolBarPanelStyle.CopyFrom(_factory.BottomToolBarPanelStyle);
			editor.Width = w;
			editor.Height = h;

			// Name here is the DesignerAutoFormat name, set from factory.Name in the constructor,
			// so this check matches the factory's own.
			if (this.Name == "Empty")
				editor.UseDefaultStyle = true;
			else
				editor.UseDefaultStyle = false;
		}

		// update design time html.
		IDesignerHost host = (editor != null && editor.Site != null) ? editor.Site.GetService(typeof(IDesignerHost)) as IDesignerHost : null;
		ControlDesigner designer = (host != null) ? host.GetDesigner(editor) as ControlDesigner : null;
		if (designer == null) return;
		designer.UpdateDesignTimeHtml();
	}
}
