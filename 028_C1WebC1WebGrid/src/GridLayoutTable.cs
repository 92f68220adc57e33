/*
 * Builds one of the four quadrants of a grid with frozen rows and columns as its own HTML table.
 * The constructor picks a column range from the split column and copies styling and the matching
 * rows and cells from the grid's row table. It then merges equal adjacent cells into row spans.
 * fixedRows chooses between fixed and non-fixed source rows, and fixedColumns between the frozen
 * and the scrolling column range. Together the two flags decide borders, margins and stacking
 * order. Rendering adds a colgroup of column widths and blanks hidden cells.
 */
namespace C1.Web.C1WebGrid
{
    using System;
    using System.ComponentModel;
    using System.Web.UI;
    using System.Web.UI.WebControls;

    [ToolboxItem(false)]
    internal class GridLayoutTable : GridBaseTable
    {
        /// <summary>
        /// Set to false in ApplyLayoutStyles when the quadrant stays empty, which suppresses the
        /// colgroup in RenderContents.
        /// </summary>
        private bool renderColumnGroup = true;
        private const string BorderBottomStyle = "border-bottom-style";
        private const string BorderLeftStyle = "border-left-style";
        private const string BorderRightStyle = "border-right-style";
        private const string BorderTopStyle = "border-top-style";
        private const string BorderBottomWidth = "border-bottom-width";
        private const string BorderLeftWidth = "border-left-width";
        private const string BorderRightWidth = "border-right-width";
        private const string BorderTopWidth = "border-top-width";
        private C1WebGrid grid;
        private ColumnGroupTable sourceTable;
        private bool fixedRows;
        private bool fixedColumns;
        /// <summary>
        /// Inclusive range of indexes into grid.layoutColumns covered by this table.
        /// </summary>
        private int firstColumn;
        private int lastColumn;
        /// <summary>
        /// Index of the last frozen column; -1 means no column is frozen.
        /// </summary>
        private int lastFixedColumn = -1;
        /// <summary>
        /// For the non-fixed-rows table, copy every visible cell of each row instead of only the
        /// cells in the column range.
        /// </summary>
        private bool copyAllCells;

        /// <summary>
        /// Throws ArgumentException when the grid is null, has no child controls, or its row table
        /// is not a ColumnGroupTable. ApplyLayoutStyles must run before MergeRowSpans, because it
        /// builds the rows that merging then works on.
        /// </summary>
        internal GridLayoutTable(C1WebGrid grid, string id, bool fixedRows, bool fixedColumns, int lastFixedColumn, int splitColumn, bool copyAllCells)
        {
            this.EnableViewState = false;
            if ((grid == null) || (grid.Controls.Count <= 0))
            {
                throw new ArgumentException();
            }
            this.sourceTable = grid.GetRowTable() as ColumnGroupTable;
            if (this.sourceTable == null)
            {
                throw new ArgumentException();
            }
            this.grid = grid;
            this.fixedRows = fixedRows;
            this.fixedColumns = fixedColumns;
            this.ID = id;
            // Frozen quadrants take columns 0 to splitColumn; scrolling ones take splitColumn + 1
            // to the last column. Example: five layout columns with splitColumn 1 give 0..1 and
            // 2..4. With splitColumn -1 the frozen range is 0..-1, which is empty, and the
            // scrolling range is 0..4.
            this.firstColumn = this.fixedColumns ? 0 : (splitColumn + 1);
            this.lastColumn = this.fixedColumns ? splitColumn : (this.grid.layoutColumns.Count - 1);
            this.lastFixedColumn = lastFixedColumn;
            this.copyAllCells = copyAllCells;
            this.ApplyLayoutStyles();
            this.MergeRowSpans();
        }

        /// <summary>
        /// Only data rows take part in merging; header, footer, pager and any other item type end a
        /// merge run.
        /// </summary>
        private bool IsDataItemType(C1ListItemType type)
        {
            switch (type)
            {
                case C1ListItemType.Item:
                case C1ListItemType.AlternatingItem:
                case C1ListItemType.SelectedItem:
                case C1ListItemType.EditItem:
                    return true;
            }
            return false;
        }

