using System.Web.UI;
using System.Web.UI.WebControls;

namespace C1.Web.C1WebGrid {
    /// <summary>
    /// Provides additional data for a command event.
    /// </summary>
    public class C1CancelCommandEventArgs : C1CommandEventArgs {
        /// <summary>
        /// False by default; a handler sets it to true to stop the operation.
        /// </summary>
        private bool mCancel;

        /// <summary>
        /// Initializes a new instance of the <see cref="C1CancelCommandEventArgs"/> class using details of the command event.
        /// </summary>
        /// <param name="e">A <see cref="T:C1.Web.C1WebGrid.C1CommandEventArgs"/> that provides details of the command event.</param>
        public C1CancelCommandEventArgs(C1CommandEventArgs e)
            : base(e.Item, e.CommandSource, e) {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="C1CancelCommandEventArgs"/> class using the supplied
        /// <see cref="C1GridItem"/> object, the source control, and details of the command event.
        /// </summary>
        /// <param name="item">A <see cref="C1GridItem"/> that the <see cref="C1GridItem.ItemType"/> property is set to.</param>
        /// <param name="commandSource">The source of the command event.</param>
        /// <param name="originalArgs">A <see cref="T:System.Web.UI.WebControls.CommandEventArgs"/> that provides details of the command event.</param>
        public C1CancelCommandEventArgs(C1GridItem item, object commandSource, CommandEventArgs originalArgs)
            : base(item, commandSource, originalArgs) {
        }

        /// <summary>
        /// Gets or sets whether the operation should be canceled.
        /// </summary>
        public bool Cancel {
            get { return mCancel; }
            set { mCancel = value; }
        }
    }
}
