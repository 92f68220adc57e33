''' <summary>
''' Views a single workflow, selected by its GUID, with no return value.
''' </summary>
Public Interface WorkflowIntegration
    Sub ViewWorkflow(ByVal guidWorkflow As System.Guid)
End Interface
