/*
 * Lays out a multi-row column header grid from a tree of column collections, bands and columns.
 * BuildGrid first runs ComputeDepth to count header rows and push visibility and leaf flags down
 * the tree, then gathers the leaf columns to size a rows-by-leaves table of GridCell.
 * GenerateTable then walks the tree depth first: each visible column is placed at its depth and at
 * the next free column, and once its children are placed it gets a RowSpan down to the last row or
 * a ColSpan over the leaves placed under it. Placement state lives in instance fields that
 * BuildGrid resets on each call.
 */
using System;
using System.Collections.Generic;

namespace C1.Web.C1WebGrid
{
    internal class ColumnGridBuilder
    {
        /// <summary>
        /// One slot of the layout table; a slot never written keeps a null Column and zero spans.
        /// </summary>
        public struct GridCell
        {
            public C1BaseColumn Column;
            public int ColSpan;
            public int RowSpan;
            public GridCell(C1BaseColumn c, int cs, int rs)
            {
                Column = c;
                ColSpan = cs;
                RowSpan = rs;
            }
        }

        #region ** fields

        GridCell[,] _virtTable;
        /// <summary>
        /// Count of leaves placed so far; the horizontal position of the next subtree is derived
        /// from it.
        /// </summary>
        int _placedLeaves;
        /// <summary>
        /// Extra columns taken up by hidden columns; it is added to every placement index once it
        /// grows.
        /// </summary>
        int _depthSkipIfHidden;
        int _rowsInVirtTable;
        int _columnsInVirtTable;
        /// <summary>
        /// Table column of each placed visible column, kept so spans can be set after its children
        /// are placed and updated when ShiftRight moves a cell; Add throws if the same column is
        /// placed twice.
        /// </summary>
        Dictionary<C1BaseColumn, int> _actualColumnIndexTable;

        #endregion

        #region ** Public method

        /// <summary>
        /// ComputeDepth must run first. It sets ParentalVisibility and IsLeaf, which
        /// CollectColumns filtering and GenerateTable both read. leafCol is appended to, not
        /// cleared.
        /// </summary>
        public GridCell[,] BuildGrid(object root, List<C1BaseColumn> leafCol, bool visible)
        {
            _rowsInVirtTable = ComputeDepth(root, visible);

            // ComputeDepth marks every plain column as a leaf, hidden or not, so hidden leaves
            // returned here also get a table column.
            List<C1BaseColumn> leafColumnList = C1Band.BandTraversal.CollectColumns(root);
            int count = leafColumnList.Count;
            for (int index = 0; index < count; index++)
            {
                if (leafColumnList[index].IsLeaf)
                    leafCol.Add(leafColumnList[index]);
            }
            _columnsInVirtTable = leafCol.Count;

            _virtTable = new GridCell[_rowsInVirtTable, _columnsInVirtTable];
            _placedLeaves = 0;
            _depthSkipIfHidden = 0;
            _actualColumnIndexTable = new Dictionary<C1BaseColumn, int>();

            // Example: a visible band over two visible leaves gives 2 rows and 2 columns; the band
            // lands at [0,0] with ColSpan 2, and the leaves land at [1,0] and [1,1] with RowSpan 1
            // each. hOffset starts at 0 and no call changes it.
            GenerateTable(root, 0, 0);

            return _virtTable;
        }

        #endregion

        #region ** Private method