        /// <summary>
        /// Walks this table's column range. col advances only for columns with ParentalVisibility,
        /// so it is the column's position among the visible columns of the range and serves as the
        /// cell index in each row. Only C1Column instances whose RowMerge is not None are merged.
        /// </summary>
        internal void MergeRowSpans()
        {
            int col = 0;
            for (int colIndex = this.firstColumn; colIndex <= this.lastColumn; colIndex++)
            {
                if (this.grid.layoutColumns[colIndex].ParentalVisibility)
                {
                    C1Column column = this.grid.layoutColumns[colIndex] as C1Column;
                    if ((column != null) && (column.RowMerge != RowMergeEnum.None))
                    {
                        this.MergeColumnCells(col, column);
                    }
                    col++;
                }
            }
        }

        /// <summary>
        /// Scans rows from top to bottom. Each span longer than one row puts RowSpan on its first
        /// cell and hides the cells below it, then the scan resumes after the span. Example: equal
        /// text in rows 2, 3 and 4 gives RowSpan 3 on row 2, hides the cells in rows 3 and 4, and
        /// continues at row 5.
        /// </summary>
        internal void MergeColumnCells(int columnIndex, C1Column column)
        {
            TableRowCollection rows = base.Rows;
            for (int row = 0; row < rows.Count; row++)
            {
                CellSpan span = this.GetMergeSpan(row, columnIndex, column);
                if (span.EndRow != span.StartRow)
                {
                    int rowSpan = (span.EndRow - span.StartRow) + 1;
                    rows[span.StartRow].Cells[columnIndex].RowSpan = rowSpan;
                    for (int j = span.StartRow + 1; j <= span.EndRow; j++)
                    {
                        rows[j].Cells[columnIndex].Visible = false;
                    }
                    // Jumping to the span's end row, to which the loop then adds one, keeps the
                    // hidden cells from starting spans of their own.
                    row = span.EndRow;
                }
            }
        }

