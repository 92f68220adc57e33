using System;

namespace C1.Web.C1WebGrid {
    /// <summary>
    /// Gets the event raised by the <see cref="C1WebGrid.ColMoved"/> event
    /// consisting of member fields <see cref="Column"/> and <see cref="DestIndex"/>.
    /// </summary>
    public class C1ColMovedEventArgs : EventArgs {
        /// <summary>
        /// Gets a <see cref="C1BaseColumn"/> reference to the column which was moved.
        /// </summary>
        public readonly C1BaseColumn Column;

        /// <summary>
        /// Gets the zero-based position in the top level of the column collection
        /// where the column was moved to, or -1 if the column was removed
        /// (hidden).
        /// </summary>
        public readonly int DestIndex = -1;

        /// <summary>
        /// Creates an instance of this class.
        /// </summary>
        /// <param name="col">Column being moved.</param>
        /// <param name="dst">New column location.</param>
        public C1ColMovedEventArgs(C1BaseColumn col, int dst) {
            // A DestIndex of -1 means the column was removed and hidden instead of placed.
            this.Column = col;
            this.DestIndex = dst;
        }
    }
}
