/*
 * Inserts group header and footer rows into the grid's row table, one grouping level at a time.
 * RegisterAllGroups and RegisterCollapsedGroups number the levels from 1, add a GroupSlot to
 * merges for each level and call DoGrouping. DoGrouping uses GetGroup to find runs of adjacent
 * data rows with equal cell text in that level's column, decides from OutlineMode and ExpandInfo
 * whether each run is expanded, then inserts rows built by NewRow and hides the members of
 * collapsed runs. Rows inserted for earlier levels are not data rows, so they end the runs of
 * later levels and keep child groups inside their parents. In callback-expanding mode no rows are
 * inserted: DetermineExpanded only records each group's row range and state in its slot, and
 * GetParentGroup and IsExpandingCollapsing read those ranges to find nesting.
 */
namespace C1.Web.C1WebGrid
{
	using System;
	using System.Collections;
	using System.Web.UI;
	using System.Web.UI.WebControls;
	using System.Collections.Generic;
    using System.Globalization;
	/// <summary>
	/// Makes grouping with grouping data.
	/// </summary>
	internal class GroupRowBuilder
	{
        C1WebGrid grid;
        ColumnGroupTable table;
        List<C1BaseColumn> columns;
		/// <summary>
		/// Running counters for the IDs of header and footer rows; they are shared by every level
		/// this builder processes, so IDs keep growing across levels.
		/// </summary>
		int headerNumber;
		int footerNumber;
		/// <summary>
		/// When true, no rows are inserted; each pass only records row ranges and expand state for
		/// the callback.
		/// </summary>
		bool isCallbackExpanding;

        /// <summary>
        /// One GroupSlot per registered level, in level order, so level n is at index n - 1.
        /// </summary>
        ArrayList merges = new ArrayList();
        
        /// <summary>
		/// Creates and initializes the instance of GroupRowBuilder class.
		/// </summary>
        internal GroupRowBuilder(C1WebGrid grid, ColumnGroupTable table)
		{
            this.grid = grid;
            this.table = table;
            this.columns = grid.columnList;
		}
		
        /// <summary>
        /// Same setup as the other constructor, but also selects callback-expanding mode.
        /// </summary>
        internal GroupRowBuilder(C1WebGrid grid, ColumnGroupTable table, bool isCallbackExpanding)
		{
            this.grid = grid;
            this.table = table;
            this.columns = grid.columnList;
			this.isCallbackExpanding = isCallbackExpanding;
		}

        #region group building methods

        internal void RegisterAllGroups()
        {
            int grNum = 1;
            if (!this.grid.AutoGenerateColumns)
            {
                for (int n = 0; n < grid.GroupedColumns.Count; n++)
                {
                    GroupInfo groupInfo = grid.GroupedColumns[n].GroupInfo;
                    GroupSlot slot = new GroupSlot(groupInfo);
                    // The slot is added before DoGrouping and grNum always advances, even when
                    // DoGrouping returns early, so merges[grNum - 1] stays the slot of level
                    // grNum.
                    merges.Add(slot);

                    DoGrouping(columns.IndexOf(grid.GroupedColumns[n]), grNum++);
                }
            }


            // Columns that are not grouped but have a GroupInfo position other than None become
            // further, inner levels.
            for (int p = 0; p < columns.Count; p++)
            {
                C1Column column = columns[p] as C1Column;

                if (column != null && (column.GroupInfoData != null) &&
                    (!column.Grouped) && (column.GroupInfoData.Position != GroupPositionEnum.None))
                {
                    GroupSlot slot = new GroupSlot(column.GroupInfoData);
                    merges.Add(slot);
                    DoGrouping(p, grNum++);
                }
            }
        }

        internal void RegisterCollapsedGroups()
        {
            int grNum = 1;

            for (int n = 0; n < grid.GroupedColumns.Count; n++)
            {
                GroupInfo groupInfo = grid.GroupedColumns[n].GroupInfo;
                // Only grouped columns with no recorded expand state get a level, and levels are
                // numbered among those columns alone.
                if (groupInfo.ExpandInfo.Count == 0) // not expand/collapse
                {
                    GroupSlot slot = new GroupSlot(groupInfo);
                    merges.Add(slot);
                    DoGrouping(columns.IndexOf(grid.GroupedColumns[n]), grNum++);
                }
            }
        }

        #endregion

        #region private methods

