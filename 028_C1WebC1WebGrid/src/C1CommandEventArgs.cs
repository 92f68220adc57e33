using System.Web.UI;
using System.Web.UI.WebControls;

namespace C1.Web.C1WebGrid
{
  /// <summary>
  /// Provides arguments for events raised in response to an end-user
  /// interacting with a button in the DataGrid control.
  /// </summary>
  public class C1CommandEventArgs : CommandEventArgs
  {
    private C1GridItem mItem;
    private object mCommandSource;

    /// <summary>
    /// The base constructor takes CommandName and CommandArgument from originalArgs.
    /// </summary>
    public C1CommandEventArgs(C1GridItem item, object commandSource, CommandEventArgs originalArgs)
      : base( originalArgs )
    {
      this.mItem = item;
      this.mCommandSource = commandSource;
    }

    /// <summary>
    /// Gets the <see cref="C1GridItem"/> that contains the command source.
    /// </summary>
    public C1GridItem Item
    {
      get { return mItem; }
    }

    /// <summary>
    /// The source where this event originated.
    /// </summary>
    public object CommandSource
    {
      get { return mCommandSource; }
    }
  }
}
