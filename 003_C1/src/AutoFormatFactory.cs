/*
 * Holds one named set of editor styles and pushes it onto a C1WebEditor. Each style property is
 * created empty the first time it is read, so a format can be filled in piece by piece and every
 * slot still yields an object when it is applied. Apply runs ApplyStyles in full mode. Full mode
 * resets each editor style and recopies it from the matching property, keeps the editor's width
 * and height, and then asks the design-time designer to redraw. CreateAutoFormat wraps a factory
 * in EditorDesignerAutoFormat, which reads the same properties through its reference to the
 * factory.
 */
using C1.Web.Editor.Styles;
using System.Web.UI.Design;
using C1.Web.Editor;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.ComponentModel.Design;
using System.Windows.Forms;

/// <summary>
/// The base Style and Name come from StyleSetBase; Name also decides UseDefaultStyle when the set
/// is applied.
/// </summary>
internal class AutoFormatFactory : StyleSetBase
{
	/// <summary>
	/// Backing fields stay null until their property is first read; the getters below fill them.
	/// </summary>
	private C1.Web.Editor.ExtendedItemStyle wDropDownDialogStyle;

	private C1.Web.Editor.ExtendedItemStyle wToolBarStyle;

	private C1.Web.Editor.ExtendedItemStyle wToolBarItemStyle;

	private C1.Web.Editor.ExtendedItemStyle wToolBarItemDisabledStyle;

	private C1.Web.Editor.ExtendedItemStyle wToolBarItemPressedStyle;

	private C1.Web.Editor.ExtendedItemStyle wToolBarItemSelectedStyle;

	private C1.Web.Editor.ExtendedItemStyle wToolBarItemHotStyle;

	private C1.Web.Editor.ExtendedItemStyle wToolBarDragHolderSeparatorStyle;

	private C1.Web.Editor.ExtendedItemStyle wToolBarSeparatorStyle;

	private C1.Web.Editor.ExtendedItemStyle wTopToolBarPanelStyle;

	private C1.Web.Editor.ExtendedItemStyle wBottomToolBarPanelStyle;

	private C1WebSpellCheckerTheme wSpellCheckerTheme;

	private PathSelectorStyle wpathSelectorStyle;

	/// <summary>
	/// Only the name is stored; all style slots start unset and are created lazily.
	/// </summary>
	internal AutoFormatFactory(string name)
		: base(name)
	{
	}

