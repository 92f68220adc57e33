''' <summary>
''' An address of the main application's object model, read from the Address table.
''' </summary>
Partial Public Class Address
    Public IdAddress As Integer
    Public Debtornumber As String
    Public Company As String
    Public FirstName As String
    Public Surname As String
    Public PhoneCompany As String
    Public PhoneMobile As String
    Public Fax As String
    Public EMail As String
    Public WWWAdress As String
    ''' <summary>
    ''' 0 stands for no payment condition: NULL in the column gives 0, and
    ''' PaymentConditionByIdPaymentCondition checks for 0.
    ''' </summary>
    Public IdPaymentCondition As Integer

    Public Sub New(ByVal id As Integer)
        ' An unknown id throws ArgumentException; for example, id 42 with no row gives the message
        ' "Unknown address 42".
        Dim ds As DataSet = rentelin.Framework.Data.DataService.ExecuteDataSet("omGetAddress", id)
        If ds.Tables(0).Rows.Count = 0 Then Throw New ArgumentException("Unknown address " & id)
        Dim row As DataRow = ds.Tables(0).Rows(0)
        Me.IdAddress = id
        Me.Debtornumber = row("Debtornumber").ToString
        Me.Company = row("Company").ToString
        Me.FirstName = row("Firstname").ToString
        Me.Surname = row("Surname").ToString
        Me.PhoneCompany = row("PhoneCompany").ToString
        Me.PhoneMobile = row("PhoneMobile").ToString
        Me.Fax = row("Fax").ToString
        Me.EMail = row("EMail").ToString
        Me.WWWAdress = row("WWWAdress").ToString
        If Not row("IdPaymentCondition") Is DBNull.Value Then Me.IdPaymentCondition = CInt(row("IdPaymentCondition"))
        ' This runs last so the other parts read their columns from the same row; where no part
        ' implements the partial OnRead, the call does nothing.
        OnRead(row)
    End Sub

    ''' <summary>Reads the further columns that other parts' files add.</summary>
    Partial Private Sub OnRead(ByVal row As DataRow)
    End Sub

    ''' <summary>The address's payment condition, Nothing when it has none.</summary>
    Public ReadOnly Property PaymentConditionByIdPaymentCondition() As PaymentCondition
        Get
            ' Skips the query for 0; otherwise each read queries again and returns a new
            ' PaymentCondition, or Nothing when no row comes back.
            If Me.IdPaymentCondition = 0 Then Return Nothing
            Dim ds As DataSet = rentelin.Framework.Data.DataService.ExecuteDataSet("omGetPaymentCondition", Me.IdPaymentCondition)
            If ds.Tables(0).Rows.Count = 0 Then Return Nothing
            Return New PaymentCondition(ds.Tables(0).Rows(0))
        End Get
    End Property
End Class

''' <summary>
''' A payment condition (terms) of the main application's object model: discount within FirstDays,
''' payment due within NextDays.
''' </summary>
Public Class PaymentCondition
    Public IdPaymentCondition As Integer
    Public Caption As String
    Public FirstDays As Integer
    Public FirstPercent As Decimal
    Public NextDays As Integer
    Public NextPercent As Decimal

    Friend Sub New(ByVal row As DataRow)
        ' The id and caption are required, and a NULL id would make CInt throw; NULL day and
        ' percent columns stay 0, so a condition with only NextDays 30 has FirstDays 0 and
        ' FirstPercent 0.
        Me.IdPaymentCondition = CInt(row("IdPaymentCondition"))
        Me.Caption = row("Caption").ToString
        If Not row("FirstDays") Is DBNull.Value Then Me.FirstDays = CInt(row("FirstDays"))
        If Not row("FirstPercent") Is DBNull.Value Then Me.FirstPercent = CDec(row("FirstPercent"))
        If Not row("NextDays") Is DBNull.Value Then Me.NextDays = CInt(row("NextDays"))
        If Not row("NextPercent") Is DBNull.Value Then Me.NextPercent = CDec(row("NextPercent"))
    End Sub
End Class
