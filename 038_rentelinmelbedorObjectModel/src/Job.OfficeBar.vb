Partial Public Class Job
    Public ID As Integer
    Public IdJob As Integer
    Public Number As String
    Public Caption As String

    ''' <summary>
    ''' An unknown id throws ArgumentException; ID and IdJob both get the given id, not a column
    ''' value.
    ''' </summary>
    Public Sub New(ByVal id As Integer)
        Dim ds As DataSet = rentelin.Framework.Data.DataService.ExecuteDataSet("omGetJob", id)
        If ds.Tables(0).Rows.Count = 0 Then Throw New ArgumentException("Unknown job " & id)
        Me.ID = id
        Me.IdJob = id
        Me.Number = ds.Tables(0).Rows(0)("Number").ToString
        Me.Caption = ds.Tables(0).Rows(0)("Caption").ToString
    End Sub
End Class

Public Class Jobs
    Inherits List(Of Job)

    ''' <summary>
    ''' One omGetJob query per id, in the array's order; the first unknown id throws and ends the
    ''' loop.
    ''' </summary>
    Public Sub New(ByVal ids() As Integer)
        For Each id As Integer In ids
            Me.Add(New Job(id))
        Next
    End Sub
End Class

Partial Public Class Project
    Public ID As Integer
    Public IdProject As Integer
    Public Number As String
    Public Caption As String

    ''' <summary>
    ''' Same pattern as Job: reads omGetProject's first row, throws ArgumentException for an unknown
    ''' id, and sets ID and IdProject both to the given id.
    ''' </summary>
    Public Sub New(ByVal id As Integer)
        Dim ds As DataSet = rentelin.Framework.Data.DataService.ExecuteDataSet("omGetProject", id)
        If ds.Tables(0).Rows.Count = 0 Then Throw New ArgumentException("Unknown project " & id)
        Me.ID = id
        Me.IdProject = id
        Me.Number = ds.Tables(0).Rows(0)("Number").ToString
        Me.Caption = ds.Tables(0).Rows(0)("Caption").ToString
    End Sub
End Class

Public Class Projects
    Inherits List(Of Project)

    ''' <summary>
    ''' One query per id; an unknown id throws out of this constructor.
    ''' </summary>
    Public Sub New(ByVal ids() As Integer)
        For Each id As Integer In ids
            Me.Add(New Project(id))
        Next
    End Sub
End Class
