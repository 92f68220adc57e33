namespace C1.Web.C1WebGrid
{
	/// <summary>
	/// This event is for detailing while selection changing.
	/// </summary>
	public class C1SelectedIndexChangingEventArgs : C1CancelCommandEventArgs
    {
        #region NotDocumented
        private int newSelectedIndex = -1;

		/// <summary>
		/// This member initialzies the C1SelectedIndexChangingEventArgs.
		/// </summary>
		/// <param name="e"></param>
		public C1SelectedIndexChangingEventArgs(C1CommandEventArgs e) : base(e)
		{
		}

		/// <summary>
		/// This member initialzies the C1SelectedIndexChangingEventArgs
		/// The caller is <see cref="C1WebGrid"/>.
		/// </summary>
		public C1SelectedIndexChangingEventArgs(C1GridItem item, object commandSource, System.Web.UI.WebControls.CommandEventArgs originalArgs) : base(item, commandSource, originalArgs)
		{
		}
		
		/// <summary>
		/// Gets or sets the index value that is going to be selected.
		/// </summary>
		public int NewSelectedIndex
		{
			get
			{
				return newSelectedIndex;
			}
			set
			{
				newSelectedIndex = value;
			}
		}
         #endregion
    }
}
