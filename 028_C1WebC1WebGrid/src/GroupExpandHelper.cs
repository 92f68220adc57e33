/*
 * Maintains the per-column tables of group row ranges held as GroupExpandInfo entries keyed by
 * string. GetOrAddExpandInfo creates or refreshes an entry from a cell span and group position,
 * widening the range to cover header and footer rows, and mirrors new entries into Percent
 * aggregate columns. GetStartRow and GetEndRow strip those extra rows back off.
 * FindNearestAggregate finds the tightest enclosing group that has an aggregate value, and
 * ShiftExpandInfo pushes other ranges down after group rows are inserted. All state lives in the
 * GroupInfo objects passed in; the class holds none.
 */
using System.Collections.Generic;
using System.Web.UI.WebControls;
using System.Collections;

namespace C1.Web.C1WebGrid
{

    internal sealed class GroupExpandHelper
    {
        #region Extended Aggregation Support

        public static GroupExpandInfo GetOrAddExpandInfo(GroupInfo groupInfo, string key, CellSpan span, GroupPositionEnum groupPosition)
        {
            // An existing entry is reused, but its range and position are rewritten below; only a
            // new entry takes its Expanded state from the outline mode and starts with
            // AggregateValue -1.
            GroupExpandInfo settings = null;
            if (groupInfo.ExpandInfo.ContainsKey(key))
            {
                settings = groupInfo.ExpandInfo[key];
            }
            else
            {
                settings = new GroupExpandInfo(groupInfo.OutlineMode == OutlineModeEnum.StartExpanded, span.StartRow, span.EndRow, -1, groupPosition);
                groupInfo.ExpandInfo.Add(key, settings);
            }

            if (settings != null)
            {
                // The range grows by the inserted group rows: span 3..7 with HeaderAndFooter gives
                // 3..9, with Header or Footer 3..8, and with None 3..7.
                int footer = span.EndRow;
                int header = span.StartRow;
                if (groupPosition == GroupPositionEnum.HeaderAndFooter)
                    footer += 2;
                if (groupPosition == GroupPositionEnum.Footer || groupPosition == GroupPositionEnum.Header)
                    footer += 1;

                settings.StartIndex = header;
                settings.EndIndex = footer;
                settings.Position = groupPosition;

                // Percent columns get their own copy of the range, added only when that key is
                // missing there, so existing copies are not refreshed.
                if (groupInfo.Owner != null && groupInfo.Owner.Owner != null)
                {
                    List<C1BaseColumn> cols = groupInfo.Owner.GridOwner.columnList;
                    for (int i = 0; i < cols.Count; i++)
                    {
                        C1Column aggCol = cols[i] as C1Column;
                        if (aggCol != null && aggCol.Aggregate == AggregateEnum.Percent && !aggCol.GroupInfo.ExpandInfo.ContainsKey(key))
                        {
                            aggCol.GroupInfo.ExpandInfo.Add(key, new GroupExpandInfo(settings.Expanded, settings.StartIndex, settings.EndIndex, -1, settings.Position));
                        }
                    }
                }
            }
            return settings;
        }

        /// <summary>
        /// -1 marks an unset range. For 3..9 with HeaderAndFooter, GetStartRow gives 4 and
        /// GetEndRow gives 8, the data rows between header and footer.
        /// </summary>
        public static int GetEndRow(GroupExpandInfo row)
        {
            if (row.StartIndex == -1)
                return -1;
            GroupPositionEnum groupPosition = row.Position;
            if (groupPosition == GroupPositionEnum.Footer || groupPosition == GroupPositionEnum.HeaderAndFooter)
                return row.EndIndex - 1;
            else
                return row.EndIndex;
        }

        public static int GetStartRow(GroupExpandInfo row)
        {
            if (row.StartIndex == -1)
                return -1;
            GroupPositionEnum groupPosition = row.Position;
            if (groupPosition == GroupPositionEnum.Header || groupPosition == GroupPositionEnum.HeaderAndFooter)
                return row.StartIndex + 1;
            else
                return row.StartIndex;
        }

        /// <summary>
        /// Counts the C1Columns up to and including column whose GroupInfoData has a position,
        /// minus one, giving a zero-based index among them, or -1 if there are none.
        /// </summary>
        private static int GetColumnDataOffset(List<C1BaseColumn> cols, int column)
        {
            int dataColumn = -1;
            for (int i = 0; i <= column; i++)
            {
                C1Column col = cols[i] as C1Column;
                if (col != null && col.GroupInfoData != null && col.GroupInfoData.Position != GroupPositionEnum.None)
                    dataColumn++;
            }
            return dataColumn;
        }

        public static string FindNearestAggregate(C1Column col, string key, out double offset)
        {
            offset = double.NaN;
            string okey = string.Empty;
            GroupExpandInfo currentRow = FindExpandInfo(col, key);
            int rowSpan = int.MaxValue;
            string rkey = string.Empty;
            GroupInfo groups = col.GroupInfo;
            if (groups != null)
            {
                IEnumerator<string> ienum = groups.ExpandInfo.Keys.GetEnumerator();
                while (ienum.MoveNext())
                {
                    okey = ienum.Current;
                    GroupExpandInfo row = groups.ExpandInfo[okey];
                    // Candidates are other entries whose range encloses the current one and whose
                    // AggregateValue has been set; the smallest EndIndex minus StartIndex wins,
                    // and a tie goes to the entry enumerated first.
                    if (currentRow != row && GroupExpandInfo.Contains(currentRow, row) && row.AggregateValue != -1)
                    {
                        int tempSpan = row.EndIndex - row.StartIndex;

                        if (tempSpan < rowSpan)
                        {
                            rowSpan = tempSpan;
                            offset = row.AggregateValue;
                            rkey = okey;
                        }
                    }
                }
            }

            // When nothing matches, offset stays NaN and the key is empty.
            if (double.IsNaN(offset))
                return string.Empty;
            return rkey;
        }

        public static GroupExpandInfo FindExpandInfo(C1Column col, string key)
        {
            if (col != null && col.GroupInfo != null)
            {
                if (!col.GroupInfo.ExpandInfo.ContainsKey(key))
                    return null;
                return col.GroupInfo.ExpandInfo[key];
            }
            return null;
        }

        public static void ShiftExpandInfo(List<C1BaseColumn> cols, GroupExpandInfo row, int rowIndex)
        {
            rowIndex--;
            for (int i = 0; i < cols.Count; i++)
            {
                GroupInfo groups = null;
                C1Column col = cols[i] as C1Column;
                if (col != null)
                    groups = col.GroupInfoData;
                if (groups != null)
                {
                    IEnumerator<string> ienum = groups.ExpandInfo.Keys.GetEnumerator();
                    GetColumnDataOffset(cols, i);

                    while (ienum.MoveNext())
                    {
                        GroupExpandInfo curRow = groups.ExpandInfo[ienum.Current];
                        // Entries with exactly row's range are left alone; every other start or
                        // end at or after row.StartIndex moves down by 2 for HeaderAndFooter and
                        // by 1 otherwise. With row starting at 5 and Footer, 2..8 becomes 2..9 and
                        // 6..9 becomes 7..10.
                        if (curRow.StartIndex != row.StartIndex || curRow.EndIndex != row.EndIndex)
                        {
                            int adjuster = row.Position == GroupPositionEnum.HeaderAndFooter ? 2 : 1;
                            if (curRow.StartIndex >= row.StartIndex)
                                curRow.StartIndex += adjuster;
                            if (curRow.EndIndex >= row.StartIndex)
                                curRow.EndIndex += adjuster;
                        }
                    }
                }
            }
        }


        #endregion
    }
}
