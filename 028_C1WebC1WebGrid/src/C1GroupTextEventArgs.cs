/*
 * Carries the values for one grouped row of the grid to an event handler. These are the column
 * being grouped, the column that started the grouping, the row's item type, the value grouped on,
 * the first and last item indexes of the group, and a text. All of them are set by the internal
 * constructor, so only code in the same assembly creates these arguments. Text is the one property
 * with a setter, so it is the value a handler can replace.
 */
namespace C1.Web.C1WebGrid
{
    using C1.Util.Localization;
    using System;

    public class C1GroupTextEventArgs : EventArgs
    {
        private C1ListItemType itemType;
        private string groupText;
        /// <summary>
        /// Starts as the text given to the constructor and holds whatever the last handler assigned
        /// to Text.
        /// </summary>
        private string text;
        /// <summary>
        /// StartItemIndex and EndItemIndex only return the constructor arguments; no order between
        /// the two is checked here.
        /// </summary>
        private int startItemIndex;
        private int endItemIndex;
        private C1.Web.C1WebGrid.C1Column column;
        private C1.Web.C1WebGrid.C1Column groupColumn;

        internal C1GroupTextEventArgs(C1.Web.C1WebGrid.C1Column column, C1.Web.C1WebGrid.C1Column groupColumn, C1ListItemType itemType, string groupText, string text, int startItemIndex, int endItemIndex)
        {
            this.column = column;
            this.groupColumn = groupColumn;
            this.itemType = itemType;
            this.groupText = groupText;
            this.text = text;
            this.startItemIndex = startItemIndex;
            this.endItemIndex = endItemIndex;
        }

        [LocalizedDescription("Custom text for the grouped row.")]
        public string Text
        {
            get
            {
                return this.text;
            }
            set
            {
                this.text = value;
            }
        }

        [LocalizedDescription("Value that the data is being grouped on.")]
        public string GroupText
        {
            get
            {
                return this.groupText;
            }
        }

        [LocalizedDescription("Column that is being grouped.")]
        public C1.Web.C1WebGrid.C1Column Col
        {
            get
            {
                return this.column;
            }
        }

        [LocalizedDescription("Column initiated grouping.")]
        public C1.Web.C1WebGrid.C1Column GroupCol
        {
            get
            {
                return this.groupColumn;
            }
        }

        [LocalizedDescription("Type of item being grouped.")]
        public C1ListItemType ItemType
        {
            get
            {
                return this.itemType;
            }
        }

        [LocalizedDescription("First item index that is being grouped.")]
        public int StartItemIndex
        {
            get
            {
                return this.startItemIndex;
            }
        }

        [LocalizedDescription("Last item index that is being grouped.")]
        public int EndItemIndex
        {
            get
            {
                return this.endItemIndex;
            }
        }
    }
}
