/*
 * Builds the nested tables and div panels that lay out the grid's HTML. MainTable creates a
 * two-row, two-cell frame when it is constructed and places four GridLayoutTable panes inside
 * clipping div panels. Each pane gets the owner grid's fixed column index, vertical split position
 * and grouping mode. ColumnGroupTable writes a colgroup from the grid's column list and fixed
 * column definitions before its rows, while GroupTable and GroupContainerTable add id, position,
 * z-index and cursor styling. GridBaseTable supplies a helper that strips placeholder header cells
 * from the leading header rows.
 */
using System.ComponentModel;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace C1.Web.C1WebGrid
{
	/// <summary>
	/// The outer table for scrolling.
	/// </summary>
	[ToolboxItem(false)]
	internal class GridDivPanel : WebControl
	{
		/// <summary>
		/// The panel fills its cell at 100% width and height and hides overflow, so a pane larger
		/// than its cell is clipped instead of stretching the frame.
		/// </summary>
		public GridDivPanel(string id) : base(HtmlTextWriterTag.Div)
		{
			Width = Unit.Percentage(100);
			Height = Unit.Percentage(100);
			ID = id;
			Style.Add(HtmlTextWriterStyle.Overflow, "hidden");		
		}
	}

	/// <summary>
	/// Scrolling table.
	/// </summary>
	[ToolboxItem(false)]
	internal class GridBaseTable : Table
	{
		/// <summary>
		/// Walks the rows from the top. A Pager in the first row is skipped, each Header row after
		/// it loses its TempHeaderCell cells, and the first row of any other type ends the walk.
		/// Example: rows Pager, Header, Header, Item clean both headers and stop at Item. Every row
		/// is cast to C1GridItem, so a row of another type throws.
		/// </summary>
		internal static void RemoveSpacerCells(Table workingTable)
		{
			for(int i = 0, count = workingTable.Rows.Count; i < count; i++)
			{
				C1GridItem item = (C1GridItem)workingTable.Rows[i];
				if (i == 0 && item.ItemType == C1ListItemType.Pager)
				{
					continue;
				}

				if (item.ItemType != C1ListItemType.Header)
				{
					return;
				}

				for(int j = 0; j < item.Cells.Count; j++)
				{
					if (item.Cells[j] is TempHeaderCell)
					{
						item.Cells.Remove(item.Cells[j]);
						// Remove shifts the later cells down by one, so j steps back to recheck
						// the same slot; without it the cell right after a removed one would be
						// skipped.
						j--;
					}
				}
			}
		}
	}

	/// <summary>
	/// The internal child. 
	/// </summary>
	[ToolboxItem(false)]
	internal class GridRootTable : GridBaseTable
	{
		private C1WebGrid owner;

		public GridRootTable(C1WebGrid owner)
		{
			this.owner = owner;

			CellPadding = 0;
			CellSpacing = 0;
			Width = new Unit("100%");
			Style.Add(HtmlTextWriterStyle.Position, "relative");
		}
	}

	/// <summary>
	/// The internal base table. 
	/// </summary>
	[ToolboxItem(false)]
	internal class GroupContainerTable : Table
	{
		private C1WebGrid owner;

		internal GroupContainerTable(C1WebGrid owner)
		{
			this.owner = owner;
			ID = "groupcontainer";
			CellPadding = 0;
			CellSpacing = 0;
		}

		protected override void AddAttributesToRender(HtmlTextWriter writer)
		{
			base.AddAttributesToRender(writer);
			writer.AddStyleAttribute(HtmlTextWriterStyle.Cursor, "default");
		}
	}

	[ToolboxItem(false)]
	internal class ColumnGroupTable : GridBaseTable
	{
		private C1WebGrid grid;
		
		internal ColumnGroupTable(C1WebGrid grid)
		{
			this.grid = grid;
		}

		protected override void AddAttributesToRender(HtmlTextWriter writer)
		{
			base.AddAttributesToRender(writer);
			// The id written here is the owner grid's ClientID, so the column group table renders
			// under the grid's client id.
			writer.AddAttribute(HtmlTextWriterAttribute.Id, grid.ClientID);
		}

		protected override void RenderContents(HtmlTextWriter writer)
		{
			string backgroundStyle = "background-image:none";

			writer.RenderBeginTag(HtmlTextWriterTag.Colgroup);

			// Only visible columns get a col element, so col elements map to visible declared
			// columns and not to indexes in columnList.
			for (int i = 0; i < grid.columnList.Count; i++)
			{
				C1BaseColumn col = grid.columnList[i];

				// Stops at the first generated column; later columns get no col element.
				if (col.ColumnState != GridOptionSet.Declared)
				{
					break;
				}

				if (col.ParentalVisibility)
				{
					Unit unit = col.Width;
					string strWidth = unit.ToString();

					// An empty Unit converts to an empty string, so "0px" is written instead and
					// every col still carries a width attribute.
					if (strWidth.Length == 0)
					{
						strWidth = "0px";
					}

					writer.AddAttribute("width", strWidth);
					writer.AddAttribute(HtmlTextWriterAttribute.Style, backgroundStyle);
					writer.RenderBeginTag(HtmlTextWriterTag.Col);
					writer.RenderEndTag();
				}
			}

			// Fixed column definitions add one col each after the declared columns, using their
			// item style width, with no visibility check.
			if (grid.fixedColDefinition != null)
			{
				int count = grid.fixedColDefinition.Count;

				for(int i = 0; i < count; i++)
				{
					string strWidth = grid.fixedColDefinition[i].ItemStyle.Width.ToString();
					if (strWidth.Length == 0)
					{
						strWidth = "0px";
					}
					writer.AddAttribute("width", strWidth);				
					writer.AddAttribute(HtmlTextWriterAttribute.Style, backgroundStyle);
					writer.RenderBeginTag(HtmlTextWriterTag.Col);
					writer.RenderEndTag();
				}
			}

			writer.RenderEndTag();
			writer.WriteLine();
			base.RenderContents(writer);
		}

	}


	/// <summary>
	/// The internal base table. 
	/// </summary>
	[ToolboxItem(false)]
	internal class GroupTable : Table
	{
		private C1WebGrid owner;

		internal GroupTable(C1WebGrid owner)
		{
			this.owner = owner;
		}

		protected override void AddAttributesToRender(HtmlTextWriter writer)
		{
			base.AddAttributesToRender(writer);
			writer.AddAttribute(HtmlTextWriterAttribute.Id, owner.ClientID + "_Group");
			
			// Relative positioning is added only while the grid is splitting; the z-index of 3 is
			// written in every case.
			if (owner.IsSpliting)
			{
				writer.AddStyleAttribute(HtmlTextWriterStyle.Position, "relative");
			}

			writer.AddStyleAttribute(HtmlTextWriterStyle.ZIndex, "3");
		}
	}

	/// <summary>
	/// The main working table in C1WebGrid.
	/// </summary>
	[ToolboxItem(false)]
	internal class MainTable : GridBaseTable
	{
		private C1WebGrid owner;
		private int fixedColIndex;

		internal MainTable(C1WebGrid owner)
		{
			this.owner = owner;
			fixedColIndex = owner.FixedColIndex;
			this.ID = "maintable";
			this.Enabled = owner.Enabled;
			this.Style.Add("POSITION", "relative");
			this.Style.Add("LEFT", "0px");
			this.Style.Add("TOP", "0px");
			this.Style.Add("TABLE-LAYOUT", "fixed");
			this.CellPadding = 0;
			this.CellSpacing = 0;
			BorderWidth = Unit.Empty;
			GridLines = GridLines.None;
			BorderStyle = BorderStyle.NotSet;

			CreateRemainder();
		}

		private void CreateRemainder()
		{
			TableRow trRemainder = new TableRow();
			trRemainder.Cells.Add(new TableCell());
			trRemainder.Cells.Add(new TableCell());
			// The top row is rendered but hidden with display none unless the grid reports itself
			// collapsed.
			if (!owner.IsCollapsed())
			{
				trRemainder.Style.Add("display", "none");
			}
			this.Rows.Add(trRemainder);

			// working part
			trRemainder = new TableRow();
			trRemainder.Cells.Add(new TableCell());
			trRemainder.Cells.Add(new TableCell());

			this.Rows.Add(trRemainder);

			trRemainder.Style.Add(HtmlTextWriterStyle.VerticalAlign, "top");

			// Four panes: top-left, top-right, bottom-left and bottom-right around the fixed
			// column index and the split column, named grid00 to grid11.
			GridDivPanel lt = new GridDivPanel("grid00div");
			int fixColIndex = owner.FixedColIndex;
			int splitColumn = owner.VSplitPos;
			bool isGrouping = this.owner.IsGroupingMode;
			// Pane names follow row then column. The first flag is true for the top panes grid00
			// and grid01, and the second flag is true for the left panes grid00 and grid10.
			GridLayoutTable workingTable = new GridLayoutTable(this.owner, "grid00", true, true, fixColIndex, splitColumn, isGrouping);
			lt.Controls.Add(workingTable);
			Rows[0].Cells[0].Controls.Add(lt);

			GridDivPanel rt = new GridDivPanel("grid01div");
			GridLayoutTable workingTable2 = new GridLayoutTable(this.owner, "grid01", true, false, fixColIndex, splitColumn, isGrouping);
			rt.Controls.Add(workingTable2);
			Rows[0].Cells[1].Controls.Add(rt);

			GridDivPanel lb = new GridDivPanel("grid10div");
			GridLayoutTable workingTable3 = new GridLayoutTable(this.owner, "grid10", false, true, fixColIndex, splitColumn, isGrouping);
			lb.Controls.Add(workingTable3);
			Rows[1].Cells[0].Controls.Add(lb);

			GridDivPanel rb = new GridDivPanel("grid11div");
			GridLayoutTable workingTable4 = new GridLayoutTable(this.owner, "grid11", false, false, fixColIndex, splitColumn, isGrouping);
			rb.Controls.Add(workingTable4);
			Rows[1].Cells[1].Controls.Add(rb);
		}

		protected override void RenderContents(HtmlTextWriter writer)
		{
			// Emits two zero-pixel col elements, one for each of the two cells that
			// CreateRemainder adds to every frame row, before the rows themselves render.
			writer.RenderBeginTag(HtmlTextWriterTag.Colgroup);
			writer.AddAttribute("width", Unit.Pixel(0).ToString());
			writer.RenderBeginTag(HtmlTextWriterTag.Col);
			writer.RenderEndTag();
			writer.WriteLine();
			writer.AddAttribute("width", Unit.Pixel(0).ToString());
			writer.RenderBeginTag(HtmlTextWriterTag.Col);
			writer.RenderEndTag();
			writer.RenderEndTag();
			writer.WriteLine();

			base.RenderContents (writer);
		}
	}
}