        /// <summary>
        /// Copies the source table's attributes and style, then positions this table relatively at
        /// 0,0 with fixed layout filling its container. After that come the per-quadrant border and
        /// margin rules, and finally the row copy.
        /// </summary>
        internal void ApplyLayoutStyles()
        {
            base.CopyBaseAttributes(this.sourceTable);
            base.ApplyStyle(this.sourceTable.ControlStyle);
            base.Style.Add(HtmlTextWriterStyle.Position, "relative");
            base.Style.Add(HtmlTextWriterStyle.Left, "0px");
            base.Style.Add(HtmlTextWriterStyle.Top, "0px");
            base.Style.Add("table-layout", "fixed");
            base.Style.Add(HtmlTextWriterStyle.Height, "100%");
            base.Style.Add(HtmlTextWriterStyle.Width, "100%");
            // On Internet Explorer with positive cell spacing, the margin is the negated spacing;
            // for example, CellSpacing 2 gives -2px. In every other case it is 0 and no margin is
            // added.
            int margin = (this.grid.IsExplorer && (base.CellSpacing > 0)) ? -base.CellSpacing : 0;
            // Frozen corner: no right border when no column is frozen, otherwise a 1px solid right
            // border when vertical grid lines are on. With horizontal lines there is a 1px bottom
            // border, plus a top border when grouping is allowed.
            if (this.fixedColumns && this.fixedRows)
            {
                if (this.lastFixedColumn == -1)
                {
                    base.Style.Add(BorderRightStyle, "none");
                }
                else if ((this.grid.GridLines == GridLines.Both) || (this.grid.GridLines == GridLines.Vertical))
                {
                    base.Style.Add(BorderRightStyle, "solid");
                    base.Style.Add(BorderRightWidth, "1px");
                }
                if ((this.grid.GridLines == GridLines.Both) || (this.grid.GridLines == GridLines.Horizontal))
                {
                    base.Style.Add(BorderBottomStyle, "solid");
                    base.Style.Add(BorderBottomWidth, "1px");
                    if (this.grid.AllowGrouping)
                    {
                        base.Style.Add(BorderTopStyle, "solid");
                        base.Style.Add(BorderTopWidth, "1px");
                    }
                }
            }
            // Fixed rows over scrolling columns: shifted left by the margin, with no left border
            // when frozen columns sit beside it, and the same bottom and top rules as the corner.
            if (this.fixedRows && !this.fixedColumns)
            {
                if (margin != 0)
                {
                    base.Style.Add(HtmlTextWriterStyle.MarginLeft, margin + "px");
                }
                if (this.lastFixedColumn >= 0)
                {
                    base.Style.Add(BorderLeftStyle, "none");
                }
                if ((this.grid.GridLines == GridLines.Both) || (this.grid.GridLines == GridLines.Horizontal))
                {
                    base.Style.Add(BorderBottomStyle, "solid");
                    base.Style.Add(BorderBottomWidth, "1px");
                    if (this.grid.AllowGrouping)
                    {
                        base.Style.Add(BorderTopStyle, "solid");
                        base.Style.Add(BorderTopWidth, "1px");
                    }
                }
            }
            // Frozen columns below the fixed rows: shifted up by the margin, with the right border
            // chosen as for the corner and no top border.
            if (!this.fixedRows && this.fixedColumns)
            {
                if (margin != 0)
                {
                    base.Style.Add(HtmlTextWriterStyle.MarginTop, margin + "px");
                }
                if (this.lastFixedColumn == -1)
                {
                    base.Style.Add(BorderRightStyle, "none");
                }
                else if ((this.grid.GridLines == GridLines.Both) || (this.grid.GridLines == GridLines.Vertical))
                {
                    base.Style.Add(BorderRightStyle, "solid");
                    base.Style.Add(BorderRightWidth, "1px");
                }
                base.Style.Add(BorderTopStyle, "none");
            }
            // Scrolling body: shifted left and up by the margin, with no top border, and no left
            // border when frozen columns exist.
            if (!this.fixedRows && !this.fixedColumns)
            {
                if (margin != 0)
                {
                    base.Style.Add(HtmlTextWriterStyle.MarginLeft, margin + "px");
                    base.Style.Add(HtmlTextWriterStyle.MarginTop, margin + "px");
                }
                base.Style.Add(BorderTopStyle, "none");
                if (this.lastFixedColumn >= 0)
                {
                    base.Style.Add(BorderLeftStyle, "none");
                }
            }
            // Stacking order by quadrant: fixed rows and columns get 3, fixed rows only 2, fixed
            // columns only 1, and neither 0. A z-index on the grid's style is parsed as an integer
            // and added; for example, grid z-index 10 gives 13, 12, 11 and 10.
            int zIndex = 3 - (((this.fixedRows ? 0 : 1) * 2) + (this.fixedColumns ? 0 : 1));
            if (this.grid.Style["z-index"] != null)
            {
                zIndex += int.Parse(this.grid.Style["z-index"]);
            }
            base.Style.Add(HtmlTextWriterStyle.ZIndex, zIndex.ToString());
            // Width and height taken over from the source table are cleared, leaving the 100%
            // style set above to size the table.
            this.Width = Unit.Empty;
            this.Height = Unit.Empty;
            // No rows are built when this quadrant would be empty. That happens for a fixed-rows
            // table when the grid has no fixed rows, for a fixed-columns table with no frozen
            // columns, and for a scrolling table when every column is frozen.
            if ((this.fixedRows && !this.grid.HasFixedRows()) || ((this.fixedColumns && (this.lastFixedColumn < 0)) || (!this.fixedColumns && ((this.lastFixedColumn + 1) == this.grid.layoutColumns.Count))))
            {
                this.renderColumnGroup = false;
            }
            else
            {
                int rowCount = this.sourceTable.Rows.Count;
                for (int i = 0; i < rowCount; i++)
                {
                    // Each source row is cloned into a new C1GridItem with the same section,
                    // owner, attributes, style and visibility. Its ID gets this table's ID as a
                    // prefix, so table "x" and row "r1" give "x_r1".
                    C1GridItem item = (C1GridItem)this.sourceTable.Rows[i];
                    C1GridItem gridItem = new C1GridItem(item);
                    gridItem.TableSection = item.TableSection;
                    gridItem.SetOwner(this.grid);
                    gridItem.CopyBaseAttributes(item);
                    gridItem.ApplyStyle(item.ControlStyle);
                    gridItem.Visible = item.Visible;
                    gridItem.ID = this.ID + "_" + item.ID;
                    // The fixed-rows table takes only Fixed source rows and the other table only
                    // non-Fixed rows; a row of the other kind gets no cells.
                    if (this.fixedRows)
                    {
                        if (item.Fixed)
                        {
                            this.CopyCells(gridItem, item, this.firstColumn, this.lastColumn, this.fixedColumns);
                        }
                    }
                    else if (!item.Fixed)
                    {
                        // copyAllCells ignores the column range and clones every visible cell of
                        // the row.
                        if (this.copyAllCells)
                        {
                            for (int j = 0; j < item.Cells.Count; j++)
                            {
                                if (item.Cells[j].Visible)
                                {
                                    gridItem.Cells.Add(this.CloneCell(item.ItemType, item.Cells[j]));
                                }
                            }
                        }
                        else
                        {
                            this.CopyCells(gridItem, item, this.firstColumn, this.lastColumn, this.fixedColumns);
                        }
                    }
                    // Rows that received no cells are dropped, so the table holds only the rows of
                    // its quadrant.
                    if (gridItem.Cells.Count > 0)
                    {
                        base.Rows.Add(gridItem);
                    }
                }
            }
        }

