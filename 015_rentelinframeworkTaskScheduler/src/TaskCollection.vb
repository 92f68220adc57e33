Partial Public NotInheritable Class TaskCollection
	''' <summary>
	''' Sets CLSID_Task and IID_ITask once, before the class is first used.
	''' </summary>
	Shared Sub New()
		CLSID_Task = New Guid("148BD520-A2AB-11CE-B11F-00AA00530503")
		IID_ITask = New Guid("148BD524-A2AB-11CE-B11F-00AA00530503")
	End Sub
End Class
