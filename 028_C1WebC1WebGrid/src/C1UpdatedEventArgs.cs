/*
 * Reports the result of a grid update to handlers. It carries the affected row count, any
 * exception, and the keys with the new and old values. It also has two flags a handler can set,
 * ExceptionHandled and KeepInEditMode, which start false and are the only writable members.
 */
namespace C1.Web.C1WebGrid
{
    using System;
    using System.Collections.Specialized;

    public class C1UpdatedEventArgs : EventArgs
    {
        /// <summary>
        /// The -1 initializer is replaced by whatever value the constructor receives.
        /// </summary>
        private int affectedRows = -1;
        private bool exceptionHandled;
        private bool keepInEditMode;
        private IOrderedDictionary keys;
        private IOrderedDictionary newValues;
        private IOrderedDictionary oldValues;
        private Exception exception;

        public C1UpdatedEventArgs(int affected, Exception excpt, IOrderedDictionary keys, IOrderedDictionary newValues, IOrderedDictionary oldValues)
        {
            this.affectedRows = affected;
            this.exception = excpt;
            this.keys = keys;
            this.newValues = newValues;
            this.oldValues = oldValues;
        }

        public int AffectedRows
        {
            get
            {
                return this.affectedRows;
            }
        }

        public Exception Exception
        {
            get
            {
                return this.exception;
            }
        }

        public bool ExceptionHandled
        {
            get
            {
                return this.exceptionHandled;
            }
            set
            {
                this.exceptionHandled = value;
            }
        }

        /// <summary>
        /// When null was passed to the constructor, each dictionary getter creates an empty
        /// OrderedDictionary on first access and keeps it. These getters therefore never return
        /// null, and later calls see the same instance.
        /// </summary>
        public IOrderedDictionary Keys
        {
            get
            {
                if (this.keys == null)
                {
                    this.keys = new OrderedDictionary();
                }
                return this.keys;
            }
        }

        public bool KeepInEditMode
        {
            get
            {
                return this.keepInEditMode;
            }
            set
            {
                this.keepInEditMode = value;
            }
        }

        public IOrderedDictionary NewValues
        {
            get
            {
                if (this.newValues == null)
                {
                    this.newValues = new OrderedDictionary();
                }
                return this.newValues;
            }
        }

        public IOrderedDictionary OldValues
        {
            get
            {
                if (this.oldValues == null)
                {
                    this.oldValues = new OrderedDictionary();
                }
                return this.oldValues;
            }
        }
    }
}