        /// <summary>
        /// Copies the source row's cells for columns startColumn through endColumn into target. A
        /// pager row becomes one cell spanning the visible columns of the range; other rows copy
        /// each visible cell one by one.
        /// </summary>
        private void CopyCells(C1GridItem target, C1GridItem source, int startColumn, int endColumn, bool leftPart)
        {
            if (source.ItemType == C1ListItemType.Pager)
            {
                TableCell cell = null;
                // The left part gets a clone of the pager's content cell, and so does a right part
                // that starts at column 0; any other part gets an empty cell that only fills the
                // span.
                if (leftPart || (!leftPart && (startColumn == 0)))
                {
                    cell = this.CloneCell(source.ItemType, source.Cells[0]);
                }
                else
                {
                    cell = new TableCell();
                }
                // Starts from the width of the range and subtracts hidden columns; for example,
                // columns 2 to 4 with column 3 hidden give ColumnSpan 2.
                int columnSpan = (endColumn - startColumn) + 1;
                for (int i = startColumn; i <= endColumn; i++)
                {
                    if (!this.grid.layoutColumns[i].ParentalVisibility)
                    {
                        columnSpan--;
                    }
                }
                cell.ColumnSpan = columnSpan;
                target.Cells.Add(cell);
            }
            else
            {
                // Source cells are indexed by layout column. The loop also stops at the row's cell
                // count, so a row with fewer cells copies only what it has.
                for (int j = startColumn; (j <= endColumn) && (j < source.Cells.Count); j++)
                {
                    if (source.Cells[j].Visible)
                    {
                        // CloneCell copies the cell's own Text; the copy's text is then replaced
                        // by what RowMergeHelper.GetCellText returns for this column.
                        string text = RowMergeHelper.GetCellText(this.grid.layoutColumns[j], source.Cells[j]);
                        TableCell copy = this.CloneCell(source.ItemType, source.Cells[j]);
                        copy.Text = text;
                        target.Cells.Add(copy);
                    }
                }
            }
        }

        /// <summary>
        /// Returns the rows, starting at rowIndex, over which the cell in columnIndex can be
        /// merged. A non-data row gets the span as constructed, without extending it. A data row
        /// extends downward while the following rows are data rows whose RowMergeHelper.GetCellText
        /// result matches.
        /// </summary>
        private CellSpan GetMergeSpan(int rowIndex, int columnIndex, C1Column column)
        {
            TableRowCollection rows = base.Rows;
            CellSpan span = new CellSpan(rowIndex, columnIndex);
            C1GridItem item = (C1GridItem) rows[rowIndex];
            if (!this.IsDataItemType(item.ItemType))
            {
                return span;
            }
            string text = RowMergeHelper.GetCellText(column, rows[rowIndex].Cells[columnIndex]);
            span.EndRow = rowIndex;
            while (span.EndRow < (rows.Count - 1))
            {
                item = (C1GridItem) rows[span.EndRow + 1];
                if (!this.IsDataItemType(item.ItemType) || (RowMergeHelper.GetCellText(column, rows[span.EndRow + 1].Cells[columnIndex]) != text))
                {
                    break;
                }
                span.EndRow++;
            }
            // Restricted merging clamps the run to the span of the nearest visible C1Column to the
            // left, worked out recursively, so the run ends where the left column's run ends.
            // Example: left column x, x, y and this column 1, 1, 1 give a span of rows 0 to 1, and
            // row 2 stands alone.
            if ((columnIndex > 0) && (column.RowMerge == RowMergeEnum.Restricted))
            {
                int index = this.grid.layoutColumns.IndexOf(column);
                if (index > 0)
                {
                    C1Column previousColumn = null;
                    // Walks back through layoutColumns to the nearest C1Column with
                    // ParentalVisibility; if none is found, the span is left unclamped.
                    while (index > 0)
                    {
                        previousColumn = this.grid.layoutColumns[--index] as C1Column;
                        if ((previousColumn != null) && previousColumn.ParentalVisibility)
                        {
                            break;
                        }
                        previousColumn = null;
                    }
                    if (previousColumn != null)
                    {
                        CellSpan previousSpan = this.GetMergeSpan(rowIndex, columnIndex - 1, previousColumn);
                        span.EndRow = Math.Min(span.EndRow, previousSpan.EndRow);
                        span.StartRow = Math.Max(span.StartRow, previousSpan.StartRow);
                    }
                }
            }
            return span;
        }

