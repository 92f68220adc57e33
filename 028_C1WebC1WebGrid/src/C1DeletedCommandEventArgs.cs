using System;
using System.Collections.Specialized;

namespace C1.Web.C1WebGrid {
    /// <summary>
    /// Provides data for the <see cref="C1WebGrid.ItemDeleted"/> event.
    /// </summary>
    public class C1DeletedCommandEventArgs : EventArgs {
        private Exception mExcpt;
        private bool mExcpthandled;
        private IOrderedDictionary mKeys;
        private IOrderedDictionary mValues;
        /// <summary>
        /// Stays -1 unless the constructor supplies a count.
        /// </summary>
        private int mAffectedRows = -1;

        /// <summary>
        /// keys and values may be null; the getters then create and keep an empty dictionary.
        /// </summary>
        public C1DeletedCommandEventArgs(int affected, Exception excpt, IOrderedDictionary keys, IOrderedDictionary values) {
            this.mAffectedRows = affected;
            this.mExcpt = excpt;
            this.mKeys = keys;
            this.mValues = values;
        }

        /// <summary>
        /// Gets the number of rows affected by the deletion.
        /// </summary>
        public int AffectedRows {
            get { return this.mAffectedRows; }
        }

        /// <summary>
        /// Gets the exception thrown, if any.
        /// </summary>
        public Exception Exception {
            get {
                return this.mExcpt;
            }
        }

        /// <summary>
        /// Gets or sets whether the exception thrown, if any,
        /// was handled by this event handler.
        /// </summary>
        public bool ExceptionHandled {
            get { return this.mExcpthandled; }
            set { this.mExcpthandled = value; }
        }

        /// <summary>
        /// The collection of key values used for deleting the database row.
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
        /// The collection of values used for deleting the database row.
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
