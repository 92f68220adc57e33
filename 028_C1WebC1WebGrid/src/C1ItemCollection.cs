using System;
using System.Collections;
using System.Web.UI.WebControls;

namespace C1.Web.C1WebGrid
{
	/// <summary>
	/// Implements the ICollection interface for a colletion of C1GridItem objects.
	/// </summary>
	public class C1ItemCollection : ICollection
	{
		private ArrayList items = new ArrayList();

		/// <summary>
		/// This member is an implementation of the System.Collections.IEnumerator.Item.
		/// </summary>
		public C1GridItem this[int index]
		{
			get
			{
				// The cast throws if a non-row was stored through the setter path.
				return ((C1GridItem)items[index]);
			}
			set
			{
				// Replaces an existing slot; the index must already be inside the list.
				items[index] = value;
			}
		}
		
		/// <summary>
		/// Copies the elements of the System.Web.UI.ControlCollection to an System.Array, 
		/// starting at a particular System.Array index.
		/// </summary>
		/// <param name="array">The one-dimensional System.Array that is the destination of the 
		/// elements copied from System.Web.UI.ControlCollection. The System.Array must have 
		/// zero-based indexing.</param>
		/// <param name="index">The zero-based index in array at which copying begins.</param>
		public void CopyTo(Array array, int index)
		{
			items.CopyTo(array, index);
		}

		/// <summary>
		/// This member is an implementation of System.Collections.ICollection.Count.
		/// </summary>
		public Int32 Count
		{
			get
			{
				return items.Count;
			}
		}
		
		/// <summary>
		/// Gets a value indicating whether access to the System.Web.UI.ControlCollection is synchronized(thread-safe).
		/// </summary>
		/// <returns></returns>
		public Boolean IsSynchronized
		{
			get
			{
				// Reports the inner ArrayList's flag; adding and clearing take no lock.
				return items.IsSynchronized;
			}
		}

		/// <summary>
		/// Gets an object that can be used to synchronize<BR/> 
		/// access to the System.Web.UI.ControlCollection.
		/// </summary>
		/// <returns></returns>
		public Object SyncRoot
		{
			get
			{
				return items.SyncRoot;
			}
		}

		/// <summary>
		/// This member is an implementation of System.Collections.IEnumerator.GetEnumerator.
		/// </summary>
		/// <returns></returns>
		public IEnumerator GetEnumerator()
		{
			return items.GetEnumerator();
		}

		internal void Add(C1GridItem item)
		{
			items.Add(item);
		}

		internal void Clear()
		{
			items.Clear();
		}
	}
}
