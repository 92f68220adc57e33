''' <summary>
''' Shows a form for a workflow user interaction and returns its DialogResult.
''' </summary>
Public Interface IVoteDialog

    Function ShowFormDialog(ByVal UserInteraction As rentelin.melbedor.ObjectModel.WorkflowUserInteractionUser) As System.Windows.Forms.DialogResult

End Interface
