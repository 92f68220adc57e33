''' <summary>
''' A user of the main application, read from the User table.
''' </summary>
Public Class User
    Public ID As Integer
    Public IdUser As Integer
    Public Loginname As String
    Public Surname As String
    Public Firstname As String

    Public Sub New(ByVal id As Integer)
        Dim ds As DataSet = rentelin.Framework.Data.DataService.ExecuteDataSet("omGetUser", id)
        If ds.Tables(0).Rows.Count = 0 Then Throw New ArgumentException("Unknown user " & id)
        Dim row As DataRow = ds.Tables(0).Rows(0)
        Me.ID = CInt(row("IdUser"))
        Me.IdUser = Me.ID
        Me.Loginname = row("Loginname").ToString
        Me.Surname = row("Surname").ToString
        Me.Firstname = row("Firstname").ToString
    End Sub

    ''' <summary>Whether the UserRight table grants this user the right.</summary>
    Public Function HasRight(ByVal enmRight As e_UserRight) As Boolean
        Return CInt(rentelin.Framework.Data.DataService.ExecuteScalar("omUserHasRight", Me.ID, enmRight.ToString)) > 0
    End Function
End Class

''' <summary>The rights a user can be granted (rows of the UserRight table, by name).</summary>
Public Enum e_UserRight
    AddressEditing
    AddressDeleting
    e_serviceadd
    e_servicedel
    e_servicemod
    StockAdjustment
End Enum
