/*
 * Cancelable command arguments for a grid update, carrying keys, new values and old values
 * alongside the item and command source held by the base class.
 */
namespace C1.Web.C1WebGrid
{
    using System.Collections.Specialized;
    using System.Web.UI;
    using System.Web.UI.WebControls;

    public class C1UpdatingEventArgs : C1CancelCommandEventArgs
    {
        private IOrderedDictionary keys;
        private IOrderedDictionary newValues;
        private IOrderedDictionary oldValues;

        /// <summary>
        /// Takes the item and command source from an existing command event and passes that event
        /// on as the original arguments.
        /// </summary>
        public C1UpdatingEventArgs(C1CommandEventArgs e) : base(e.Item, e.CommandSource, e)
        {
        }

        public C1UpdatingEventArgs(C1GridItem item, object commandSource, CommandEventArgs originalArgs) : base(item, commandSource, originalArgs)
        {
        }

        /// <summary>
        /// The three dictionaries start null; each is created empty on first access and then
        /// reused.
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
