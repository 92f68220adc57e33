using System.Collections.Specialized;
using System.Web.UI.WebControls;

namespace C1.Web.C1WebGrid {
    /// <summary>
    /// Provides arguments for the <see cref="C1WebGrid.ItemDeleting"/> event.
    /// </summary>
    public class C1DeletingCommandEventArgs : C1CancelCommandEventArgs {
        /// <summary>
        /// Both dictionaries are created on first access, so Keys and Values never return null.
        /// </summary>
        private IOrderedDictionary mKeys;
        private IOrderedDictionary mValues;

        /// <summary>
        /// Reuses the item, the source and the command name and argument from e.
        /// </summary>
        public C1DeletingCommandEventArgs(C1CommandEventArgs e)
            : base(e.Item, e.CommandSource, e) {
        }

        public C1DeletingCommandEventArgs(C1GridItem item, object commandSource, CommandEventArgs originalArgs)
            : base(item, commandSource, originalArgs) {
        }

        /// <summary>
        /// Provides the key values for the database to delete the appropriate row.
        /// </summary>
        public IOrderedDictionary Keys {
            get {
                if (this.mKeys == null) {
                    this.mKeys = new OrderedDictionary();
                }
                return this.mKeys;
            }
        }

        /// <summary>
        /// Provides the values for the database to update the appropriate row,
        /// as well as the edit grid's control values.
        /// </summary>
        public IOrderedDictionary Values {
            get {
                if (this.mValues == null) {
                    this.mValues = new OrderedDictionary();
                }
                return this.mValues;
            }
        }

    }
}
