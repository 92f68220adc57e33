namespace C1.Web.C1WebGrid {
    /// <summary>
    /// Gets the cancellable event raised by the <see cref="C1WebGrid.ColMoving"/> event
    /// consisting of member fields <see cref="Column"/> and <see cref="DestIndex"/>.
    /// </summary>
    public class C1ColMovingEventArgs : System.ComponentModel.CancelEventArgs {
        /// <summary>
        /// Gets a <see cref="C1BaseColumn"/> reference to the column being moved.
        /// </summary>
        public readonly C1BaseColumn Column;

        /// <summary>
        /// Gets the zero-based position in the top level of the column collection
        /// where the column is being moved to, or -1 if the column is being
        /// removed and hidden.
        /// </summary>
        public readonly int DestIndex = -1;

        /// <summary>
        /// Creates an instance of this class.
        /// </summary>
        /// <param name="col">Column to be moved.</param>
        /// <param name="dst">Destination index for insertion.</param>
        public C1ColMovingEventArgs(C1BaseColumn col, int dst) {
            // A DestIndex of -1 means the column is being removed and hidden. Setting Cancel stops
            // the move.
            this.Column = col;
            this.DestIndex = dst;
        }
    }
}