        /// <summary>
        /// Padding grows with the level: a GroupIndent of 10px at level 2 gives 20px, on the right
        /// side in right-to-left layout and on the left otherwise.
        /// </summary>
        private void SetIndent(TableCell cell, int actGroup)
        {
            if ((actGroup > 0) && (grid.GroupIndent != Unit.Empty))
            {
                double d = grid.GroupIndent.Value*actGroup;
                Unit result = new Unit(d, grid.GroupIndent.Type);
                cell.Style.Add(grid.isRTL ? "padding-right" : "padding-left", result.ToString());
            }
        }

        /// <summary>
        /// Returns the first visible column that is not grouped, or the first visible column when
        /// nothing is grouped; with no such column the result is 0.
        /// </summary>
        private int GetIndentColumnIndex()
        {
            int count = columns.Count;
            if (grid.GroupedColumns.Count > 0)
            {
                for (int i = 0; i < count; i++)
                {
                    C1Column column = columns[i] as C1Column;
                    if (column != null && column.ParentalVisibility && grid.GroupedColumns.IndexOf(column) < 0)
                    {
                        return i;
                    }
                }
            }
            else
            {
                for (int i = 0; i < count; i++)
                {
                    C1Column column = columns[i] as C1Column;
                    if (column != null && column.ParentalVisibility)
                    {
                        return i;
                    }
                }
            }
            return 0;
        }

        /// <summary>
        /// Downlevel and callback-expanding modes leave hidden rows out of the output, so they can
        /// only come back on a server round trip; otherwise the row is rendered with display:none
        /// so client script can show it.
        /// </summary>
        private void SetInvisibility(TableRow row)
        {
            if (grid.IsDownlevelGrouping || grid.CallbackExpanding)
            {
                row.Visible = false;
            }
            else // JavaScript
            {
                row.Style.Add("display", "none");
            }
        }