	/// <summary>
	/// DropDownDialogStyle property.
	/// </summary>
	public C1.Web.Editor.ExtendedItemStyle DropDownDialogStyle
	{
		// Creating on demand lets a caller set values without allocating first, and ApplyStyles
		// never passes null to CopyFrom. An untouched slot copies an empty style, which leaves the
		// editor's matching style cleared after its Reset.
		get
		{
			if (wDropDownDialogStyle == null)
			{
				wDropDownDialogStyle = new ExtendedItemStyle();
			}
			return wDropDownDialogStyle;
		}
	}
    /// <summary>
    /// ToolBarStyle property.
    /// </summary>
	public C1.Web.Editor.ExtendedItemStyle ToolBarStyle
	{
		get
		{
			if (wToolBarStyle == null)
			{
				wToolBarStyle = new ExtendedItemStyle();
			}
			return wToolBarStyle;
		}
	}
    /// <summary>
    /// ToolBarItemStyle property.
    /// </summary>
	public C1.Web.Editor.ExtendedItemStyle ToolBarItemStyle 
	{
		get
		{
			if (wToolBarItemStyle == null)
			{
				wToolBarItemStyle = new ExtendedItemStyle();
			}
			return wToolBarItemStyle;
		}
	}
    /// <summary>
    /// ToolBarItemDisabledStyle property.
    /// </summary>
	public C1.Web.Editor.ExtendedItemStyle ToolBarItemDisabledStyle
	{
		get
		{
			if (wToolBarItemDisabledStyle == null)
			{
				wToolBarItemDisabledStyle = new ExtendedItemStyle();
			}
			return wToolBarItemDisabledStyle;
		}
	}
    /// <summary>
    /// ToolBarItemPressedStyle property.
    /// </summary>
	public C1.Web.Editor.ExtendedItemStyle ToolBarItemPressedStyle
	{
		get
		{
			if (wToolBarItemPressedStyle == null)
			{
				wToolBarItemPressedStyle = new ExtendedItemStyle();
			}
			return wToolBarItemPressedStyle;
		}
	}
    /// <summary>
    /// ToolBarItemSelectedStyle property.
    /// </summary>
	public C1.Web.Editor.ExtendedItemStyle ToolBarItemSelectedStyle
	{
		get
		{
			if (wToolBarItemSelectedStyle == null)
			{
				wToolBarItemSelectedStyle = new ExtendedItemStyle();
			}
			return wToolBarItemSelectedStyle;
		}
	}
    /// <summary>
    /// ToolBarItemHotStyle property
    /// </summary>
	public C1.Web.Editor.ExtendedItemStyle ToolBarItemHotStyle
	{
		get
		{
			if (wToolBarItemHotStyle == null)
			{
				wToolBarItemHotStyle = new ExtendedItemStyle();
			}
			return wToolBarItemHotStyle;
		}
	}
    /// <summary>
    /// ToolBarDragHolderSeparatorStyle property
    /// </summary>
	public C1.Web.Editor.ExtendedItemStyle ToolBarDragHolderSeparatorStyle
	{
		get
		{
			if (wToolBarDragHolderSeparatorStyle == null)
			{
				wToolBarDragHolderSeparatorStyle = new ExtendedItemStyle();
			}
			return wToolBarDragHolderSeparatorStyle;
		}
	}
    /// <summary>
    /// ToolBarSeparatorStyle property.
    /// </summary>
	public C1.Web.Editor.ExtendedItemStyle ToolBarSeparatorStyle
	{
		get
		{
			if (wToolBarSeparatorStyle == null)
			{
				wToolBarSeparatorStyle = new ExtendedItemStyle();
			}
			return wToolBarSeparatorStyle;
		}
	}
    /// <summary>
    /// TopToolBarPanelStyle property.
    /// </summary>
	public C1.Web.Editor.ExtendedItemStyle TopToolBarPanelStyle
	{
		get
		{
			if (wTopToolBarPanelStyle == null)
			{
				wTopToolBarPanelStyle = new ExtendedItemStyle();
			}
			return wTopToolBarPanelStyle;
		}
	}
    /// <summary>
    /// BottomToolBarPanelStyle property.
    /// </summary>
	public C1.Web.Editor.ExtendedItemStyle BottomToolBarPanelStyle
	{
		get
		{
			if (wBottomToolBarPanelStyle == null)
			{
				wBottomToolBarPanelStyle = new ExtendedItemStyle();
			}
			return wBottomToolBarPanelStyle;
		}
	}
    /// <summary>
    /// SpellCheckerTheme property.
    /// </summary>
	public C1WebSpellCheckerTheme SpellCheckerTheme
	{
		// Same lazy pattern, but with the spell checker theme type, so it matches
		// editor.SpellCheckerTheme for CopyFrom.
		get
		{
			if (wSpellCheckerTheme == null)
			{
				wSpellCheckerTheme = new C1WebSpellCheckerTheme();
			}
			return wSpellCheckerTheme;
		}
	}
    /// <summary>
    /// PathSelectorStyle property.
    /// </summary>
	public PathSelectorStyle PathSelectorStyle
	{
		get
		{
			if (wpathSelectorStyle == null)
			{
				wpathSelectorStyle = new PathSelectorStyle();
			}

			return wpathSelectorStyle;
		}
	}
    /// <summary>
    /// Applies the formatting to the control.
    /// </summary>
    /// <param name="Control">Control.</param>
	public override void Apply(System.Web.UI.Control Control)
	{
		// Always uses full mode; the transparent path is reached only by calling ApplyStyles
		// directly.
		ApplyStyles(Control, false);
	}

