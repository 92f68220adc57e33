using System.ComponentModel;

namespace C1.Web.C1WebGrid
{
	/// <summary>
	/// This event is for sorting.
	/// </summary>
	public class C1SortingCommandEventArgs : CancelEventArgs
	{
        #region NotDocumented
        private readonly object commandSource;
		private readonly string sortExpression;
		private readonly C1Column column;

		/// <summary>
		/// This member is an implementation of System.EventArgs.SortingCommandEventArgs.
		/// </summary>
		/// <param name="commandSource">The object of the source that triggered the event.</param>
		/// <param name="wce">An if the type('C1CommandEventArgs') that contains event data.</param>
		/// <param name="col">info of the current column</param>
		public C1SortingCommandEventArgs(object commandSource, C1CommandEventArgs wce, C1Column col)
		{
			this.commandSource = commandSource;
			// The command argument must be a string, or the cast throws.
			this.sortExpression = (string)wce.CommandArgument;
			this.column = col;
		}

		internal C1SortingCommandEventArgs(object commandSource, string sortExpression, C1Column col)
		{
			this.commandSource = commandSource;
			this.sortExpression = sortExpression;
			this.column = col;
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
		/// Gets the sort expression.
		/// </summary>
		public string SortExpression
		{
			get
			{
				return sortExpression;
			}
		}

		/// <summary>
		/// Gets the column which was clicked
		/// </summary>
		public C1Column Column
		{
			get
			{
				return column;
			}
		}
         #endregion
	}
}