        /// <summary>
        /// Creates a fresh cell of the matching type: TempHeaderCell or HeaderCell for header rows,
        /// ColumnCell otherwise. It copies the source's attributes, style and text, then each
        /// listed property that differs from the new cell's default.
        /// </summary>
        private TableCell CloneCell(C1ListItemType itemType, TableCell source)
        {
            TableCell cell;
            if (itemType == C1ListItemType.Header)
            {
                if (source is TempHeaderCell)
                {
                    cell = new TempHeaderCell();
                }
                else
                {
                    cell = new HeaderCell(null);
                }
            }
            else
            {
                cell = new ColumnCell(null);
            }
            cell.CopyBaseAttributes(source);
            cell.ApplyStyle(source.ControlStyle);
            cell.Text = source.Text;
            if (source.ColumnSpan != cell.ColumnSpan)
            {
                cell.ColumnSpan = source.ColumnSpan;
            }
            if (source.EnableTheming != cell.EnableTheming)
            {
                cell.EnableTheming = source.EnableTheming;
            }
            if (source.HorizontalAlign != cell.HorizontalAlign)
            {
                cell.HorizontalAlign = source.HorizontalAlign;
            }
            if (source.RowSpan != cell.RowSpan)
            {
                cell.RowSpan = source.RowSpan;
            }
            if (source.SkinID != cell.SkinID)
            {
                cell.SkinID = source.SkinID;
            }
            if (source.VerticalAlign != cell.VerticalAlign)
            {
                cell.VerticalAlign = source.VerticalAlign;
            }
            if (source.Visible != cell.Visible)
            {
                cell.Visible = source.Visible;
            }
            if (!source.Wrap != cell.Wrap)
            {
                cell.Wrap = source.Wrap;
            }
            // After copying, the source cell's style, control style and attributes are cleared.
            // Any height or width the clone took over is then moved back to the source and removed
            // from the clone, so only the source keeps a size.
            source.Style.Clear();
            source.ControlStyle.Reset();
            source.Attributes.Clear();
            if (cell.Height != Unit.Empty)
            {
                source.Height = cell.Height;
                cell.Height = Unit.Empty;
            }
            if (cell.Width != Unit.Empty)
            {
                source.Width = cell.Width;
                cell.Width = Unit.Empty;
            }
            return cell;
        }

        /// <summary>
        /// The colgroup holds one col per visible column in this table's range, carrying that
        /// column's width and no background image. It is skipped for an empty quadrant or an empty
        /// range.
        /// </summary>
        protected override void RenderContents(HtmlTextWriter writer)
        {
            if (this.renderColumnGroup && (this.firstColumn <= this.lastColumn))
            {
                writer.RenderBeginTag(HtmlTextWriterTag.Colgroup);
                for (int i = this.firstColumn; i <= this.lastColumn; i++)
                {
                    if (this.grid.layoutColumns[i].ParentalVisibility)
                    {
                        writer.AddAttribute(HtmlTextWriterAttribute.Style, "background-image:none");
                        writer.AddAttribute("width", this.grid.layoutColumns[i].Width.ToString());
                        writer.RenderBeginTag(HtmlTextWriterTag.Col);
                        writer.RenderEndTag();
                        writer.WriteLine();
                    }
                }
                writer.RenderEndTag();
                writer.WriteLine();
            }
            // Text of hidden cells is cleared before rendering; visible cells keep their content.
            for (int j = 0; j < base.Rows.Count; j++)
            {
                for (int k = 0; k < base.Rows[j].Cells.Count; k++)
                {
                    if (!base.Rows[j].Cells[k].Visible)
                    {
                        base.Rows[j].Cells[k].Text = string.Empty;
                    }
                }
            }
            base.RenderContents(writer);
        }
    }
}
