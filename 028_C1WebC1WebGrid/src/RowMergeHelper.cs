using System;
using System.Collections.Generic;
using System.Web.UI.WebControls;

namespace C1.Web.C1WebGrid
{
    /// <summary>
    /// Merges vertically adjacent data cells with equal text by setting RowSpan on the first cell
    /// and hiding the rest.
    /// </summary>
    internal class RowMergeHelper
    {
        private C1WebGrid _c1Owner;
        private ColumnGroupTable _mItemCollection;
        private List<C1BaseColumn> _cols;

        internal RowMergeHelper(C1WebGrid owner, ColumnGroupTable items)
        {
            _c1Owner = owner;
            _mItemCollection = items;
            _cols = _c1Owner.columnList;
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
            TableRowCollection rows = _mItemCollection.Rows;
            for (int i = 0; i < _mItemCollection.Rows.Count; i++)
            {
                CellSpan cb = GetSpanBoundsInCol(i, colIndx);
                if (cb.EndRow != cb.StartRow)
                {
                    int rSpan = cb.EndRow - cb.StartRow + 1;
                    rows[cb.StartRow].Cells[colIndx].RowSpan = rSpan;
                    //hide the rest
                    for (int j = cb.StartRow + 1; j <= cb.EndRow; j++)
                    {
                        rows[j].Cells[colIndx].Visible = false;
                    }
                    // Skips the rows just merged so that a hidden cell never starts a new span.
                    i = cb.EndRow; //reset the counter :: will be incremented in the next iteration. 
                }
            }
        }
		/// <summary>
		/// Joins the Text property of child controls, reached through reflection, and recurses only
		/// into user controls.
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


    	/// <summary>
    	/// Both branches fall back to the other source when the first one is empty, so they differ
    	/// only in which is tried first.
    	/// </summary>
    	internal static string GetCellText(C1BaseColumn column, TableCell cell)
    	{
			string cellContent = String.Empty;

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
        private CellSpan GetSpanBoundsInCol(int ini, int colIndx)
        {
            TableRowCollection trc = _mItemCollection.Rows;
            CellSpan cb = new CellSpan(ini, colIndx);
            C1GridItem item = (C1GridItem)trc[ini];

            // A non-data row never merges, and a data row never merges across one.
            if (!IsVisibleRow(item.ItemType))
                return cb;
            String value = GetCellText(_cols[colIndx], trc[ini].Cells[colIndx]);

            cb.EndRow = ini;
            while (cb.EndRow < trc.Count - 1)
            {
                item = (C1GridItem)trc[cb.EndRow + 1];
                if (!IsVisibleRow(item.ItemType) || GetCellText(_cols[colIndx], trc[cb.EndRow + 1].Cells[colIndx]) != value)
                    break;
                else
                    cb.EndRow++;
            }

            // Restricted merging limits the span to the span of the column on its left, so a merge
            // never crosses a boundary in the previous column; this recurses leftward.
            if (colIndx > 0 && ((C1Column)_cols[colIndx]).RowMerge == RowMergeEnum.Restricted)
            {
                CellSpan cb2 = GetSpanBoundsInCol(ini, colIndx - 1);
                cb.EndRow = Math.Min(cb.EndRow, cb2.EndRow);
                cb.StartRow = Math.Max(cb.StartRow, cb2.StartRow);
            }

            return cb;
        }

        private bool IsVisibleRow(C1ListItemType type)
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
