/*
 * Lays out its visible child elements in a pair of nested tables: an outer one-cell table holds an
 * inner table whose cells carry the children, with one row for all of them when horizontal and one
 * row each when vertical. Orientation and children alignment live in view state, with Horizontal
 * and Near as defaults, while spacing is a plain field. All three are also sent to the client
 * script object.
 */
using System;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Drawing.Design;
using C1.Web.Editor;

[ToolboxData("<{0}:StackPanel runat=server></{0}:StackPanel>")]
internal class StackPanel : TableUIElement
{
	/// <summary>
	/// Kept outside view state, so it returns to 0 on each new instance and must be set again per
	/// request; it becomes the inner table's cell spacing.
	/// </summary>
	int _spacing = 0;

	public StackPanel() : base() 
	{ 
	}

	virtual public Orientation GetOrientation()
	{ 
		object orient = ViewState["Orientation"];
		return (orient != null) ? (Orientation)ViewState["Orientation"] : Orientation.Horizontal; 
	}

	virtual public void SetOrientation(Orientation value)
	{
		ViewState["Orientation"] = value;
	}

	public int GetSpacing()
	{
		return _spacing;
	}

	public void SetSpacing(int value)
	{
		_spacing = value;
	}

	public ChildrenAlignEnum GetChildrenAlign()
	{ 
		object align = ViewState["ChildrenAlign"];
		return (align != null) ? (ChildrenAlignEnum)ViewState["ChildrenAlign"] : ChildrenAlignEnum.Near; 
	}

	public void SetChildrenAlign(ChildrenAlignEnum value)
	{
		ViewState["ChildrenAlign"] = value;
	}

	protected override void AddStyleAttributes(HtmlTextWriter writer)
	{
		base.AddStyleAttributes (writer);
	}

	protected override void RenderOpenTag(HtmlTextWriter writer)
	{
		base.RenderOpenTag(writer);
	}

	protected override void RenderCloseTag(HtmlTextWriter writer)
	{
		base.RenderCloseTag(writer);
	}

	protected override void AddChildControls()
	{
		Table panelsTable = CreateTable();
		if (GetOrientation() == Orientation.Horizontal)
		{
			TableRow rowMain = CreateRow(panelsTable);
			TableCell cellMain = CreateCell(rowMain);

			Table panelRatioTable = CreateTable();

			// A fixed height, such as 200px, is copied to both tables; an empty or percentage
			// height, such as 50%, makes both tables 100% tall instead.
			if (!IsHeightEmpty() && !IsHeightPercent())
			{
				panelsTable.Height = this.Height;
				panelRatioTable.Height = this.Height;
			}
			else
			{
				panelsTable.Height = new Unit(100, UnitType.Percentage);
				panelRatioTable.Height = new Unit(100, UnitType.Percentage);
			}

			panelRatioTable.CellSpacing = GetSpacing();
			cellMain.Controls.Add(panelRatioTable);

			TableRow rowRatio = CreateRow(panelRatioTable);

			// Children that are not display-visible get no cell, so the row holds only the visible
			// ones.
			foreach (UIElement ctrl in GetChildren())
				if (ctrl.IsDisplayVisible())
				{
					TableCell cellRatio = CreateCell(rowRatio);
					// Near, Center and Far map to Top, Middle and Bottom within the row; any other
					// value leaves the cell's default alignment.
					if (GetChildrenAlign() == ChildrenAlignEnum.Near)
						cellRatio.VerticalAlign = System.Web.UI.WebControls.VerticalAlign.Top;
					else if (GetChildrenAlign() == ChildrenAlignEnum.Center)
						cellRatio.VerticalAlign = System.Web.UI.WebControls.VerticalAlign.Middle;
					else if (GetChildrenAlign() == ChildrenAlignEnum.Far)
						cellRatio.VerticalAlign = System.Web.UI.WebControls.VerticalAlign.Bottom;
					cellRatio.Controls.Add (ctrl);
				}
		}
		else
		{
			TableRow rowMain = CreateRow(panelsTable);
			TableCell cellMain = CreateCell(rowMain);

			Table panelRatioTable = CreateTable();

			if (!IsWidthEmpty() && !IsWidthPercent())
			{
				panelsTable.Width = this.Width;
				panelRatioTable.Width = this.Width;
			}
			else
			{
				panelsTable.Width = new Unit(100, UnitType.Percentage);
				panelRatioTable.Width = new Unit(100, UnitType.Percentage);
			}

			panelRatioTable.CellSpacing = GetSpacing();
			cellMain.Controls.Add(panelRatioTable);

			foreach (UIElement ctrl in GetChildren())
				if (ctrl.IsDisplayVisible())
				{
					// A new row for each visible child stacks them top to bottom, and alignment
					// maps Near, Center and Far to Left, Center and Right.
					TableRow rowRatio = CreateRow(panelRatioTable);
					TableCell cellRatio = CreateCell(rowRatio);

					if (GetChildrenAlign() == ChildrenAlignEnum.Near)
						cellRatio.HorizontalAlign = System.Web.UI.WebControls.HorizontalAlign.Left;
					else if (GetChildrenAlign() == ChildrenAlignEnum.Center)
						cellRatio.HorizontalAlign = System.Web.UI.WebControls.HorizontalAlign.Center; 
					else if (GetChildrenAlign() == ChildrenAlignEnum.Far)
						cellRatio.HorizontalAlign = System.Web.UI.WebControls.HorizontalAlign.Right;

					cellRatio.Controls.Add (ctrl);
				}
		}
		Controls.Add(panelsTable);
	}

	protected override String GetControlName()
	{
		return "StackPanel";
	}

	override protected void AddScriptProperties(System.Web.UI.ScriptControlDescriptor descriptor)
	{
		base.AddScriptProperties (descriptor);
		// Orientation is sent as its enum name, while childrenAlign goes as the enum value for the
		// descriptor to serialize.
		descriptor.AddProperty("orientation", GetOrientation().ToString());
		descriptor.AddProperty("spacing", GetSpacing());
		descriptor.AddProperty("childrenAlign", GetChildrenAlign());
	}
}