	/// <summary>
	/// With transparent true, only the base Style is copied over the editor's ControlStyle, with no
	/// Reset first. Properties the set leaves unset keep their current values, and the other style
	/// objects are untouched. With false, each editor style is cleared and then filled from this
	/// set.
	/// </summary>
	internal void ApplyStyles(System.Web.UI.Control Control, bool transparent)
	{
		C1WebEditor editor = Control as C1WebEditor;

		if (transparent)
		{
			editor.ControlStyle.CopyFrom(this.Style);
		}
		else
		{
			// form properties.
			Unit w = editor.Width;
			// Width and Height are read before ControlStyle.Reset because WebControl keeps them in
			// ControlStyle; the reset would drop them, so they are written back below.
			Unit h = editor.Height;
			editor.ControlStyle.Reset();
			editor.ControlStyle.CopyFrom(this.Style);
			editor.PathSelectorStyle.Reset();
			editor.PathSelectorStyle.CopyFrom(this.PathSelectorStyle);
			editor.SpellCheckerTheme.Reset();
			editor.SpellCheckerTheme.CopyFrom(this.SpellCheckerTheme);
			editor.DropDownDialogStyle.Reset();
			editor.DropDownDialogStyle.CopyFrom(this.DropDownDialogStyle);
			editor.ToolBarStyle.Reset();
			editor.ToolBarStyle.CopyFrom(this.ToolBarStyle);

			editor.ToolBarItemStyle.Reset();
			editor.ToolBarItemStyle.CopyFrom(this.ToolBarItemStyle);
			editor.ToolBarItemDisabledStyle.Reset();
			editor.ToolBarItemDisabledStyle.CopyFrom(this.ToolBarItemDisabledStyle);
			editor.ToolBarItemPressedStyle.Reset();
			editor.ToolBarItemPressedStyle.CopyFrom(this.ToolBarItemPressedStyle);
			editor.ToolBarItemSelectedStyle.Reset();
			editor.ToolBarItemSelectedStyle.CopyFrom(this.ToolBarItemSelectedStyle);
			editor.ToolBarItemHotStyle.Reset();
			editor.ToolBarItemHotStyle.CopyFrom(this.ToolBarItemHotStyle);
			editor.ToolBarDragHolderSeparatorStyle.Reset();
			editor.ToolBarDragHolderSeparatorStyle.CopyFrom(this.ToolBarDragHolderSeparatorStyle);
			editor.ToolBarSeparatorStyle.Reset();
			editor.ToolBarSeparatorStyle.CopyFrom(this.ToolBarSeparatorStyle);

			editor.TopToolBarPanelStyle.Reset();
			editor.TopToolBarPanelStyle.CopyFrom(this.TopToolBarPanelStyle);
			editor.BottomToolBarPanelStyle.Reset();
			editor.BottomToolBarPanelStyle.CopyFrom(this.BottomToolBarPanelStyle);
			// Restoring the size after all copies means the format never changes the control's
			// dimensions; for example, a 600px by 400px editor stays that size whatever the set
			// holds.
			editor.Width = w;
			editor.Height = h;

			// Only a set named exactly "Empty" turns UseDefaultStyle on; any other name, including
			// "empty" in a different case, turns it off.
			if (this.Name == "Empty")
				editor.UseDefaultStyle = true;
			else
				editor.UseDefaultStyle = false;
		}

		// update design time html.
		IDesignerHost host = (editor != null && editor.Site != null) ? editor.Site.GetService(typeof(IDesignerHost)) as IDesignerHost : null;
		// Without a site, as at run time, or without a ControlDesigner, there is nothing to redraw
		// and the method ends here.
		ControlDesigner designer = (host != null) ? host.GetDesigner(editor) as ControlDesigner : null;
		if (designer == null) return;
		// Refreshes the design surface so the new styles show at once.
		designer.UpdateDesignTimeHtml();	
	}

	/// <summary>
	/// Wraps the factory in the DesignerAutoFormat type that designers expect. The wrapper keeps a
	/// reference rather than a snapshot, so later changes to the factory's styles are seen when it
	/// applies.
	/// </summary>
	internal static DesignerAutoFormat CreateAutoFormat(AutoFormatFactory factory)
	{
		return new EditorDesignerAutoFormat(factory);
	}
}
