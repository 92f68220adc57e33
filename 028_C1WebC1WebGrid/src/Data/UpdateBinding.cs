/*
 * Ties control properties of an edit template to data fields and carries them through ASP.NET view
 * state. UpdateBindingCollection saves each binding as a Pair of its two strings, or null when it
 * is empty. LoadViewState rebuilds the list from those pairs through NewBinding and replaces what
 * it held. CopyFrom clears the collection and adds a new copy of each binding, so the two
 * collections share no UpdateBinding objects.
 */
using System.Collections;
using System.Web.UI;

namespace C1.Web.C1WebGrid.Data
{
    /// <summary>
    /// Maps a control property of an edit template, written "controlId.Property", to a data field.
    /// </summary>
    public class UpdateBinding
    {
        /// <summary>
        /// Both names start empty and the setters turn null into empty, so ToString and
        /// SaveViewState never see a null name.
        /// </summary>
        private string _controlProperty = string.Empty;
        private string _updateField = string.Empty;

        public UpdateBinding()
        {
        }

        /// <summary>
        /// Used by CopyFrom; the two strings are copied, so changing a property on the copy does
        /// not change the source binding.
        /// </summary>
        internal UpdateBinding(UpdateBinding binding)
        {
            _controlProperty = binding.ControlProperty;
            _updateField = binding.UpdateField;
        }

        public string ControlProperty
        {
            get { return _controlProperty; }
            set { _controlProperty = value ?? string.Empty; }
        }

        public string UpdateField
        {
            get { return _updateField; }
            set { _updateField = value ?? string.Empty; }
        }

        public override string ToString()
        {
            return _controlProperty + " -> " + _updateField;
        }
    }

    /// <summary>
    /// The bindings of a template column; view state holds each as a Pair of its two names.
    /// </summary>
    public class UpdateBindingCollection : CollectionBase, IStateManager
    {
        /// <summary>
        /// Set by TrackViewState and only read back through IsTrackingViewState; no other member of
        /// the collection checks it.
        /// </summary>
        private bool _tracking;

        public UpdateBinding this[int index]
        {
            get { return (UpdateBinding)List[index]; }
            set { List[index] = value; }
        }

        public void Add(UpdateBinding binding)
        {
            List.Add(binding);
        }

        public void Insert(int index, UpdateBinding binding)
        {
            List.Insert(index, binding);
        }

        public int IndexOf(UpdateBinding binding)
        {
            return List.IndexOf(binding);
        }

        protected internal virtual void CopyFrom(UpdateBindingCollection other)
        {
            Clear();
            foreach (UpdateBinding binding in other)
            {
                Add(new UpdateBinding(binding));
            }
        }

        protected internal virtual UpdateBinding NewBinding()
        {
            return new UpdateBinding();
        }

        bool IStateManager.IsTrackingViewState
        {
            get { return _tracking; }
        }

        /// <summary>
        /// A null state keeps the current bindings. Otherwise the list is cleared and each Pair is
        /// read as (ControlProperty, UpdateField), the order SaveViewState writes, so a save and
        /// load round trip keeps both names and the order of the bindings.
        /// </summary>
        void IStateManager.LoadViewState(object state)
        {
            if (state != null)
            {
                Clear();
                foreach (Pair pair in (object[])state)
                {
                    UpdateBinding binding = NewBinding();
                    binding.ControlProperty = (string)pair.First;
                    binding.UpdateField = (string)pair.Second;
                    List.Add(binding);
                }
            }
        }

        /// <summary>
        /// Example: the bindings "txtName.Text -&gt; Name" and "chkActive.Checked -&gt; Active"
        /// save as an object[2] of two Pairs. An empty collection saves null, which LoadViewState
        /// then skips.
        /// </summary>
        object IStateManager.SaveViewState()
        {
            if (Count == 0)
            {
                return null;
            }
            object[] state = new object[Count];
            for (int i = 0; i < Count; i++)
            {
                state[i] = new Pair(this[i].ControlProperty, this[i].UpdateField);
            }
            return state;
        }

        void IStateManager.TrackViewState()
        {
            _tracking = true;
        }
    }
}