        /// <summary>
        /// Runs one grouping pass for the column at columnIndex at level grNum, scanning the
        /// current table rows, which include rows inserted by earlier passes.
        /// </summary>
        private void DoGrouping(int columnIndex, int grNum)
        {
            if (columnIndex == -1) return; // striped column

            GroupInfo groupInfo = ((C1Column)columns[columnIndex]).GroupInfo;
            if ((groupInfo == null) || (groupInfo.Position == GroupPositionEnum.None)) return;

            TableRowCollection rows = table.Rows;
            for (int i = 0; i < table.Rows.Count; i++)
            {
                C1GridItem row = (C1GridItem)rows[i];

                if (IsItemType(row.ItemType))
                {
                    // Data rows from i through actualPos.EndRow share this column's text and form
                    // one group.
                    CellSpan actualPos = GetGroup(i, columnIndex, grNum);

                    /* DetermineExpanded */ 
                    bool expanded = true;
                    bool collapsed = (groupInfo.OutlineMode == OutlineModeEnum.StartCollapsed);
                    
                    // Built from the current headerNumber, which NewRow uses for the header it
                    // creates next, so this key names the header this group is about to get.
                    string headerId = C1GridItem.FormatItemId(headerNumber, C1ListItemType.GroupHeader, grNum);
                    if (groupInfo.ExpandInfo.ContainsKey(headerId))
                    {
                        collapsed = !groupInfo.ExpandInfo[headerId].Expanded;
                    }
                    // A group counts as collapsed when its own state says so or when an enclosing
                    // group is collapsed.
                    if (collapsed || IsExpandingCollapsing(actualPos, grNum))
                    {
                        // A one-row group is left without group rows when GroupSingleRow is false;
                        // the loop then moves to the next row.
                        if (!groupInfo.GroupSingleRow && actualPos.StartRow == actualPos.EndRow)
                        {
                            continue;
                        }
                        else
                        {
                            expanded = false;
                        }
                    }

                    /* Indent */
                    if ((! isCallbackExpanding) && (grNum > 0) && (grid.GroupIndent != Unit.Empty))
                    {
                        // Every row of the group is padded in the same column, which gives nested
                        // groups a stepped look.
                        int indentColumn = GetIndentColumnIndex();
                        for (int pos = actualPos.StartRow; pos <= actualPos.EndRow; pos++)
                        {
                            TableCell cell = rows[pos].Cells[indentColumn];
                            SetIndent(cell, grNum);
                        }
                    }

                    // if it is a one-item group and it is not header or footer, discard it:
                    bool oneItemGroup = (actualPos.StartRow == actualPos.EndRow);
                    if (!groupInfo.GroupSingleRow && oneItemGroup)
                    {
                        if (isCallbackExpanding)
                        {
                            continue;
                        }
                        // For a one-row group EndRow equals i, so the loop carries on with the
                        // next row.
                        i = actualPos.EndRow;
                        continue; // to next row
                    }

                    /* AddGroup */
                    switch (groupInfo.Position)
                    {
						case GroupPositionEnum.Header:
							if (isCallbackExpanding)
							{
								DetermineExpanded(groupInfo, actualPos, grNum, expanded);
								i = actualPos.EndRow;
							}
							else
							{
								// Unlike in callback mode, the expand record is fetched or created
								// here and then handed to GroupExpandHelper.ShiftExpandInfo.
								string groupHeaderId = C1GridItem.FormatItemId(headerNumber, C1ListItemType.GroupHeader, grNum);
								GroupExpandInfo expandInfo = GroupExpandHelper.GetOrAddExpandInfo(groupInfo, groupHeaderId, actualPos, GroupPositionEnum.Header);
								GroupExpandHelper.ShiftExpandInfo(columns, expandInfo, grNum);

								if (groupInfo.ExpandInfo.ContainsKey(groupHeaderId))
								{
									expanded = groupInfo.ExpandInfo[groupHeaderId].Expanded;
								}
								bool collapsing = IsExpandingCollapsing(actualPos, grNum);
								C1GridItem newHeaderRow = NewRow(groupInfo, actualPos,
																 true, grNum, expanded, collapsing,
																 groupHeaderId);
								// Hidden rows of a collapsed group stay in the table so their
								// cells keep feeding aggregates.
								if (!expanded)
								{
									for (int p = actualPos.StartRow; p <= actualPos.EndRow; p++)
									{
										SetInvisibility(rows[p]);
									}
								}
								else if (grid.Page.IsCallback && !collapsing)
								{
									// On a callback the rows of an expanded group are made visible
									// again, since an earlier render may have left them invisible.
									for (int p = actualPos.StartRow; p <= actualPos.EndRow; p++)
									{
										rows[p].Visible = true;
									}
								}
								// The header goes before the first data row, shifting the group
								// down by one; for rows 3 to 5 the data moves to 4 to 6.
								rows.AddAt(actualPos.StartRow, newHeaderRow);

								if (collapsing)
								{
									SetInvisibility(newHeaderRow);
								}
								// Points at the group's last data row after the shift, so the
								// loop's increment lands on the first row after the group.
								i = actualPos.EndRow + 1;
							}
                            break;

                        case GroupPositionEnum.Footer:
							// In callback mode footers record nothing and the pass skips the
							// group.
							if (!isCallbackExpanding)
							{
								string groupFooterId = C1GridItem.FormatItemId(footerNumber, C1ListItemType.GroupFooter, grNum);
								GroupExpandInfo expandInfo = GroupExpandHelper.GetOrAddExpandInfo(groupInfo, groupFooterId, actualPos, GroupPositionEnum.Footer);
								GroupExpandHelper.ShiftExpandInfo(columns, expandInfo, grNum);

								C1GridItem newFooterRow = NewRow(groupInfo, actualPos,
																 false, grNum, false, false, groupFooterId);
								// The footer goes after the last data row and becomes row i, which
								// the loop then steps past.
								rows.AddAt(actualPos.EndRow + 1, newFooterRow);
								i = actualPos.EndRow + 1;

								bool collapsing = false;
								// The footer's visibility depends only on the enclosing groups,
								// checked from this level outward, not on whether its own group is
								// expanded.
								for (int p = grNum; (p > 0) && (!collapsing); p--)
								{
									collapsing = IsExpandingCollapsing(actualPos, p);
								}
								if (collapsing)
								{
									SetInvisibility(newFooterRow);
								}
							}
							else
							{
								i = actualPos.EndRow;
							}
                            break;

                        case GroupPositionEnum.HeaderAndFooter:
							if (isCallbackExpanding)
							{
								DetermineExpanded(groupInfo, actualPos, grNum, expanded);
								i = actualPos.EndRow;
							}
							else
							{
								string groupHeaderId = C1GridItem.FormatItemId(headerNumber, C1ListItemType.GroupHeader, grNum);
								GroupExpandInfo expandInfo = GroupExpandHelper.GetOrAddExpandInfo(groupInfo, groupHeaderId, actualPos, GroupPositionEnum.HeaderAndFooter);
								GroupExpandHelper.ShiftExpandInfo(columns, expandInfo, grNum);

								if (groupInfo.ExpandInfo.ContainsKey(groupHeaderId))
								{
									expanded = groupInfo.ExpandInfo[groupHeaderId].Expanded;
								}
								bool collapsing = IsExpandingCollapsing(actualPos, grNum);
								C1GridItem newHeaderRow = NewRow(groupInfo, actualPos,
																 true, grNum, expanded, collapsing,
																 groupHeaderId);
								// The footer gets the header's ID as its group ID, so aggregate
								// lookups for both rows use the same expand record.
								C1GridItem newFooterRow = NewRow(groupInfo, actualPos,
																 false, grNum, false, false, groupHeaderId);
								if (!expanded)
								{
									for (int p = actualPos.StartRow; p <= actualPos.EndRow; p++)
									{
										SetInvisibility(rows[p]);
									}
								}
								else if (grid.Page.IsCallback && !collapsing)
								{
									for (int p = actualPos.StartRow; p <= actualPos.EndRow; p++)
									{
										rows[p].Visible = true;
									}
								}
								// The footer is inserted before the header so that StartRow and
								// EndRow still point at the right rows for both insertions.
								rows.AddAt(actualPos.EndRow + 1, newFooterRow);
								if (collapsing || (! expanded))
								{
									SetInvisibility(newFooterRow);
								}
								// Both inserted rows shift the group: rows 3 to 5 become header 3,
								// data 4 to 6 and footer 7.
								rows.AddAt(actualPos.StartRow, newHeaderRow);

								if (collapsing)
								{
									SetInvisibility(newHeaderRow);
								}
								// Points at the footer, so the next iteration starts right after
								// the group.
								i = actualPos.EndRow + 2;
							}
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Returns true when a group enclosing the group at pos is collapsed, so the new rows for
        /// pos must be hidden.
        /// </summary>
        private bool IsExpandingCollapsing(CellSpan pos, int subHeaderNum)
        {
            if (isCallbackExpanding)
            {
                // skip also new header and footer:
                subHeaderNum -= 2;

                // 2nd grouping level only
                if (subHeaderNum < 0)
                {
                    return false;
                }

                // Taking 2 from the level number gives the index of the parent level's slot, since
                // level n is at index n - 1.
                GroupSlot slot = (GroupSlot)merges[subHeaderNum];

                foreach (DictionaryEntry kv in slot.rowRanges)
                {
                    CellSpan childGroup = (CellSpan)kv.Value;
                    if (pos.StartRow >= childGroup.StartRow && pos.StartRow <= childGroup.EndRow)
                    {
                        string childGroupId = (string)kv.Key;
                        if (slot.group.ExpandInfo.ContainsKey(childGroupId))
                        {
                            bool isexpanded = slot.group.ExpandInfo[childGroupId].Expanded;
                            // A collapsed parent decides the answer at once; an expanded one
                            // passes the reduced level number to a further check.
                            return isexpanded ? IsExpandingCollapsing(pos, subHeaderNum) : true;
                        }
                    }
                }
            }
            else if (subHeaderNum > 1)
            {
                // Walks upward from the group's first row to the nearest inserted header or footer
                // row of a lower slotIndex, which belongs to an enclosing level.
                for (int p = pos.StartRow; p >= 0; p--)
                {
                    C1GridItem item = (C1GridItem)table.Rows[p];
                    if (!IsItemType(item.ItemType) && item.slotIndex < subHeaderNum)
                    {
                        string parentId = item.ID;
                        bool parentExpanded = true;
                        // That row's ID is looked up in the parent level's ExpandInfo; an ID with
                        // no record counts as expanded.
                        GroupSlot parentSlot = (GroupSlot)merges[subHeaderNum - 2];
                        if (parentId != null && parentSlot.group.ExpandInfo.ContainsKey(parentId))
                        {
                            parentExpanded = parentSlot.group.ExpandInfo[parentId].Expanded;
                        }
                        return !parentExpanded;
                    }
                }
            }
            return false;
        }
  
        // set flag is expanded&collapsed
		void DetermineExpanded(GroupInfo groupInfo, CellSpan pos, int subHeaderNum, bool expanded)
        {
            // After the decrement, subHeaderNum is the index of this level's own slot in merges.
            subHeaderNum--;
            
            // Uses up a header number just as NewRow does, so the IDs recorded here follow the
            // same sequence the inserted headers get.
            int idNum = this.headerNumber++;
            string groupHeaderId = C1GridItem.FormatItemId(idNum, C1ListItemType.GroupHeader, subHeaderNum + 1);

            if (!groupInfo.ExpandInfo.ContainsKey(groupHeaderId))
            {
                groupInfo.ExpandInfo.Add(groupHeaderId, new GroupExpandInfo(expanded));
            }
            else
            {
                groupInfo.ExpandInfo[groupHeaderId].Expanded = expanded;    
            }

            GroupSlot slot = (GroupSlot)merges[subHeaderNum];
            // Remembers the row range of this group under its header ID, so that the next level
            // can find its parent through GetParentGroup.
            slot.rowRanges.Add(groupHeaderId, pos); 
        }

        private CellSpan GetParentGroup(int rowNum, int subHeaderNum)
        {
            subHeaderNum -= 2;
            // Parent ranges exist only in callback mode and from level 2 on; in other cases the
            // result is null and no parent limit applies.
            if (!this.isCallbackExpanding || subHeaderNum < 0)
            {
                return null;
            }

            GroupSlot slot = (GroupSlot)merges[subHeaderNum];

            foreach (DictionaryEntry kv in slot.rowRanges)
            {
                CellSpan child = (CellSpan)kv.Value;
                if (rowNum >= child.StartRow && rowNum <= child.EndRow)
                {
                    return child;
                }
            }
            return null;
        }

        /// <summary>
        /// Extends the span from beginRow while the next row is a data row with the same cell text
        /// in the column and, in callback mode, lies inside the parent group; for values A, A, B in
        /// rows 0 to 2 the span is 0 to 1.
        /// </summary>
        private CellSpan GetGroup(int beginRow, int columnIndex, int subHeaderNum)
        {
			CellSpan parentGroup  = this.GetParentGroup(beginRow, subHeaderNum);

			TableRowCollection rows = table.Rows;
			CellSpan result = new CellSpan(beginRow, columnIndex);
            C1GridItem row = (C1GridItem)rows[beginRow];

            if (!IsItemType(row.ItemType))
            {
                return result;
            }
			
            // Comparison is by displayed cell text as read by RowMergeHelper, not by the
            // underlying data value.
            string groupValue = RowMergeHelper.GetCellText(columns[columnIndex], rows[beginRow].Cells[columnIndex]);
            result.EndRow = beginRow;
            
            while (result.EndRow < rows.Count - 1)
            {
                row = (C1GridItem)rows[result.EndRow + 1];
                if (IsItemType(row.ItemType) &&
					(parentGroup == null  || (result.EndRow + 1 <= parentGroup.EndRow)) &&
                    RowMergeHelper.GetCellText(columns[columnIndex], rows[result.EndRow + 1].Cells[columnIndex]) == groupValue)
                {
                    result.EndRow++;
                }
                else
                {
                    break;
                }
            }
            return result;
        }

        /// <summary>
        /// A column with a Custom aggregate gets its text from the grid's OnGroupAggregate handler,
        /// which is given the first and last item indexes and the default "&amp;nbsp;"; every other
        /// column goes through GetTextByAggregate.
        /// </summary>
        private string GetGroupValue(C1BaseColumn column, C1Column col, int columnIndex, C1ListItemType itemType, string groupValue, CellSpan actualPos, 
			TableRowCollection rows, string groupId)
        {
            string text = string.Empty;
            if ((column is C1Column) && (column as C1Column).Aggregate == AggregateEnum.Custom)
            {
                C1GridItem firstItem = (C1GridItem) rows[actualPos.StartRow];
                C1GridItem lastItem = (C1GridItem) rows[actualPos.EndRow];
                C1GroupTextEventArgs args = new C1GroupTextEventArgs((C1Column) column, col, itemType, groupValue,
                                                                   "&nbsp;", firstItem.ItemIndex, lastItem.ItemIndex);
                grid.OnGroupAggregate(args);
                text = args.Text;
            }
            else
            {
                text = GetTextByAggregate(actualPos, columnIndex, groupId);
            }
            return text;
        }

        /// <summary>
        /// Builds one group header or footer row: text cell with optional expand image, a column
        /// span, then one aggregate cell for each remaining visible column.
        /// </summary>
        private C1GridItem NewRow(GroupInfo groupInfo, CellSpan group, bool isHeader, int subHeaderNum, bool expanded, bool collapsing, string groupId)
        {
            TableRowCollection rows = table.Rows;

            bool expand = true;
            // The group's value is the grouping column's cell text in the group's first row.
            string groupValue = (group.StartColumn > -1) 
			    ? RowMergeHelper.GetCellText(columns[group.StartColumn], rows[group.StartRow].Cells[group.StartColumn]) 
                : "";
            string text = (isHeader) ? groupInfo.HeaderText : groupInfo.FooterText;
            // A header with no text of its own defaults to the owning column's header text
            // followed by ": {0}".
            if (isHeader && (text.Length == 0) && (groupInfo.Owner != null))
            {
                text = groupInfo.Owner.HeaderText + ": {0}";
            }

            C1ListItemType groupType = (isHeader) ? C1ListItemType.GroupHeader : C1ListItemType.GroupFooter;

            // The exact text "Custom" hands the text to the grid's OnGroupText handler instead of
            // formatting it.
            if (text == "Custom")
            {
                C1GridItem firstItem = (C1GridItem)rows[group.StartRow];
                C1GridItem lastItem = (C1GridItem)rows[group.EndRow];
                C1Column groupColumn = (C1Column) columns[group.StartColumn];
                C1GroupTextEventArgs args = new C1GroupTextEventArgs(groupColumn, groupInfo.Owner, groupType, groupValue, "&nbsp;", firstItem.ItemIndex, lastItem.ItemIndex);
                grid.OnGroupText(args);
                text = args.Text;
            }
            else if (text != null && text.IndexOf("{0}") > -1)
            {
                // {0} becomes the group value and {1} the column header, while {2} is written back
                // as "{2}" for a later aggregate; "{1}: {0}" on column City with value Paris gives
                // "City: Paris".
                text = string.Format(text, groupValue, columns[group.StartColumn].HeaderText, "{2}");
            }
                     
            // Reads the fields rather than the properties, so no style object is created here and
            // null is passed when no style was set.
            TableItemStyle style = (isHeader) ? groupInfo.headerItemStyle : groupInfo.footerItemStyle;


            C1GridItem result;

            int idNum;
            if (isHeader)
            {
                idNum = this.headerNumber++;
            }
            else
            {
                idNum = this.footerNumber++;
            }
            
                result = new C1GridItem(idNum, groupType, style);


            // Counting ID is complex
            int cellIndex = (subHeaderNum > 0) ? subHeaderNum : group.StartColumn;
			if (!isHeader)
			{
				cellIndex++;
			}
            // Appends the level number for headers and one more for footers, so at level 2 the
            // header gets "-2" and the footer "-3"; slotIndex keeps the same number for
            // IsExpandingCollapsing.
            result.ID += string.Format("-{0}", cellIndex);
            result.slotIndex = cellIndex;

            C1Column col;
    
            int i = 0;
            if (!expand)
            {
                for (; i < group.StartColumn; i++)
                {
                    result.Cells.Add(new TableCell());
                }
                for (; i < columns.Count && !columns[i].ParentalVisibility; i++)
                {
                    col = columns[i] as C1Column;
                    if (col != null && col.Aggregate != AggregateEnum.None)
                    {
                        break;
                    }
                    result.Cells.Add(new TableCell());
                }
            }

            // Adding of the Label with grouping text in the first
            // grouping column
            TableCell cell = new TableCell();
            result.Cells.Add(cell);

            i++;

            if (! (columns[group.StartColumn].ParentalVisibility))
			{
				cell.HorizontalAlign = grid.isRTL ? HorizontalAlign.Right : HorizontalAlign.Left;
			}

            // Only headers get the expand/collapse image, and only for these two outline modes.
            bool addImage = (isHeader && (groupInfo.OutlineMode == OutlineModeEnum.StartExpanded || groupInfo.OutlineMode == OutlineModeEnum.StartCollapsed));

            if (addImage)
            {
                Image img = new Image();
                img.ImageUrl = (!expanded || collapsing) ? GetCollapsedImage(grid, groupInfo) : GetExpandedImage(grid, groupInfo);

                string collapsedImage = GetCollapsedImage(grid, groupInfo);
                string expandedImage = GetExpandedImage(grid, groupInfo);
                img.GenerateEmptyAlternateText = true;

                if (grid.Enabled)
                {
                    // A collapsed group in callback-expanding mode has rows left out of the
                    // output, so its image asks the server through a callback; otherwise
                    // c1g_showHide toggles rows already on the page.
                    bool callbackExpanding = ((C1.Web.C1CallbackHelper.ICallbackValue)grid).Enabled && grid.CallbackExpanding;
                    if (callbackExpanding && (! expanded))
                    {
                        string s = @"""Grp|{0}|{1}|{2}|{3}""";
                        s = string.Format(s, result.ClientID, collapsedImage, expandedImage, expand.ToString());
                        img.Attributes.Add("onclick", grid.GetCallbackEventScript(s, "c1g_beforeCbExpanding", "c1g_afterCbExpanding") + "return false;");
                    }
                    else
                    {
                        string s = string.Format("c1g_showHide(event,'{0}','{1}',{2})",
                             collapsedImage, expandedImage, expand.ToString().ToLower());
                        img.Attributes.Add("onclick", s);
                    }
                    img.Style.Add("cursor", "pointer");
                }
                cell.Controls.Add(img);
            }

            Label label = new Label();

            // aggColSpan is 1 when the grouping column has its own aggregate, which is then shown
            // in this cell and not in a separate one.
            int aggColSpan = 0;

            col = (group.StartColumn > -1) ? (C1Column)columns[group.StartColumn] : null;
            if ((col != null) && (col.Aggregate != AggregateEnum.None))
            {
                string aggregateText = GetGroupValue(col, groupInfo.Owner, group.StartColumn, groupType, groupValue, group, rows, groupId);
                aggColSpan = 1;
                // A "{2}" kept from the earlier formatting receives the aggregate text; without it
                // the aggregate is appended after a space.
                if ((text != null) && (text.IndexOf("{2}") > -1))
                {
                    text = string.Format(text, "", "", aggregateText);
                }
                else
                {
                    text = text + " " + aggregateText;
                }
            }
            label.Text = text;
            cell.Controls.Add(label);

            // The header text is indented one step less than the data rows of its level, so a
            // level 1 header gets none.
            SetIndent(cell, subHeaderNum - 1);

            // The text cell spans the visible columns before the grouping column and those after
            // it up to the first aggregate column; with five visible columns, grouping on column 1
            // and a Sum on column 3, it spans columns 0 to 2.
            int columnSpan = (expand) ? aggColSpan : 1;
            if (expand)
            {
                for (i = 0; i < group.StartColumn; i++)
                {
                    if (columns[i].ParentalVisibility)
                    {
                        columnSpan++;
                    }
                }
                for (i = group.StartColumn + aggColSpan; i < columns.Count; i++)
                {
                    C1Column item = columns[i] as C1Column;
                    if (item != null && item.Aggregate != AggregateEnum.None)
                    {
                        break;
                    }
                    if (columns[i].ParentalVisibility)
                    {
                        columnSpan++;
                    }
                }
            }
            else
            {
                columnSpan = 1;
                while (i < columns.Count)
                {
                    C1Column column = columns[i] as C1Column;
                    if (column != null && column.Aggregate != AggregateEnum.None)
                    {
                        break;
                    }
                    columnSpan++;
                    i++;
                }
            }

            cell.ColumnSpan = columnSpan;

            // Values from rest of grouping columns
            while (i < columns.Count)
            {
                // From the first aggregate column on, each visible column gets its own cell,
                // holding "&nbsp;" where it has no aggregate.
                if (columns[i].ParentalVisibility)
                {
                    cell = new TableCell();
                    cell.Text = GetGroupValue(columns[i], groupInfo.Owner, i, groupType, groupValue, group, rows, groupId);
                    result.Cells.Add(cell);
                }
                i++;
            }

            // The owner is set before ItemCreated is raised, so handlers see a row attached to the
            // grid.
            result.SetOwner(grid);
            
            C1ItemEventArgs itemArgs = new C1ItemEventArgs(result);
            grid.OnItemCreated(itemArgs);

            return result;
        }

        /// <summary>
        /// The format string comes from bound, button or hyperlink columns; any other column gives
        /// an empty string.
        /// </summary>
        private string GetFormatString(C1Column column)
        {
            string str = string.Empty;
            C1BoundColumn bc = column as C1BoundColumn;
            if (bc != null)
            {
                str = bc.DataFormatString;
            }
            else
            {
                C1ButtonColumn bec = column as C1ButtonColumn;
                if (bec != null)
                {
                    str = bec.DataTextFormatString;
                }
                else
                {
                    C1HyperLinkColumn hlc = column as C1HyperLinkColumn;
                    if (hlc != null)
                    {
                        str = hlc.DataTextFormatString;
                    }
                }
            }
            return str;
        }

        private string GetTextByAggregate(CellSpan actualPos, int columnIndex, string groupId)
        {
            C1Column col = columns[columnIndex] as C1Column;
            // Hidden columns, columns that are not C1Column and columns without an aggregate all
            // give "&nbsp;".
            if ((! (columns[columnIndex].ParentalVisibility)) || col == null || (col != null) && (col.Aggregate == AggregateEnum.None))
            {
                return "&nbsp;";
            }

            AggregateStats valuesToProcess = new AggregateStats();
            valuesToProcess.FormatString = GetFormatString(col);

            C1BoundColumn boundCol = col as C1BoundColumn;

            TableRowCollection rows = table.Rows;
            for (int i = actualPos.StartRow; i <= actualPos.EndRow; i++)
            {
                C1GridItem item = rows[i] as C1GridItem;
                // Bound columns with a data field feed their raw values by item index, so
                // aggregates work on data rather than on formatted cell text.
                if (item != null && boundCol != null && boundCol.DataField.Length > 0)
                {
                    valuesToProcess.Add((string)boundCol.RawValues[item.ItemIndex]);
                }
                else
                {
                    valuesToProcess.Add(RowMergeHelper.GetCellText(col, rows[i].Cells[columnIndex]));
                }
            }

            // Percent needs the enclosing group's total, so it takes its own path; other
            // aggregates are formatted straight from the collected values.
            if (col.Aggregate == AggregateEnum.Percent)
            {
                return GetPercentStr(valuesToProcess, groupId, columnIndex);
            }
            return valuesToProcess.FormatValue(col.Aggregate);
        }

        /// <summary>
        /// True only for data rows; group headers, footers and other row types are not data rows.
        /// </summary>
        private bool IsItemType(C1ListItemType type)
        {
            switch (type)
            {
                case C1ListItemType.AlternatingItem:
                case C1ListItemType.EditItem:
                case C1ListItemType.Item:
                case C1ListItemType.SelectedItem:
                    return true;
                default:
                    return false;
            }
        }

        /// <summary>
        /// Formats the group's sum as a share of the nearest enclosing aggregate; with no numeric
        /// values the result is empty.
        /// </summary>
        private string GetPercentStr(AggregateStats valuesObj, string groupId, int columnIndex)
        {
            string result = string.Empty;

            if (valuesObj.HasNumericValues)
            {
                double sum = valuesObj.GetValue(AggregateEnum.Sum);
                double colSum;
                // Stays at 1, that is 100 percent, when there is no other enclosing group or its
                // total is zero.
                double dPercent = 1;
                GroupExpandInfo colDesc = GroupExpandHelper.FindExpandInfo((C1Column)columns[columnIndex], groupId);
                string mergeGroupId = GroupExpandHelper.FindNearestAggregate((C1Column)columns[columnIndex],
                                                                       groupId, out colSum);
                // With a group sum of 25 and an enclosing sum of 100 the share is 0.25.
                if (mergeGroupId.Length > 0 && mergeGroupId != groupId && colSum != 0)
                {
                    dPercent = sum/colSum;
                }

                string fullPercent = valuesObj.FormatString;
                if (fullPercent == null || fullPercent.Length == 0)
                {
                    // The default text shows the sum, an equals sign and the share formatted as a
                    // percentage in the current culture.
                    fullPercent = "{0}={1:P}";
                    result = string.Format(CultureInfo.CurrentCulture.NumberFormat, fullPercent, sum, dPercent);
                }
                else
                {
                    // A column format string receives only the formatted percentage as its {0}.
                    string percentStr = string.Format(CultureInfo.CurrentCulture.NumberFormat, "{0:P}", dPercent);
                    result = string.Format(CultureInfo.CurrentCulture.NumberFormat, fullPercent, percentStr);
                }
                // The group's sum is stored only while the stored value is still -1, so the first
                // value written stays.
                if (colDesc != null && colDesc.AggregateValue == -1)
                {
                    colDesc.AggregateValue = sum;
                }
            }

            return result;
        }

        private string GetCollapsedImage(C1WebGrid grid, GroupInfo groupInfo)
        {
            string image = groupInfo.ImageCollapsed;
            // The default name is swapped for the grid's embedded resource image, or for an empty
            // string when there is no page; any other path is only resolved to a client URL.
            if (groupInfo.ImageCollapsed == "plus.gif")
            {
                if (grid.Page != null)
			    {
				    image = grid.GetResourceImageUrl("plus.gif");
			    } else
			    {
				    image = string.Empty;
			    }
            }
            return grid.ResolveClientUrl(image);
        }

        private string GetExpandedImage(C1WebGrid grid, GroupInfo groupInfo)
        {
            string image = groupInfo.ImageExpanded;
            if (groupInfo.ImageExpanded == "minus.gif")
            {
                // If a page can be accessed, resolve the appropriate URL. Otherwise, just
                // return an empty string. This is used to retrieve links in the designer.
                if (grid.Page != null)
                {
                    image = grid.GetResourceImageUrl("minus.gif");
                }
                else
                {
                    image = string.Empty;
                }
            }
            return grid.ResolveClientUrl(image);
        }
        
        #endregion

        /// <summary>
        /// Per-level data: the level's GroupInfo and a table from group header ID to that group's
        /// row span.
        /// </summary>
        struct GroupSlot
        {
            internal GroupInfo group;
			/// <summary>
			/// Reading a GroupSlot from merges yields a copy of the struct, but rowRanges is a
			/// shared Hashtable, so entries added through the copy persist.
			/// </summary>
			internal Hashtable rowRanges;

            internal GroupSlot(GroupInfo gi)
            {
                group = gi;
                rowRanges = new Hashtable();
            }
        }

    }
}
