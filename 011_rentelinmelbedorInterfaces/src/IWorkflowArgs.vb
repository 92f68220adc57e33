''' <summary>
''' Carries workflow instance, table, object and user ids, a data connection string and untyped
''' extra data.
''' </summary>
Public Interface IWorkflowArgs

    Property InternalWorkflowInstanceId As Integer
    Property IdTable As Integer
    Property IdObject As Integer
    Property IdUser As Integer
    Property DataConnectionString As String
    Property Misc As Object

End Interface
