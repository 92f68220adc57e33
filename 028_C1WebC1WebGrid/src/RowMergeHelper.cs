/*
 * Merges vertically adjacent grid cells that show the same text, column by column, for columns
 * whose RowMerge is not None. MergeRows walks the columns left to right. For each column,
 * OptRowSpanInCol walks the rows, asks GetSpanBoundsInCol how far the current cell's text repeats,
 * then sets RowSpan on the first cell and hides the rest. Only data item rows take part, and
 * GetCellText reads the text from the cell or its child controls. Every table row is cast to
 * C1GridItem.
 */
using System;
using System.Collections.Generic;
using System.Web.UI.WebControls;

namespace C1.Web.C1WebGrid
{
    internal class RowMergeHelper
    {
        private C1WebGrid _grid;
        private ColumnGroupTable _table;
        private List<C1BaseColumn> _cols;

        internal RowMergeHelper(C1WebGrid owner, ColumnGroupTable table)
        {
            _grid = owner;
            _table = table;
            _cols = _grid.columnList;
        }

        //optimizes the rowSpans of the C1WebGrid
        internal void MergeRows()
        {
            for (int i = 0; i < _cols.Count; i++)
            {
                if (_cols[i] is C1Column && (((C1Column)_cols[i]).RowMerge != RowMergeEnum.None))
                {
                    OptRowSpanInCol(i);
                }
            }
        }

        //Makes the optimizations in RowSpans
        private void OptRowSpanInCol(int colIndx)
        {
            //iterate in rows of the column
            TableRowCollection rows = _table.Rows;
            for (int i = 0; i < _table.Rows.Count; i++)
            {
                CellSpan span = GetSpanBoundsInCol(i, colIndx);
                if (span.EndRow != span.StartRow)
                {
                    // Equal rows 2..4 give RowSpan 3 on row 2 and hide rows 3 and 4; setting i to
                    // 4 resumes the scan at row 5 after the loop increment.
                    int rSpan = span.EndRow - span.StartRow + 1;
                    rows[span.StartRow].Cells[colIndx].RowSpan = rSpan;
                    //hide the rest
                    for (int j = span.StartRow + 1; j <= span.EndRow; j++)
                    {
                        rows[j].Cells[colIndx].Visible = false;
                    }
                    i = span.EndRow; //reset the counter :: will be incremented in the next iteration. 
                }
            }
        }
		/// <summary>
		/// Concatenates the Text property, found by reflection, of each direct child; UserControls
		/// are searched recursively instead, and controls without a Text property add nothing. Two
		/// labels showing A and B give AB.
		/// </summary>
		private static string GetControlText(System.Web.UI.Control container)
		{
			string text = "";
			if (container != null)
			{
				foreach (System.Web.UI.Control control in container.Controls)
				{
					if (control is System.Web.UI.UserControl)
					{
						text += GetControlText(control);
					}
					else
					{
						System.Reflection.PropertyInfo pi = control.GetType().GetProperty("Text");
						if (pi != null)
						{
							text += (pi.GetValue(control, null) as string);
						}
					}
				}
			}
			return text;
		}


    	internal static string GetCellText(C1BaseColumn column, TableCell cell)
    	{
			string cellContent = String.Empty;

			// Whichever source is read first, the other is read only when the first yields an
			// empty string.
			if (column is C1TemplateColumn || column is C1ButtonColumn || column is C1HyperLinkColumn)
			{ // optimisation in the case when cell's Text property is likely to be empty
				cellContent = GetControlText(cell);

				if (cellContent.Length == 0)
				{
					cellContent = cell.Text;
				}
			}
			else
			{ // optimisation in the case when cell's Text property is likely to be defined
				cellContent = cell.Text;

				if (cellContent.Length == 0)
				{
					cellContent = GetControlText(cell);
				}
			}
			return cellContent;
    	}


        //returns the bounds of the spanned cell
        private CellSpan GetSpanBoundsInCol(int startRow, int colIndx)
        {
            TableRowCollection rows = _table.Rows;
            CellSpan span = new CellSpan(startRow, colIndx);
            C1GridItem item = (C1GridItem)rows[startRow];

            // Non-data rows such as headers, pagers or group rows stay single cells, and they also
            // stop a span from growing past them.
            if (!IsDataItemType(item.ItemType))
                return span;
            String value = GetCellText(_cols[colIndx], rows[startRow].Cells[colIndx]);

            span.EndRow = startRow;
            while (span.EndRow < rows.Count - 1)
            {
                item = (C1GridItem)rows[span.EndRow + 1];
                if (!IsDataItemType(item.ItemType) || GetCellText(_cols[colIndx], rows[span.EndRow + 1].Cells[colIndx]) != value)
                    break;
                else
                    span.EndRow++;
            }

            // Restricted clips the span to the one the left column's text forms from the same row,
            // so a merge never crosses a boundary there; the left span also starts at startRow, so
            // StartRow is unchanged.
            if (colIndx > 0 && ((C1Column)_cols[colIndx]).RowMerge == RowMergeEnum.Restricted)
            {
                CellSpan leftSpan = GetSpanBoundsInCol(startRow, colIndx - 1);
                span.EndRow = Math.Min(span.EndRow, leftSpan.EndRow);
                span.StartRow = Math.Max(span.StartRow, leftSpan.StartRow);
            }

            return span;
        }

        private bool IsDataItemType(C1ListItemType type)
        {
            switch (type)
            {
                case C1ListItemType.Item:
                case C1ListItemType.AlternatingItem:
                case C1ListItemType.SelectedItem:
                case C1ListItemType.EditItem:
                    return true;
                default:
                    return false;
            }
        }
    }
}
