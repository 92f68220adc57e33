''' <summary>
''' A workflow step's question to one user, handed to an IVoteDialog (rentelin.melbedor.Interfaces).
''' </summary>
Public Class WorkflowUserInteractionUser
End Class
