using System;
using System.Collections;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace C1.Web.C1WebGrid {
    /// <summary>
    /// Collection of grouped Columns.
    /// </summary>
    public class GroupColumnCollection : CollectionBase {
        private C1WebGrid m_grid;

        //initializes the collection according to the group order
        internal GroupColumnCollection(C1WebGrid grid) {
            this.m_grid = grid;

            //find the number of columns that are grouped:
            IEnumerator treeEnum = grid.Columns.GetTreeEnumerator();
            // First pass counts grouped leaf columns. The second pass then fills positions 0 to
            // count-1 in order.
            int numGroupedCols = 0;

            while (treeEnum.MoveNext()) {
                C1Column theCol = treeEnum.Current as C1Column;
                if (theCol != null && theCol.Grouped)
                    ++numGroupedCols;
            }

            //traverse the tree according to the ordering specification.
            for (int i = 0; i < numGroupedCols; ) {
                // The enumerator is exhausted after the count and after each match, so every
                // position scans the tree from the start. For example, columns with GroupPos 1 and
                // 0 end up in the list as [GroupPos 0, GroupPos 1].
                treeEnum.Reset();
                while (treeEnum.MoveNext()) {
                    C1Column treeCol = treeEnum.Current as C1Column;
                    if (treeCol != null && treeCol.GroupPos == i) {
                        List.Add(treeCol);
                        ++i; // advance only when the column at this position was found
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Obtains the C1Column at the specified index of the collection.
        /// </summary>
        public C1Column this[int index] {
            get {
                return (C1Column)List[index];
            }
        }

        /// <summary>
        /// Appends a <see cref="C1Column" /> to outermost edge of the array.
        /// The newly added members are considered to be more inner groupings.
        /// </summary>
        /// <param name="col"><see cref="C1Column" /> to add to the collection.</param>
        public void Add(C1Column col) {
            // don't let this duplicate instances
            if (!List.Contains(col) &&  ReferenceEquals(col.GridOwner, this.m_grid)) {
                // A column already in the list, or owned by another grid, is silently ignored.
                List.Add(col);

                // group columns are not visible by definition
                col.Visible = false;
                col.GroupInfo.Position = GroupPositionEnum.Header;
                col.SortDirection = C1SortDirection.Ascending;
                // The default group header uses the column caption. For example, caption "City"
                // gives "City: {0}".
                if (col.GroupInfo.HeaderText.Length == 0)
                    col.GroupInfo.HeaderText = col.HeaderText + ": {0}";

                // Keeps each column's GroupPos equal to its list index.
                ReorderGrouping();
            }
        }

        /// <summary>
        /// Finds the group position of the specified C1Column.
        /// </summary>
        /// <param name="col">Grouping column to find.</param>
        /// <returns>-1 if not found, zero-based position otherwise.</returns>
        public int IndexOf(C1Column col) {
            return List.IndexOf(col);
        }

        /// <summary>
        /// Inserts the specified grouping column into the specified position.
        /// </summary>
        /// <param name="index">Element to displace.</param>
        /// <param name="col">Grouping column to insert.  Used to replace element at "index" and displace the others.</param>
        public void Insert(int index, C1Column col) {
            // An index equal to Count is allowed and appends to the end.
            if (index < 0 || index > this.Count) {
                throw new ArgumentOutOfRangeException("index");
            }
            // don't let this duplicate instances
            if (col != null && !List.Contains(col) && ReferenceEquals(col.GridOwner, this.m_grid)) {
                // Unlike Add, this path leaves an empty group header text unchanged. A null column
                // is ignored.
                List.Insert(index, col);

                // group columns are not visible by definition
                col.Visible = false;
                col.GroupInfo.Position = GroupPositionEnum.Header;
                col.SortDirection = C1SortDirection.Ascending;

                ReorderGrouping();
            }
        }

        /// <summary>
        /// Removes the specified grouping column from the collection.
        /// </summary>
        /// <param name="col">Grouping column to remove.</param>
        public void Remove(C1Column col) {
            // OnRemoveComplete will get called and it will be cleaned then
            List.Remove(col);
        }

        /// <summary>
        /// Clear does not call OnRemoveComplete for each item, so the grouping settings of each
        /// member are reset here instead.
        /// </summary>
        protected override void OnClear() {
            // remove member fx isn't overridden
            foreach (C1Column m in List) {
                // reset our modified info for each member
                m.Visible = true;
                m.GroupInfo.Position = GroupPositionEnum.None;
                m.GroupPos = -1;
                m.SortDirection = C1SortDirection.NotSet;
            }
            base.OnClear();
        }

        protected override void OnRemoveComplete(int index, object value) {
            // called after OnRemove and after all the other CollectionBase house keeping is done
            base.OnRemoveComplete(index, value);

            // Every member is expected to be a C1Column; any other type makes the cast throw.
            C1Column col = (C1Column)value;
            // clean house
            col.Visible = true;
            col.GroupInfo.Position = GroupPositionEnum.None;
            col.GroupPos = -1;
            col.SortDirection = C1SortDirection.NotSet;
            // Expanded or collapsed group state is dropped together with the grouping.
            col.GroupInfo.ExpandInfo.Clear();

            // at this point they are no longer in the group collection
            ReorderGrouping();
        }

        /// <summary>
        /// Moves grouped column at index1 to index2, positional mechanism.
        /// </summary>
        /// <param name="fromPos">Current position of grouped column.</param>
        /// <param name="toPos">Destination for grouped column.</param>
        internal void MoveItem(int fromPos, int toPos) {
            //remove and add because we don't want to duplicate code
            C1Column col = (C1Column)List[fromPos];
            // RemoveAt runs OnRemoveComplete, which resets the column (visible again, GroupPos -1,
            // expand info cleared). Insert then groups it again at toPos.
            List.RemoveAt(fromPos);
            this.Insert(toPos, col);

            ((C1Column)List[fromPos]).GroupInfo.SwapExpandInfo(((C1Column)List[toPos]).GroupInfo);
        }

        private void ReorderGrouping() {
            int gh = 0;
            foreach (C1Column gCol in List) {
                // Positions are renumbered densely. For example, removing index 0 of three groups
                // leaves the others at 0 and 1.
                gCol.GroupPos = gh;
                ++gh;
            }
        }
    }
}