        void GenerateTable(object obj, int vOffset, int hOffset)
        {
            C1ColumnCollection c = obj as C1ColumnCollection;
            if (c != null)
            {
                int count = c.Count;
                for (int index = 0; index < count; index++)
                {
                    this.GenerateTable(c[index], vOffset, hOffset);
                }
            }
            else
            {
                C1BaseColumn column = (C1BaseColumn)obj;

                // _placedLeaves counts the leaf columns placed so far, so baseCol is the next
                // free table column for this subtree.
                int baseCol = hOffset + _placedLeaves;
                if (column.ParentalVisibility)
                {
                    // Actual column exists

                    _virtTable[vOffset, baseCol + _depthSkipIfHidden].Column = column;
                    _actualColumnIndexTable.Add(column, baseCol + _depthSkipIfHidden);
                }
                C1Band band = obj as C1Band;
                if (band != null)
                {
                    int count = band.Columns.Count;
                    for (int index = 0; index < count; index++)
                    {
                        // Children sit one row below the band; hOffset is passed through unchanged
                        // because _placedLeaves already moves the position on.
                        this.GenerateTable(band.Columns[index], vOffset + 1, hOffset);
                    }
                }

                if (column.ParentalVisibility)
                {
                    // When no leaf was placed under this column it is a leaf. Its RowSpan then
                    // reaches the bottom row, for example 3 minus 1 gives 2 rows at depth 1.
                    if (_placedLeaves - baseCol == 0)
                    {
                        _virtTable[vOffset, _actualColumnIndexTable[column]].RowSpan = _rowsInVirtTable - vOffset;
                        ++_placedLeaves;
                    }
                    else
                    {
                        // A band covers the leaves placed since it began, for example
                        // _placedLeaves 5 and baseCol 2 give a span of 3 columns.
                        _virtTable[vOffset, _actualColumnIndexTable[column]].ColSpan = _placedLeaves - baseCol;
                    }
                }
                else
                {
                    // A hidden band takes no slot, and with zero rows there is no row to write a
                    // hidden column into.
                    if (!(obj is C1Band) && _rowsInVirtTable > 0)
                    {
                        // Actual column doesn't exist. We have to skip column having column._Visible == true on the above line

                        C1Band parentalBand = C1Band.BandTraversal.FindParentBand(column);
                        bool parentIsLeaf = parentalBand != null ? parentalBand.IsLeaf : false;
                        if (parentIsLeaf)
                            ++_depthSkipIfHidden;
                        // A hidden column can sit deeper than the table has rows, so it is clamped
                        // to the last row; for example vOffset 2 with 2 rows becomes 1.
                        if (vOffset >= _rowsInVirtTable)
                            vOffset = _rowsInVirtTable - 1;
                        _virtTable[vOffset, hOffset + _placedLeaves + _depthSkipIfHidden].Column = column;
                        if (!parentIsLeaf)
                        {
                            // When the parent band was placed at this same slot, its cells in the
                            // rows above are moved one column right, so the band starts after the
                            // hidden column.
                            if (parentalBand != null && _actualColumnIndexTable.ContainsKey(parentalBand) && (_actualColumnIndexTable[parentalBand] == hOffset + _placedLeaves + _depthSkipIfHidden))
                            {
                                this.ShiftRight(hOffset + _placedLeaves + _depthSkipIfHidden, vOffset);
                            }
                            ++_depthSkipIfHidden;
                        }
                    }

                }
            }
        }

        /// <summary>
        /// Moves the cells in rows 0 to nRows-1 of column nCol into nCol+1, overwriting the target,
        /// clears the source and increments the recorded index of each moved column.
        /// </summary>
        void ShiftRight(int nCol, int nRows)
        {
            for (int rowSeq = 0; rowSeq < nRows; ++rowSeq)
            {
                _virtTable[rowSeq, nCol + 1] = _virtTable[rowSeq, nCol];
                _virtTable[rowSeq, nCol].Column = null;
                _virtTable[rowSeq, nCol].ColSpan = 0;
                _virtTable[rowSeq, nCol].RowSpan = 0;

                if (_virtTable[rowSeq, nCol + 1].Column != null)
                    ++_actualColumnIndexTable[_virtTable[rowSeq, nCol + 1].Column];
            }
        }


        /// <summary>
        /// Returns the header depth of the subtree, 0 for hidden parts, and pushes visibility
        /// down to every descendant.
        /// </summary>
        int ComputeDepth(object root, bool visible)
        {
            // Holds the greatest depth found among the children.
            int width = 0;
            C1ColumnCollection c = root as C1ColumnCollection;
            if (c != null)
            {
                int count = c.Count;
                for (int index = 0; index < count; index++)
                {
                    C1BaseColumn subCol = c[index];
                    subCol.ParentalVisibility = visible;
                    int depth = ComputeDepth(subCol, subCol.ParentalVisibility);
                    width = Math.Max(width, depth);
                }
            }
            else
            {
                C1Band band = root as C1Band;
                if (band != null)
                {
                    int count = band.Columns.Count;
                    for (int index = 0; index < count; index++)
                    {
                        C1BaseColumn subCol = band.Columns[index];
                        subCol.ParentalVisibility = visible;
                        int depth = ComputeDepth(subCol, subCol.ParentalVisibility);
                        width = Math.Max(width, depth);
                    }
                    // A hidden band returns its children's depth, which is 0 because each child
                    // was passed visible false, and its IsLeaf is left as it was.
                    if (!band.ParentalVisibility)
                        return width;

                    // A visible band with no visible descendants counts as a leaf and takes one
                    // row; for example a child depth of 0 gives IsLeaf true and width 1, and a
                    // child depth of 2 gives width 3.
                    band.IsLeaf = width == 0;
                    width++;
                }
                else
                {
                    C1BaseColumn leafColumn = (C1BaseColumn)root;
                    leafColumn.IsLeaf = true;
                    leafColumn.ParentalVisibility = visible;

                    if (leafColumn.ParentalVisibility)
                        width = 1;
                }
            }
            return width;
        }
        #endregion
    }
}
