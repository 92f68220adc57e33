using System;
using System.Drawing.Design;
using System.Web;
using System.Web.UI;
using System.Web.UI.Design;
using System.Web.UI.WebControls;

namespace C1.Web.C1WebGrid
{
	/// <summary>
	/// This event is for ItemCreated.
	/// </summary>
	public sealed class C1ItemEventArgs : EventArgs
	{
		private C1GridItem item;
		
		/// <summary>
		/// This member is an implementation of System.EventArgs.ItemEventArgs.
		/// </summary>
		/// <param name="item">The C1GridItem object with which to initialize the new instance.</param>
		public C1ItemEventArgs(C1GridItem item)
		{
			this.item = item;
		}

		/// <summary>
		/// Gets a value that indicates the current item.
		/// </summary>
		public C1GridItem Item
		{
			get
			{
				return item;
			}
		}
	}
}
