using System;

namespace C1.Web.C1WebGrid {
    /// <summary>
    /// Gets the event raised by the <see cref="C1WebGrid.GroupColMoved"/> event
    /// consisting of member fields <see cref="Column"/>, <see cref="DestIndex"/>
    /// and <see cref="GroupMove"/>.
    /// </summary>
    public class C1GroupColMovedEventArgs : EventArgs {
        /// <summary>
        /// Gets a <see cref="C1BaseColumn"/> reference to the group column which was moved.
        /// </summary>
        public readonly C1Column Column;

        /// <summary>
        /// Gets the zero-based destination index in the <see cref="C1WebGrid.Groups"/>
        /// collection.
        /// </summary>
        public readonly int DestIndex;

        /// <summary>
        /// Gets the direction to move the group column.
        /// </summary>
        public readonly GroupMoveEnum GroupMove;

        /// <summary>
        /// Creates an instance of this class.
        /// </summary>
        /// <param name="col">Group column be moved.</param>
        /// <param name="dst">Destination index for insertion.</param>
        /// <param name="pos">Direction to move group column.</param>
        public C1GroupColMovedEventArgs(C1Column col, int dst, GroupMoveEnum pos) {
            // DestIndex is a position in the Groups collection, not in the column collection.
            this.Column = col;
            this.DestIndex = dst;
            this.GroupMove = pos;
        }
    }
}
