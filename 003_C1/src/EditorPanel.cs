using System.Windows.Forms;

/// <summary>
/// Property builder page of the editor; it is bound to the dialog and has no settings of its own
/// to write back.
/// </summary>
internal class EditorPanel : UserControl, ICommandHandler
{
	private PropertyBuilderDialog dialog;

	void ICommandHandler.Execute(PropertyBuilderDialog dialog)
	{
		this.dialog = dialog;
	}

	void ICommandHandler.Execute()
	{
	}
}
