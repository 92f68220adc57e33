using System;
using System.ComponentModel;
using System.Web.UI.WebControls;

namespace C1.Web.C1WebGrid
{
	/// <summary>
	/// This is event args for page changing.
	/// </summary>
	public class C1PageChangingEventArgs :  CancelEventArgs
	{
        #region NotDocumented
        private readonly object commandSource;
		private int newPageIndex;

		/// <summary>
		/// This member is an implementation of System.EventArgs.PageChangingEventArgs.
		/// </summary>
		/// <param name="commandSource">The source of the event.</param>
		/// <param name="newPageIndex">The index of the page that is going to be displayed next.</param>
		public C1PageChangingEventArgs(object commandSource, int newPageIndex)
		{
			this.commandSource = commandSource;
			this.newPageIndex = newPageIndex;
		}

		/// <summary>
		/// Gets the source of the event.
		/// </summary>
		public object CommandSource
		{
			get
			{
				return commandSource;
			}
		}

		/// <summary>
		/// Gets or sets the index of the page that is going to be displayed 
		/// next.
		/// </summary>
		public int NewPageIndex
		{
			get
			{
				return newPageIndex;
			}
			set
			{
				newPageIndex = value;
			}
		}
         #endregion
	}
}
