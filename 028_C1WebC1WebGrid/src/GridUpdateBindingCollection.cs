/*
 * Update-binding collection that holds GridUpdateBinding items; both CopyFrom and NewBinding
 * produce that type.
 */
namespace C1.Web.C1WebGrid
{
    using C1.Web.C1WebGrid.Data;

    public class GridUpdateBindingCollection : UpdateBindingCollection
    {
        public GridUpdateBindingCollection()
        {
        }

        public void Add(GridUpdateBinding binding)
        {
            base.List.Add(binding);
        }

        /// <summary>
        /// Clears this collection first, then adds a new GridUpdateBinding built from each binding
        /// of other, in order.
        /// </summary>
        protected internal override void CopyFrom(UpdateBindingCollection other)
        {
            this.Clear();
            foreach (UpdateBinding binding in other)
            {
                this.Add(new GridUpdateBinding(binding));
            }
        }

        /// <summary>
        /// Gives the base class an empty GridUpdateBinding whenever it needs a new binding.
        /// </summary>
        protected internal override UpdateBinding NewBinding()
        {
            return new GridUpdateBinding();
        }

        public GridUpdateBinding this[int index]
        {
            get
            {
                return (GridUpdateBinding) base.List[index];
            }
            set
            {
                base.List[index] = value;
            }
        }
    }
}
