' Carries one row read from a database reader (an invoice, a credit note or a payment) and turns
' it into QuickBooks requests through the QBFC interop library. BeginSession sets up a shared
' session manager and a shared request set. AddInvoice, AddBill and AddPayment append their
' requests to that set, the item methods add lines to the request they return, and DoRequest sends
' the whole set and raises on the first failed response. Lookups and the Check methods instead
' build a fresh set with GetNewRequest and send it at once, adding missing customers, vendors,
' accounts and sales tax items. Every QuickBooks call needs BeginSession to have run first, and
' EndSession closes the connection.
Imports System.Data.SqlClient
Imports rentelin.melbedor.InvoiceExport
Imports rentelin.melbedor.Settings
Imports rentelin.Framework.Data
Imports Interop.QBFC5

''' <summary>
''' One instance per row. Which columns the constructor reads depends on RecordType, so each Add
''' method expects a record built with the matching type.
''' </summary>
Public Class QuickbooksRecord

    ''' <summary>
    ''' VAT rate as a percentage: FormattedVatInlcusivePrice divides it by 100, and a zero rate
    ''' selects the "Non" sales tax code instead of "Tax".
    ''' </summary>
    Public VatFactor As Double
    Public Type As RecordType
    Public InvoiceType As InvoiceType
    Public AddressAccount As String
    Public Number As String
    Public CustomNumber As String
    Public InvoiceDate As Date
    ''' <summary>
    ''' Day counts of the payment term. The larger one sets the due date, and together with
    ''' FirstPercent they identify the term in GetTerm, with FirstDays as discount days and NextDays
    ''' as due days.
    ''' </summary>
    Public FirstDays As Integer
    Public NextDays As Integer
    Public Account As Integer
    Private VatCaption As String
    Private Name1 As String
    Private Name2 As String
    Private Street As String
    Private ZipCode As String
    Private City As String
    Private Country As String
    Private State As String
    ''' <summary>
    ''' Name of the QuickBooks term sent as TermsRef. The constructor cuts it the same way
    ''' CheckPaymentCondition cuts its argument, so the two names compare equal.
    ''' </summary>
    Private PaymentCaption As String
    Private SalesMan As String
    Private CountLines As Integer
    Private IdInvoice As Integer
    Private InvoiceSum As Double
    ''' <summary>
    ''' Net amount. For payment rows it holds the Price column negated, so a positive column value
    ''' makes Prefix return "-".
    ''' </summary>
    Private Price As Double
    Private Factor As Double
    Private CommitmentDays As Double
    Private AllowanceFactor As Double
    Private IdInvoicePayment As Integer
    ''' <summary>
    ''' Line amount rounded to two places away from zero; invoice and bill lines send it as Amount.
    ''' </summary>
    Private SumPrice As Double
    ''' <summary>
    ''' Percentages of the term. FormattedRequiredPayment uses the larger one, while GetTerm and
    ''' CheckPaymentCondition compare FirstPercent with a term's discount percent.
    ''' </summary>
    Public FirstPercent As Double
    Public NextPercent As Double
    Private useCustomNumber As Boolean
    Private DocumentNumber As String
    Private AccountName As String
    Public Caption As String
    Private Projectnumber As String
    Private ProjectStart As String
    Private ProjectEnd As String
    Private SalesJobDate As String
    Private SalesJobNumber As String
    Public VatID As String
    ''' <summary>
    ''' Request set that AddInvoice, AddBill and AddPayment append to and DoRequest sends.
    ''' BeginSession creates it, so it is Nothing until then.
    ''' </summary>
    Public Shared requestMsgSet As IMsgSetRequest
    ''' <summary>
    ''' True only after both OpenConnection and BeginSession have succeeded; EndSession sets it back
    ''' to False.
    ''' </summary>
    Public Shared booSessionBegun As Boolean
    ''' <summary>
    ''' Used by every QuickBooks call in the class and assigned in BeginSession.
    ''' </summary>
    Public Shared SessionManager As QBSessionManager = Nothing

    ''' <summary>
    ''' Copies one reader row into fields. Every type reads VatFactor, IdInvoiceType, Price,
    ''' AddressAccount, Number, CustomNumber, InvoiceDate, FirstDays, NextDays, FirstPercent,
    ''' NextPercent, Caption, VatId, VatCaption, SalesMan, IdInvoice, Name1 and PaymentCaption, and
    ''' each type adds more columns below. The VatFactor field is taken from the row's VatFactor
    ''' column.
    ''' </summary>
    Public Sub New(ByVal datareader As IDataReader, ByVal type As RecordType, ByVal vatFactor As Decimal, ByVal useCustomNumber As Boolean)
        Me.VatFactor = CType(datareader("VatFactor"), Decimal)
        Me.Type = type
        InvoiceType = CType(datareader("IdInvoiceType"), InvoiceType)

        ' Invoices and credit notes keep the Price column as it is and also read InvoiceSum and
        ' SumPrice. Payments read only Price and store it negated, so 100 becomes -100.
        If type = RecordType.invoice OrElse type = RecordType.creditnote Then

            If InvoiceType = InvoiceType.Express Then

                InvoiceSum = CType(datareader("InvoiceSum"), Decimal)
                ' Decimal rounding away from zero: a SumPrice of 12.345 becomes 12.35.
                SumPrice = Math.Round(CType(datareader("SumPrice"), Decimal), 2, MidpointRounding.AwayFromZero)

            Else

                InvoiceSum = CType(datareader("InvoiceSum"), Decimal)
                SumPrice = Math.Round(CType(datareader("SumPrice"), Decimal), 2, MidpointRounding.AwayFromZero)

            End If

            Price = CStr(datareader("Price"))

        Else

            Price = CStr(datareader("Price")) * -1

        End If

        Me.AddressAccount = datareader("AddressAccount")
        Me.useCustomNumber = False
        Me.Number = datareader("Number")
        ' A null CustomNumber becomes an empty string, so PONumber can later be set without a null
        ' check.
        If datareader("CustomNumber") Is DBNull.Value Then
            CustomNumber = ""
        Else
            CustomNumber = datareader("CustomNumber")
        End If
        Me.InvoiceDate = CType(datareader("InvoiceDate"), Date)
        Me.FirstDays = datareader("FirstDays")
        Me.NextDays = datareader("NextDays")

        Me.FirstPercent = CType(datareader("FirstPercent"), Decimal)
        Me.NextPercent = CType(datareader("NextPercent"), Decimal)

        ' Invoices and credit notes post to VatAccount and use AccountName as the line's account
        ' override. Payments take CashAccount and leave Account at 0 when that column is null.
        If type = RecordType.invoice OrElse type = RecordType.creditnote Then
            Me.Account = CType(datareader("VatAccount"), Integer)
            Me.AccountName = datareader("AccountName").ToString
        ElseIf type = RecordType.payment Then
            If Not datareader("CashAccount") Is DBNull.Value Then
                Me.Account = CType(datareader("CashAccount"), Integer)
            End If
        End If

        If datareader("Caption") Is DBNull.Value Then
            Me.Caption = ""
        Else
            Me.Caption = CStr(datareader("Caption"))
        End If

        If IsDBNull(datareader("VatId")) Then
            Me.VatID = ""
        Else
            Me.VatID = datareader("VatId")
        End If

        Me.VatCaption = CStr(datareader("VatCaption"))
        If Not datareader("SalesMan") Is DBNull.Value Then
            Me.SalesMan = CStr(datareader("SalesMan"))
        End If
        Me.IdInvoice = CInt(datareader("IdInvoice"))
        Me.Name1 = CStr(datareader("Name1"))
        If Not datareader("PaymentCaption") Is DBNull.Value Then
            ' Captions longer than 30 characters keep their first 31, the same rule
            ' CheckPaymentCondition applies. This keeps the TermsRef name sent by AddInvoice equal
            ' to the name that check looked for.
            If CStr(datareader("PaymentCaption")).Length > 30 Then
                Me.PaymentCaption = CStr(datareader("PaymentCaption")).Substring(0, 31)
            Else
                Me.PaymentCaption = CStr(datareader("PaymentCaption"))
            End If
        End If

        ' Only the invoice rows carry the project and sales job columns (used in the memo).
        If type = RecordType.invoice Then
            Projectnumber = datareader("Projectnumber").ToString

            If datareader("ProjectStart") Is DBNull.Value Then
                ProjectStart = ""
            Else
                ' The dates are kept as short-date text in the current culture and are used only
                ' to build the memo.
                ProjectStart = CDate(datareader("ProjectStart")).ToString("d")
            End If

            If datareader("ProjectEnd") Is DBNull.Value Then
                ProjectEnd = ""
            Else
                ProjectEnd = CDate(datareader("ProjectEnd")).ToString("d")
            End If

            If datareader("SalesJobDate") Is DBNull.Value Then
                SalesJobDate = ""
            Else
                SalesJobDate = CDate(datareader("SalesJobDate")).ToString("d")
            End If

            SalesJobNumber = datareader("SalesJobNumber").ToString
        End If

        ' Only invoice rows carry the address and day/factor columns. AddInvoice reads Name2
        ' through State and also Projectnumber and SalesJobNumber, so it needs a record built as
        ' RecordType.invoice.
        If type = RecordType.invoice Then
            Me.Name2 = CStr(datareader("Name2"))
            Me.Street = CStr(datareader("Street"))
            Me.ZipCode = CStr(datareader("ZipCode"))
            Me.City = CStr(datareader("City"))
            Me.Country = CStr(datareader("Country"))
            Me.State = CStr(datareader("State"))
            CountLines = CInt(CStr(datareader("CountLines")))
            Me.Factor = CStr(datareader("Factor"))
            Me.CommitmentDays = CStr(datareader("CommitmentDays"))
            Me.AllowanceFactor = CStr(datareader("AllowanceFactor"))
        ElseIf type = RecordType.creditnote Then
            Me.Factor = CStr(datareader("Quantity"))
            Try
                DocumentNumber = CStr(datareader("DocumentNumber"))
            Catch ex As Exception
                DocumentNumber = ""
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Sign of Price as "+" or "-"; a zero Price counts as "+".
    ''' </summary>
    Public ReadOnly Property Prefix() As String
        Get
            If Me.Price < 0 Then
                Return "-"
            End If

            Return "+"
        End Get
    End Property

    ''' <summary>
    ''' VAT-inclusive amount in hundredths, without its sign, returned as a string. Example: Price
    ''' -50 with VatFactor 19 gives 50 × 1.19 × 100 = 5950, so "5950". Payments skip the VAT factor:
    ''' Price -100 gives "10000".
    ''' </summary>
    Public ReadOnly Property FormattedVatInlcusivePrice() As String
        Get
            If Me.Type = RecordType.invoice OrElse Me.Type = RecordType.creditnote Then
                Return RoundArithmetic(CDec(Math.Abs(Me.Price) * (1 + (Me.VatFactor / 100)) * 100), 2)
            End If

            Return RoundArithmetic(CDec(Math.Abs(Me.Price) * 100), 2)
        End Get
    End Property

    ''' <summary>
    ''' Example: Price 50 with VatFactor 19 gives 50 × 19 × 100 = 95000. For payments it returns the
    ''' same value as FormattedVatInlcusivePrice.
    ''' </summary>
    Public ReadOnly Property FormattedVatPrice() As String
        Get
            If Me.Type = RecordType.invoice OrElse Me.Type = RecordType.creditnote Then
                Return RoundArithmetic(CDec(Math.Abs(Me.Price) * Me.VatFactor * 100), 2)
            End If

            Return RoundArithmetic(CDec(Math.Abs(Me.Price) * 100), 2)
        End Get
    End Property

    ''' <summary>
    ''' The Decimal input keeps a value like 2.345 exact, so it rounds to 2.35 and not to the
    ''' banker's-rounding result 2.34.
    ''' </summary>
    Public Function RoundArithmetic(ByVal value As Decimal, ByVal DecimalPlaces As Integer) As Double
        Return Math.Round(value, DecimalPlaces, MidpointRounding.AwayFromZero)
    End Function

    ''' <summary>
    ''' The due date is InvoiceDate plus the larger of FirstDays and NextDays; with 10 and 30 it
    ''' lies 30 days after the invoice date. The result is 10 characters: six digits of the due date
    ''' (day, month, two-digit year), then four digits of the invoice date's day and month.
    ''' </summary>
    Public ReadOnly Property FormattedDateValues() As String
        Get
            Dim dueDate As Date

            If Me.FirstDays >= Me.NextDays Then

                dueDate = Me.InvoiceDate.AddDays(Me.FirstDays)

            Else
                dueDate = Me.InvoiceDate.AddDays(Me.NextDays)

            End If

            Return dueDate.ToString("ddMMyy") + Me.InvoiceDate.ToString("ddMM")
        End Get
    End Property

    ''' <summary>
    ''' Uses the same due-date rule as FormattedDateValues, but returns the Date converted to text
    ''' in the current culture. AddInvoice and AddBill convert it back with CDate, which relies on
    ''' the culture not changing in between.
    ''' </summary>
    Public ReadOnly Property GetDueDateValue() As String
        Get
            Dim dueDate As Date

            If Me.FirstDays >= Me.NextDays Then

                dueDate = Me.InvoiceDate.AddDays(Me.FirstDays)

            Else
                dueDate = Me.InvoiceDate.AddDays(Me.NextDays)

            End If

            Return dueDate
        End Get
    End Property

    ''' <summary>
    ''' Applies the larger of FirstPercent and NextPercent to the VAT-inclusive value in hundredths.
    ''' Example: "5950" with percents 2 and 0 gives 5950 × 2 / 100 = 119, so "119".
    ''' </summary>
    Public ReadOnly Property FormattedRequiredPayment() As String
        Get
            Dim paymentFactor As Decimal

            If Me.FirstPercent >= Me.NextPercent Then
                paymentFactor = CDec(Me.FirstPercent)
            Else
                paymentFactor = CDec(Me.NextPercent)
            End If

            Return RoundArithmetic(CDec(Math.Abs(CDbl(Me.FormattedVatInlcusivePrice)) * CDbl(paymentFactor) / 100), 2).ToString
        End Get
    End Property

    ''' <summary>
    ''' Must run before any other QuickBooks call. It opens the connection, begins a session on
    ''' whichever company file QuickBooks has open (omDontCare), and creates the shared request set.
    ''' </summary>
    Public Shared Sub BeginSession()

        booSessionBegun = False
        booSessionBegun = False
        SessionManager = New QBSessionManagerClass()

        ' Any failure to open or begin becomes a ValidationException carrying the original
        ' message, and booSessionBegun stays False.
        Try
            SessionManager.OpenConnection("", "melbedor")
            SessionManager.BeginSession("", ENOpenMode.omDontCare)
        Catch err As Exception
            Throw New ValidationException("Please make shure that quickbooks is running." & System.Environment.NewLine & err.Message)
        End Try

        booSessionBegun = True

        ' Created only after the session begins, because GetNewRequest first asks the host which
        ' qbXML versions it supports.
        requestMsgSet = GetNewRequest()

    End Sub

    ''' <summary>
    ''' Builds a request set at the highest version the host reports, capped at 5.0. The versions
    ''' are compared as strings: "5.0" or "6.0" give 5.0 and "4.0" gives 4.0. "1.1" must match
    ''' exactly, and anything else shows a warning box and falls back to 1.0; this includes the
    ''' empty string that QBFCLatestVersion returns for an empty list.
    ''' </summary>
    Private Shared Function GetNewRequest() As Object
        Dim requestMsgSet As IMsgSetRequest

        Select Case QBFCLatestVersion(SessionManager)
            Case Is >= "5.0"
                requestMsgSet = SessionManager.CreateMsgSetRequest("US", 5, 0)
            Case Is >= "4.0"
                requestMsgSet = SessionManager.CreateMsgSetRequest("US", 4, 0)
            Case Is >= "3.0"
                requestMsgSet = SessionManager.CreateMsgSetRequest("US", 3, 0)
            Case Is >= "2.0"
                requestMsgSet = SessionManager.CreateMsgSetRequest("US", 2, 0)
            Case "1.1"
                requestMsgSet = SessionManager.CreateMsgSetRequest("US", 1, 1)
            Case Else
                MsgBox("You are apparently running QuickBooks 2002 Release 1, " + "we strongly recommend that you use QuickBooks' online " + "update feature to obtain the latest fixes and enhancements", MsgBoxStyle.Exclamation)
                requestMsgSet = SessionManager.CreateMsgSetRequest("US", 1, 0)
        End Select

        ' roeStop makes QuickBooks stop processing the rest of the set after the first error, so
        ' DoRequest sees the failing response and later requests in the set are not carried out.
        requestMsgSet.Attributes.OnError = ENRqOnError.roeStop

        Return requestMsgSet
    End Function

    ''' <summary>
    ''' Returns at once when no session manager was ever created. Errors from ending the session are
    ''' ignored so that closing the connection is still attempted, and errors from closing are
    ''' ignored as well.
    ''' </summary>
    Public Shared Sub EndSession()
        If SessionManager Is Nothing Then
            Return
        End If

        Try
            SessionManager.EndSession()
        Catch
        End Try

        booSessionBegun = False

        Try
            SessionManager.CloseConnection()
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Appends an InvoiceAdd to the shared set without sending it. The caller adds lines with
    ''' AddInvoiceItem on the returned request and sends the set with DoRequest. The customer lookup
    ''' inside sends its own query right away.
    ''' </summary>
    Public Function AddInvoice() As IInvoiceAdd

        Dim invoiceAddRq As IInvoiceAdd = requestMsgSet.AppendInvoiceAddRq()

        Dim customerListID As String = GetCustomerListIdByAccountNumber(AddressAccount)

        ' When no account-number match is found, the customer is referenced by name. Names longer
        ' than 40 characters keep their first 41, the same name CheckCustomer gives new customers.
        If customerListID.Length = 0 Then
            If Name1.Length > 40 Then
                invoiceAddRq.CustomerRef.FullName.SetValue(Name1.Substring(0, 41))
            Else
                invoiceAddRq.CustomerRef.FullName.SetValue(Name1)
            End If
        Else
            invoiceAddRq.CustomerRef.ListID.SetValue(customerListID)
        End If

        If Name1.Length > 40 Then
            invoiceAddRq.BillAddress.Addr1.SetValue(Name1.Substring(0, 41))
        Else
            invoiceAddRq.BillAddress.Addr1.SetValue(Name1)
        End If

        invoiceAddRq.BillAddress.Addr2.SetValue(Name2)
        invoiceAddRq.BillAddress.Addr3.SetValue(Street)
        invoiceAddRq.BillAddress.City.SetValue(City)
        invoiceAddRq.BillAddress.State.SetValue(State)
        invoiceAddRq.BillAddress.PostalCode.SetValue(ZipCode)
        invoiceAddRq.BillAddress.Country.SetValue(Country)

        ' A zero VAT rate selects the "Non" tax code and any other rate selects "Tax";
        ' AddInvoiceItem applies the same rule to each line.
        If VatFactor = 0 Then
            invoiceAddRq.CustomerSalesTaxCodeRef.FullName.SetValue("Non")
        Else
            invoiceAddRq.CustomerSalesTaxCodeRef.FullName.SetValue("Tax")
        End If

        invoiceAddRq.IsPending.SetValue(False)
        invoiceAddRq.DueDate.SetValue(CDate(GetDueDateValue))

        ' Custom number
        invoiceAddRq.PONumber.SetValue(CustomNumber)
        invoiceAddRq.RefNumber.SetValue(Number)

        invoiceAddRq.TxnDate.SetValue(InvoiceDate)
        ' PaymentCaption must name an existing standard term and VatCaption an existing sales tax
        ' item or group. CheckPaymentCondition(String) checks the term, and CheckTax can create a
        ' tax group.
        invoiceAddRq.TermsRef.FullName.SetValue(PaymentCaption)
        invoiceAddRq.ItemSalesTaxRef.FullName.SetValue(VatCaption)

        ' The memo prefers the project number with its start and end dates. Without a project
        ' number it uses the sales job number and date, and with neither no memo is set.
        If Projectnumber.Length > 0 Then
            invoiceAddRq.Memo.SetValue(Projectnumber + " " + ProjectStart + " - " + ProjectEnd)
        Else
            If SalesJobNumber.Length > 0 Then
                invoiceAddRq.Memo.SetValue(SalesJobNumber + " " + SalesJobDate)
            End If
        End If

        Return invoiceAddRq

    End Function

    ''' <summary>
    ''' Returns the ListID of the first customer whose AccountNumber equals the given text exactly.
    ''' It returns "" when the text is empty, nothing matches, or the ListID can't be read. The
    ''' query has no filter, so each call fetches every customer, and it goes out in its own set,
    ''' apart from the shared one.
    ''' </summary>
    Private Function GetCustomerListIdByAccountNumber(ByVal strAccountNumber As String) As String

        If strAccountNumber.Length = 0 Then
            Return ""
        End If

        Dim customerListId As String

        Dim requestMsgSet As IMsgSetRequest = GetNewRequest()
        requestMsgSet.AppendCustomerQueryRq()
        Dim responseMsgSet As IMsgSetResponse = SessionManager.DoRequests(requestMsgSet)
        ' Only the first response is read because this set holds a single query. Detail is Nothing
        ' when QuickBooks returns no customers.
        Dim response As IResponse = responseMsgSet.ResponseList.GetAt(0)
        Dim customerRetList As ICustomerRetList = response.Detail

        If Not customerRetList Is Nothing Then
            For i As Integer = 0 To customerRetList.Count - 1

                If Not customerRetList.GetAt(i).AccountNumber Is Nothing AndAlso _
                    Not customerRetList.GetAt(i).AccountNumber.GetValue Is Nothing AndAlso _
                    customerRetList.GetAt(i).AccountNumber.GetValue.Equals(strAccountNumber) Then

                    Try
                        customerListId = customerRetList.GetAt(i).ListID.GetValue
                    Catch ex As Exception
                        customerListId = ""
                    End Try

                    Return customerListId
                End If
            Next i
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Adds one line to a request returned by AddInvoice. The quantity is Factor × CommitmentDays
    ''' (2 × 15 gives 30), and Amount is SumPrice as read.
    ''' </summary>
    Public Sub AddInvoiceItem(ByVal invoiceAdd As IInvoiceAdd)

        Dim invoiceLineAdd As IInvoiceLineAdd = invoiceAdd.ORInvoiceLineAddList.Append().InvoiceLineAdd

        invoiceLineAdd.Desc.SetValue(Caption)
        invoiceLineAdd.Quantity.SetValue(Factor * CommitmentDays)
        invoiceLineAdd.Amount.SetValue(SumPrice)
        invoiceLineAdd.OverrideItemAccountRef.FullName.SetValue(AccountName)

        If VatFactor = 0 Then
            invoiceLineAdd.SalesTaxCodeRef.FullName.SetValue("Non")
        Else
            invoiceLineAdd.SalesTaxCodeRef.FullName.SetValue("Tax")
        End If

    End Sub

    ''' <summary>
    ''' Appends a BillAdd to the shared set. The vendor is referenced by the ListID from the
    ''' customer account-number lookup, or by Name1 (cut to 41 characters when longer than 40) when
    ''' that lookup finds nothing.
    ''' </summary>
    Public Function AddBill() As IBillAdd
        Dim billAdd As IBillAdd = requestMsgSet.AppendBillAddRq()

        Dim customerListID As String = GetCustomerListIdByAccountNumber(AddressAccount)

        If customerListID.Length = 0 Then
            If Name1.Length > 40 Then
                billAdd.VendorRef.FullName.SetValue(Name1.Substring(0, 41))
            Else
                billAdd.VendorRef.FullName.SetValue(Name1)
            End If
        Else
            billAdd.VendorRef.ListID.SetValue(customerListID)
        End If
        billAdd.DueDate.SetValue(CDate(GetDueDateValue))
        ' RefNumber holds the DocumentNumber read for credit-note rows; GetPurchaseInvoiceCount
        ' searches bills by this same field.
        billAdd.RefNumber.SetValue(DocumentNumber)
        ' The memo holds either CustomNumber or Number, depending on useCustomNumber.
        billAdd.Memo.SetValue(CStr(IIf(useCustomNumber, CustomNumber, Number)))
        billAdd.TxnDate.SetValue(InvoiceDate)
        ' GetTerm returns Nothing when no standard term has these discount days, due days and
        ' percent. CheckPaymentCondition with the same three arguments throws in that case, so it
        ' can be run beforehand.
        billAdd.TermsRef.FullName.SetValue(GetTerm(FirstDays, NextDays, FirstPercent))

        Return billAdd
    End Function

    ''' <summary>
    ''' Bill lines take Factor alone as the quantity and carry no tax code, unlike invoice lines.
    ''' </summary>
    Public Sub AddPurchaseInvoiceItem(ByVal BillAdd As IBillAdd)

        Dim billItemAdd As IItemLineAdd = BillAdd.ORItemLineAddList.Append().ItemLineAdd

        billItemAdd.Desc.SetValue(Caption)
        billItemAdd.Quantity.SetValue(Factor)
        billItemAdd.Amount.SetValue(SumPrice)
        billItemAdd.OverrideItemAccountRef.FullName.SetValue(AccountName)
    End Sub

    ''' <summary>
    ''' Sends at once in its own set. The response is not read, so a rejected add goes unnoticed
    ''' here.
    ''' </summary>
    Public Shared Sub AddAccount(ByVal strNumber As String, ByVal strName As String, ByVal e_Type As Interop.QBFC5.ENAccountType)

        Dim requestMsgSet As IMsgSetRequest = GetNewRequest()
        Dim acountAddRq As IAccountAdd = requestMsgSet.AppendAccountAddRq
        acountAddRq.AccountNumber.SetValue(strNumber)
        acountAddRq.AccountType.SetValue(e_Type)
        acountAddRq.IsActive.SetValue(True)
        acountAddRq.Name.SetValue(strName)

        SessionManager.DoRequests(requestMsgSet)

    End Sub

    ''' <summary>
    ''' Creates a vendor named after the tax with " Vendor" appended, then a sales tax item paying
    ''' to that vendor. Exceptions are swallowed and the response is not read, so a tax that already
    ''' exists does not stop CheckTax's loop.
    ''' </summary>
    Public Shared Sub AddSalesTax(ByVal strName As String, ByVal strDesc As String, ByVal dblRate As Double)
        Try
            AddVendor(strName + " Vendor")
            Dim requestMsgSet As IMsgSetRequest = GetNewRequest()
            Dim salesTaxAddRq As IItemSalesTaxAdd = requestMsgSet.AppendItemSalesTaxAddRq

            salesTaxAddRq.Name.SetValue(strName)
            salesTaxAddRq.IsActive.SetValue(True)
            salesTaxAddRq.ItemDesc.SetValue(strDesc)
            salesTaxAddRq.TaxRate.SetValue(dblRate)
            salesTaxAddRq.TaxVendorRef.FullName.SetValue(strName + " Vendor")

            SessionManager.DoRequests(requestMsgSet)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Creates a group that references each sales tax item named in strTaxx, in array order. Only
    ''' the send is inside the Try.
    ''' </summary>
    Public Shared Sub AddSalesTaxGroup(ByVal strName As String, ByVal strTaxx() As String)
        Dim requestMsgSet As IMsgSetRequest = GetNewRequest()

        Dim salesTaxGroupAddRq As IItemSalesTaxGroupAdd = requestMsgSet.AppendItemSalesTaxGroupAddRq()


        salesTaxGroupAddRq.Name.SetValue(strName)
        salesTaxGroupAddRq.IsActive.SetValue(True)

        Dim ref As IQBBaseRef

        For Each taxName As String In strTaxx
            ref = salesTaxGroupAddRq.ItemSalesTaxRefList.Append()
            ref.FullName.SetValue(taxName)
        Next

        Try
            SessionManager.DoRequests(requestMsgSet)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Adds an active vendor by name; any exception is swallowed.
    ''' </summary>
    Public Shared Sub AddVendor(ByVal strName As String)
        Try
            Dim requestMsgSet As IMsgSetRequest = GetNewRequest()
            Dim vendorAddRq As IVendorAdd = requestMsgSet.AppendVendorAddRq()
            vendorAddRq.Name.SetValue(strName)
            vendorAddRq.IsActive.SetValue(True)

            SessionManager.DoRequests(requestMsgSet)
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Appends a ReceivePayment to the shared set, applied in full to one invoice.
    ''' GetTxnIdFromNumber queries QuickBooks immediately, so the invoice with this record's Number
    ''' must already exist there, not merely be waiting in the shared set.
    ''' </summary>
    Public Sub AddPayment()

        Dim paymentAddRq As IReceivePaymentAdd = requestMsgSet.AppendReceivePaymentAddRq()
        Dim strCustomerListID As String = GetCustomerListIdByAccountNumber(AddressAccount)
        Dim applyAmount As IAppliedToTxnAdd

        ' The deposit account is referenced by the Account number as text, taken from the row's
        ' CashAccount column.
        paymentAddRq.DepositToAccountRef.FullName.SetValue(CStr(Account))

        If strCustomerListID.Length = 0 Then
            If Name1.Length > 40 Then
                paymentAddRq.CustomerRef.FullName.SetValue(Name1.Substring(0, 41))
            Else
                paymentAddRq.CustomerRef.FullName.SetValue(Name1)
            End If
        Else
            paymentAddRq.CustomerRef.ListID.SetValue(strCustomerListID)
        End If

        ' Price here is the payment row's Price column negated in the constructor, and the same
        ' value is used as both the total and the applied amount.
        paymentAddRq.TotalAmount.SetValue(Me.Price)
        paymentAddRq.TxnDate.SetValue(Me.InvoiceDate)

        applyAmount = paymentAddRq.ORApplyPayment.AppliedToTxnAddList.Append()

        applyAmount.PaymentAmount.SetValue(Me.Price)
        applyAmount.TxnID.SetValue(GetTxnIdFromNumber())

    End Sub

    ''' <summary>
    ''' Returns the TxnID of the first invoice whose RefNumber equals Number, using a query sent in
    ''' its own set.
    ''' </summary>
    Private Function GetTxnIdFromNumber() As String
        Dim requestMsgSet As IMsgSetRequest = GetNewRequest()
        Dim invoiceQueryRq As IInvoiceQuery = requestMsgSet.AppendInvoiceQueryRq()
        invoiceQueryRq.ORInvoiceQuery.RefNumberList.Add(Me.Number)

        Dim responseMsgSet As IMsgSetResponse = SessionManager.DoRequests(requestMsgSet)
        Dim response As IResponse = responseMsgSet.ResponseList.GetAt(0)
        Dim invoiceRetList As IInvoiceRetList = response.Detail

        Dim invoiceRet As IInvoiceRet = invoiceRetList.GetAt(0)

        Return invoiceRet.TxnID.GetValue

    End Function

    ''' <summary>
    ''' Counts the QuickBooks invoices whose RefNumber equals strNumber, returning 0 when the
    ''' response carries no list. This lets a caller tell whether an invoice with that number
    ''' already exists.
    ''' </summary>
    Public Shared Function GetInvoiceCount(ByVal strNumber As String) As Integer

        Dim requestMsgSet As IMsgSetRequest = GetNewRequest()
        Dim invoiceQueryRq As IInvoiceQuery = requestMsgSet.AppendInvoiceQueryRq()
        invoiceQueryRq.ORInvoiceQuery.RefNumberList.Add(strNumber)

        Dim responseMsgSet As IMsgSetResponse = SessionManager.DoRequests(requestMsgSet)
        Dim response As IResponse = responseMsgSet.ResponseList.GetAt(0)
        Dim invoiceRetList As IInvoiceRetList = response.Detail

        If invoiceRetList Is Nothing Then
            Return 0
        End If

        Return invoiceRetList.Count

    End Function

    ''' <summary>
    ''' Bill counterpart of GetInvoiceCount: counts the bills whose RefNumber equals strNumber, or
    ''' returns 0 when there is no list.
    ''' </summary>
    Public Shared Function GetPurchaseInvoiceCount(ByVal strNumber As String) As Integer

        Dim requestMsgSet As IMsgSetRequest = GetNewRequest()
        Dim billQueryRq As IBillQuery = requestMsgSet.AppendBillQueryRq()
        billQueryRq.ORBillQuery.RefNumberList.Add(strNumber)

        Dim responseMsgSet As IMsgSetResponse = SessionManager.DoRequests(requestMsgSet)
        Dim response As IResponse = responseMsgSet.ResponseList.GetAt(0)
        Dim billRetList As IBillRetList = response.Detail

        If billRetList Is Nothing Then
            Return 0
        End If

        Return billRetList.Count

    End Function

    ''' <summary>
    ''' Returns False when a standard term with the given name exists and throws ValidationException
    ''' otherwise, so it never returns True. The name is cut the same way as PaymentCaption so the
    ''' comparison matches what AddInvoice sends. Date-driven terms are not considered.
    ''' </summary>
    Public Shared Function CheckPaymentCondition(ByVal strCaption As String) As Boolean
        Dim requestMsgSet As IMsgSetRequest = GetNewRequest()

        requestMsgSet.AppendTermsQueryRq()
        Dim responseMsgSet As IMsgSetResponse = SessionManager.DoRequests(requestMsgSet)
        Dim response As IResponse = responseMsgSet.ResponseList.GetAt(0)
        Dim termsRetList As IORTermsRetList = response.Detail

        If strCaption.Length > 30 Then
            strCaption = strCaption.Substring(0, 31)
        End If

        If Not termsRetList Is Nothing Then
            For i As Integer = 0 To termsRetList.Count - 1
                If Not termsRetList.GetAt(i).StandardTermsRet Is Nothing AndAlso _
                   CStr(termsRetList.GetAt(i).StandardTermsRet.Name.GetValue).Equals(strCaption) Then
                    Return False
                End If
            Next
        End If

        Throw New ValidationException(String.Format("The 'Payment Condition' {0} does not exists in Quickbooks as a 'Term'. Please add the 'Term' manually.", strCaption))

    End Function

    ''' <summary>
    ''' Follows the same pattern as the name overload, but a standard term must match discount
    ''' percent, discount days and due days all at once. Calling it with 10, 30, 2 matches a term
    ''' with a 2 percent discount within 10 days and net 30. Terms without discount fields are
    ''' skipped.
    ''' </summary>
    Public Shared Function CheckPaymentCondition(ByVal FirstDays As Integer, ByVal NextDays As Integer, ByVal FirstPercent As Double) As Boolean
        Dim requestMsgSet As IMsgSetRequest = GetNewRequest()

        requestMsgSet.AppendTermsQueryRq()
        Dim responseMsgSet As IMsgSetResponse = SessionManager.DoRequests(requestMsgSet)
        Dim response As IResponse = responseMsgSet.ResponseList.GetAt(0)
        Dim termsRetList As IORTermsRetList = response.Detail

        If Not termsRetList Is Nothing Then
            For i As Integer = 0 To termsRetList.Count - 1
                If Not termsRetList.GetAt(i).StandardTermsRet Is Nothing AndAlso _
                   Not termsRetList.GetAt(i).StandardTermsRet.DiscountPct Is Nothing AndAlso _
                   Not termsRetList.GetAt(i).StandardTermsRet.StdDiscountDays Is Nothing AndAlso _
                   termsRetList.GetAt(i).StandardTermsRet.DiscountPct.GetValue = FirstPercent AndAlso _
                   termsRetList.GetAt(i).StandardTermsRet.StdDiscountDays.GetValue = FirstDays AndAlso _
                   termsRetList.GetAt(i).StandardTermsRet.StdDueDays.GetValue = NextDays Then
                    Return False
                End If
            Next
        End If

        Throw New ValidationException(String.Format("A 'Payment Condition' with 'Discount Percentage' {0}, 'Discount Days' {1} and 'Net days' {2} does not exists in Quickbooks as a 'Term'. Please add the 'Term' manually.", FirstPercent, FirstDays, NextDays))

    End Function

    ''' <summary>
    ''' Uses the same match as the three-argument CheckPaymentCondition and returns the term's name
    ''' for TermsRef, or Nothing when no term matches.
    ''' </summary>
    Private Function GetTerm(ByVal FirstDays As Integer, ByVal NextDays As Integer, ByVal FirstPercent As Double) As String
        Dim requestMsgSet As IMsgSetRequest = GetNewRequest()

        requestMsgSet.AppendTermsQueryRq()
        Dim responseMsgSet As IMsgSetResponse = SessionManager.DoRequests(requestMsgSet)
        Dim response As IResponse = responseMsgSet.ResponseList.GetAt(0)
        Dim termsRetList As IORTermsRetList = response.Detail

        For i As Integer = 0 To termsRetList.Count - 1
            If Not termsRetList.GetAt(i).StandardTermsRet Is Nothing AndAlso _
               Not termsRetList.GetAt(i).StandardTermsRet.DiscountPct Is Nothing AndAlso _
               Not termsRetList.GetAt(i).StandardTermsRet.StdDiscountDays Is Nothing AndAlso _
               termsRetList.GetAt(i).StandardTermsRet.DiscountPct.GetValue = FirstPercent AndAlso _
               termsRetList.GetAt(i).StandardTermsRet.StdDiscountDays.GetValue = FirstDays AndAlso _
               termsRetList.GetAt(i).StandardTermsRet.StdDueDays.GetValue = NextDays Then
                Return termsRetList.GetAt(i).StandardTermsRet.Name.GetValue
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Looks for accounts of type oType whose name starts with strAccount, and returns False on any
    ''' match. When none matches, accounts receivable are never created and also return False. Any
    ''' other type is added with strAccount as its number and strAccountName as its name, and True
    ''' is returned.
    ''' </summary>
    Public Shared Function CheckAccount(ByVal strAccount As String, ByVal strAccountName As String, ByVal oType As ENAccountType) As Boolean
        Dim requestMsgSet As IMsgSetRequest = GetNewRequest()
        Dim accountQueryRq As IAccountQuery = requestMsgSet.AppendAccountQueryRq()

        accountQueryRq.ORAccountListQuery.AccountListFilter.ORNameFilter.NameFilter.Name.SetValue(strAccount)
        accountQueryRq.ORAccountListQuery.AccountListFilter.AccountTypeList.Add(oType)
        accountQueryRq.ORAccountListQuery.AccountListFilter.ORNameFilter.NameFilter.MatchCriterion.SetValue(ENMatchCriterion.mcStartsWith)


        Dim responseMsgSet As IMsgSetResponse = SessionManager.DoRequests(requestMsgSet)

        Dim response As IResponse = responseMsgSet.ResponseList.GetAt(0)

        Dim accountRetList As IAccountRetList = response.Detail

        If Not accountRetList Is Nothing Then
            Return False
        End If

        If oType = ENAccountType.atAccountsReceivable Then Return False

        AddAccount(strAccount, strAccountName, oType)

        Return True

    End Function

    ''' <summary>
    ''' Makes sure a sales tax group named strTaxGroupName exists. Returns 0 when QuickBooks already
    ''' has it, and -1 when per-item VAT is on and the links for idVatType are only partly positive.
    ''' Otherwise it returns 1 after creating one sales tax item per row read and a group over them.
    ''' </summary>
    Public Shared Function CheckTax(ByVal idVatType As Integer, ByVal strTaxGroupName As String) As Integer
        Dim requestMsgSet As IMsgSetRequest = GetNewRequest()

        requestMsgSet.AppendItemSalesTaxGroupQueryRq()
        Dim responseMsgSet As IMsgSetResponse = SessionManager.DoRequests(requestMsgSet)
        Dim response As IResponse = responseMsgSet.ResponseList.GetAt(0)
        Dim itemSalesTaxGroupRetList As IItemSalesTaxGroupRetList = response.Detail

        If Not itemSalesTaxGroupRetList Is Nothing Then
            For i As Integer = 0 To itemSalesTaxGroupRetList.Count - 1
                If itemSalesTaxGroupRetList.GetAt(i).Name.GetValue.Equals(strTaxGroupName) Then
                    Return 0
                End If
            Next
        End If

        Dim taxdr As SqlDataReader

        Dim noPositiveLink As Boolean
        Dim positiveLinkCount As Integer
        Dim linkCount As Integer

        positiveLinkCount = 0
        linkCount = 0

        ' With VAT per invoice item, the first query returns one row per distinct positive (link,
        ' value) pair for the VAT type. Each row also carries Rows, the total number of
        ' VatArea2VatType links for that type.
        If Session.PrgSet.blnVatOnInvoiceItem Then

            taxdr = CType(DataService.ExecuteReader("SELECT ISNULL((SELECT COUNT(*) FROM VatArea2VatType WHERE IdVatType = " + CStr(idVatType) + "), 0) AS [Rows], " + _
                                                    "VatArea2VatType2InvoiceItemType.Idvatarea2vattype, VatArea2VatType2InvoiceItemType.Value " + _
                                                    "from VatArea2VatType2InvoiceItemType INNER JOIN VatArea2VatType ON VatArea2VatType2InvoiceItemType.idVatArea2VatType = VatArea2VatType.idVatArea2VatType " + _
                                                    "WHERE VatArea2VatType2InvoiceItemType.Value > 0 " + _
                                                    "AND VatArea2VatType.IdVatType = " & idVatType & " " + _
                                                    "GROUP BY VatArea2VatType2InvoiceItemType.Idvatarea2vattype, VatArea2VatType2InvoiceItemType.Value "), SqlDataReader)


            If taxdr.Read Then

                'rowcount exists
                linkCount = CInt(taxdr("Rows"))

                positiveLinkCount = 1
                While taxdr.Read
                    positiveLinkCount += 1
                End While

                ' Example: 3 links with only 2 positive rows gives -1, while 3 and 3 goes on to
                ' the positive-only query. The outer Read already consumed the first row, which is
                ' why the count starts at 1.
                If linkCount <> positiveLinkCount Then
                    taxdr.Close()
                    Return -1
                End If

            Else

                ' When no link has a positive value, every link of the VAT type is used, without
                ' the Value > 0 filter.
                noPositiveLink = True

            End If
            taxdr.Close()

            If noPositiveLink Then

                taxdr = CType(DataService.ExecuteReader("SELECT DISTINCT " + _
                                                        "CASE WHEN VatArea2VatType.Caption IS NOT NULL THEN VatArea2VatType.Caption WHEN Country.Caption IS NOT NULL THEN Country.Caption ELSE VatARea.Caption END AS [TaxName], " + _
                                                        "VatArea2VatType.Value AS [Rate], " + _
                                                        "VatARea.Caption AS [Area] " + _
                                                        " from VatArea2VatType2InvoiceItemType " + _
                                                        "INNER JOIN VatArea2VatType ON VatArea2VatType2InvoiceItemType.idVatArea2VatType = VatArea2VatType.idVatArea2VatType " + _
                                                        "INNER JOIN VatARea ON VatArea2VatType.IdVatARea = VatARea.IdVatARea " + _
                                                        "LEFT OUTER JOIN Country ON VatArea2VatType.IdCountry = Country.IdCountry " + _
                                                        "WHERE VatArea2VatType.IdVatType = " & idVatType & ""), SqlDataReader)

            Else
                taxdr = CType(DataService.ExecuteReader("SELECT DISTINCT " + _
                                                        "CASE WHEN VatArea2VatType.Caption IS NOT NULL THEN VatArea2VatType.Caption WHEN Country.Caption IS NOT NULL THEN Country.Caption ELSE VatARea.Caption END AS [TaxName], " + _
                                                        "VatArea2VatType.Value AS [Rate], " + _
                                                        "VatARea.Caption AS [Area] " + _
                                                        " from VatArea2VatType2InvoiceItemType " + _
                                                        "INNER JOIN VatArea2VatType ON VatArea2VatType2InvoiceItemType.idVatArea2VatType = VatArea2VatType.idVatArea2VatType " + _
                                                        "INNER JOIN VatARea ON VatArea2VatType.IdVatARea = VatARea.IdVatARea " + _
                                                        "LEFT OUTER JOIN Country ON VatArea2VatType.IdCountry = Country.IdCountry " + _
                                                        "WHERE VatArea2VatType2InvoiceItemType.Value > 0 " + _
                                                        "AND VatArea2VatType.IdVatType = " & idVatType & ""), SqlDataReader)

            End If
        Else

            ' Without per-item VAT, every link of the VAT type is used directly. In all three
            ' queries TaxName is the link's caption, else the country's caption, else the area's
            ' caption.
            taxdr = CType(DataService.ExecuteReader("SELECT " + _
                                                        "CASE WHEN VatArea2VatType.Caption IS NOT NULL THEN VatArea2VatType.Caption WHEN Country.Caption IS NOT NULL THEN Country.Caption ELSE VatARea.Caption END AS [TaxName], " + _
                                                        "VatArea2VatType.Value AS [Rate], " + _
                          "VatARea.Caption AS [Area] " + _
                          "from VatArea2VatType " + _
                          "INNER JOIN VatARea ON VatArea2VatType.IdVatARea = VatARea.IdVatARea " + _
                          "LEFT OUTER JOIN Country ON VatArea2VatType.IdCountry = Country.IdCountry " + _
                          "WHERE VatArea2VatType.IdVatType = " & idVatType), SqlDataReader)

        End If

        Dim strTaxx() As String = Nothing

        ' Grows the array by one element per row and creates a sales tax item for each row, with
        ' the area as its description and the link's value as its rate.
        While (taxdr.Read)

            If strTaxx Is Nothing Then
                ReDim strTaxx(0)
            Else
                ReDim Preserve strTaxx(strTaxx.Length)
            End If

            strTaxx(strTaxx.GetUpperBound(0)) = CStr(taxdr("TaxName"))

            AddSalesTax(CStr(taxdr("TaxName")), CStr(taxdr("Area")), CDbl(taxdr("Rate")))
        End While

        taxdr.Close()

        ' The group is built from every TaxName read, whether or not this call managed to create
        ' the matching item.
        AddSalesTaxGroup(strTaxGroupName, strTaxx)

        Return 1

    End Function


    ''' <summary>
    ''' Makes sure a customer exists for the row, looking up customers whose full name is Name1 (cut
    ''' to 41 characters when longer than 40). If one has an AccountNumber equal to AddressAccount,
    ''' it returns False and adds nothing. Otherwise it adds a customer and returns True, without
    ''' reading the add's response.
    ''' </summary>
    Public Shared Function CheckCustomer(ByVal objDataReader As IDataReader) As Boolean
        Dim strName As String

        strName = CStr(objDataReader("Name1"))
        If strName.Length > 40 Then
            strName = strName.Substring(0, 41)
        End If

        Dim requestMsgSet As IMsgSetRequest = GetNewRequest()
        Dim customerQueryRq As ICustomerQuery = requestMsgSet.AppendCustomerQueryRq()
        customerQueryRq.ORCustomerListQuery.FullNameList.Add(strName)

        Dim responseMsgSet As IMsgSetResponse = SessionManager.DoRequests(requestMsgSet)
        Dim response As IResponse = responseMsgSet.ResponseList.GetAt(0)
        Dim customerRetList As ICustomerRetList = response.Detail

        If Not customerRetList Is Nothing Then
            For i As Integer = 0 To customerRetList.Count - 1
                If Not customerRetList.GetAt(i).AccountNumber Is Nothing AndAlso _
                   customerRetList.GetAt(i).AccountNumber.GetValue.Equals(objDataReader("AddressAccount")) Then
                    Return False
                End If
            Next
        End If

        requestMsgSet = GetNewRequest()
        Dim customerAddRq As ICustomerAdd = requestMsgSet.AppendCustomerAddRq()

        customerAddRq.Name.SetValue(strName)

        customerAddRq.AccountNumber.SetValue(CStr(objDataReader("AddressAccount")))

        ' Null optional columns are skipped. Fax, Mobile and Phone longer than 20 characters are
        ' cut to 21, first and last names longer than 24 to 25, and Salutation longer than 14 to
        ' 15.
        If objDataReader("Name1").length > 40 Then
            customerAddRq.CompanyName.SetValue(objDataReader("Name1").ToString.Substring(0, 41))
        Else
            customerAddRq.CompanyName.SetValue(CStr(objDataReader("Name1")))
        End If

        If Not objDataReader("Email") Is DBNull.Value Then
            customerAddRq.Email.SetValue(CStr(objDataReader("Email")))
        End If

        If Not objDataReader("Fax") Is DBNull.Value Then
            If objDataReader("Fax").length > 20 Then
                customerAddRq.Fax.SetValue(objDataReader("Fax").ToString.Substring(0, 21))
            Else
                customerAddRq.Fax.SetValue(CStr(objDataReader("Fax")))
            End If
        End If

        If Not objDataReader("Firstname") Is DBNull.Value Then
            If objDataReader("Firstname").length > 24 Then
                customerAddRq.FirstName.SetValue(objDataReader("Firstname").ToString.Substring(0, 25))
            Else
                customerAddRq.FirstName.SetValue(CStr(objDataReader("Firstname")))
            End If
        End If

        If Not objDataReader("Surname") Is DBNull.Value Then
            If objDataReader("Surname").length > 24 Then
                customerAddRq.LastName.SetValue(objDataReader("Surname").ToString.Substring(0, 25))
            Else
                customerAddRq.LastName.SetValue(CStr(objDataReader("Surname")))
            End If
        End If

        If Not objDataReader("Mobile") Is DBNull.Value Then
            If objDataReader("Mobile").length > 20 Then
                customerAddRq.Mobile.SetValue(objDataReader("Mobile").ToString.Substring(0, 21))
            Else
                customerAddRq.Mobile.SetValue(CStr(objDataReader("Mobile")))
            End If
        End If

        If Not objDataReader("Notes") Is DBNull.Value Then
            customerAddRq.Notes.SetValue(CStr(objDataReader("Notes")))
        End If

        If Not objDataReader("Phone") Is DBNull.Value Then
            If objDataReader("Phone").length > 20 Then
                customerAddRq.Phone.SetValue(objDataReader("Phone").ToString.Substring(0, 21))
            Else
                customerAddRq.Phone.SetValue(CStr(objDataReader("Phone")))
            End If
        End If

        If Not objDataReader("Salutation") Is DBNull.Value Then
            If objDataReader("Salutation").length > 14 Then
                customerAddRq.Salutation.SetValue(objDataReader("Salutation").ToString.Substring(0, 15))
            Else
                customerAddRq.Salutation.SetValue(CStr(objDataReader("Salutation")))
            End If
        End If

        SessionManager.DoRequests(requestMsgSet)

        Return True

    End Function

    ''' <summary>
    ''' Vendor counterpart of CheckCustomer, keyed on the Company column instead of Name1, with the
    ''' same cut lengths and the same meaning of False and True.
    ''' </summary>
    Public Shared Function CheckVendor(ByVal objDataReader As IDataReader) As Boolean
        Dim strName As String

        strName = CStr(objDataReader("Company"))
        If strName.Length > 40 Then
            strName = strName.Substring(0, 41)
        End If

        Dim requestMsgSet As IMsgSetRequest = GetNewRequest()
        Dim vendorQuery As IVendorQuery = requestMsgSet.AppendVendorQueryRq()
        vendorQuery.ORVendorListQuery.FullNameList.Add(strName)

        Dim responseMsgSet As IMsgSetResponse = SessionManager.DoRequests(requestMsgSet)
        Dim response As IResponse = responseMsgSet.ResponseList.GetAt(0)
        Dim vendorRetList As IVendorRetList = response.Detail

        If Not vendorRetList Is Nothing Then
            For i As Integer = 0 To vendorRetList.Count - 1
                If Not vendorRetList.GetAt(i).AccountNumber Is Nothing AndAlso _
                   vendorRetList.GetAt(i).AccountNumber.GetValue.Equals(objDataReader("AddressAccount")) Then
                    Return False
                End If
            Next
        End If

        requestMsgSet = GetNewRequest()
        Dim vendorAdd As IVendorAdd = requestMsgSet.AppendVendorAddRq()

        vendorAdd.Name.SetValue(strName)

        vendorAdd.AccountNumber.SetValue(CStr(objDataReader("AddressAccount")))

        If objDataReader("Company").length > 40 Then
            vendorAdd.CompanyName.SetValue(objDataReader("Company").ToString.Substring(0, 41))
        Else
            vendorAdd.CompanyName.SetValue(CStr(objDataReader("Company")))
        End If

        If Not objDataReader("Email") Is DBNull.Value Then
            vendorAdd.Email.SetValue(CStr(objDataReader("Email")))
        End If

        If Not objDataReader("Fax") Is DBNull.Value Then
            If objDataReader("Fax").length > 20 Then
                vendorAdd.Fax.SetValue(objDataReader("Fax").ToString.Substring(0, 21))
            Else
                vendorAdd.Fax.SetValue(CStr(objDataReader("Fax")))
            End If
        End If

        If Not objDataReader("Firstname") Is DBNull.Value Then
            If objDataReader("Firstname").length > 24 Then
                vendorAdd.FirstName.SetValue(objDataReader("Firstname").ToString.Substring(0, 25))
            Else
                vendorAdd.FirstName.SetValue(CStr(objDataReader("Firstname")))
            End If
        End If

        If Not objDataReader("Surname") Is DBNull.Value Then
            If objDataReader("Surname").length > 24 Then
                vendorAdd.LastName.SetValue(objDataReader("Surname").ToString.Substring(0, 25))
            Else
                vendorAdd.LastName.SetValue(CStr(objDataReader("Surname")))
            End If
        End If

        If Not objDataReader("Mobile") Is DBNull.Value Then
            If objDataReader("Mobile").length > 20 Then
                vendorAdd.Mobile.SetValue(objDataReader("Mobile").ToString.Substring(0, 21))
            Else
                vendorAdd.Mobile.SetValue(CStr(objDataReader("Mobile")))
            End If
        End If

        If Not objDataReader("Notes") Is DBNull.Value Then
            vendorAdd.Notes.SetValue(CStr(objDataReader("Notes")))
        End If

        If Not objDataReader("Phone") Is DBNull.Value Then
            If objDataReader("Phone").length > 20 Then
                vendorAdd.Phone.SetValue(objDataReader("Phone").ToString.Substring(0, 21))
            Else
                vendorAdd.Phone.SetValue(CStr(objDataReader("Phone")))
            End If
        End If

        If Not objDataReader("Salutation") Is DBNull.Value Then
            If objDataReader("Salutation").length > 14 Then
                vendorAdd.Salutation.SetValue(objDataReader("Salutation").ToString.Substring(0, 15))
            Else
                vendorAdd.Salutation.SetValue(CStr(objDataReader("Salutation")))
            End If
        End If

        SessionManager.DoRequests(requestMsgSet)

        Return True

    End Function

    ''' <summary>
    ''' Sends the shared set and checks every response. A nonzero status raises
    ''' ValidationException with QuickBooks' message.
    ''' </summary>
    Public Shared Sub DoRequest()

        ' Only the shared set is sent here; the sets built by GetNewRequest elsewhere are sent by
        ' their own methods. The loop stops at the first response whose StatusCode is not 0.
        Dim responseMsgSet As IMsgSetResponse = SessionManager.DoRequests(requestMsgSet)
        For i As Integer = 0 To responseMsgSet.ResponseList.Count - 1
            If responseMsgSet.ResponseList.GetAt(i).StatusCode = 0 Then
            Else
                Throw New ValidationException(responseMsgSet.ResponseList.GetAt(i).StatusMessage)
            End If
        Next

    End Sub


    ''' <summary>
    ''' Asks the host for its supported qbXML versions using a 1.0 request set, and returns the
    ''' string with the highest numeric value. For example, "1.0", "2.0", "5.0" gives "5.0", and an
    ''' empty list gives "".
    ''' </summary>
    Private Shared Function QBFCLatestVersion(ByVal SessionManager As QBSessionManager) As String
        Dim latestVersion As String = ""
        Dim requestMsgSet As IMsgSetRequest = SessionManager.CreateMsgSetRequest("US", 1, 0)
        requestMsgSet.AppendHostQueryRq()

        Dim responseMsgSet As IMsgSetResponse = SessionManager.DoRequests(requestMsgSet)

        Dim response As IResponse = responseMsgSet.ResponseList.GetAt(0)
        Dim hostRet As IHostRet = CType(response.Detail, IHostRet)
        Dim versionList As IBSTRList = hostRet.SupportedQBXMLVersionList

        Dim i As Long
        Dim versionNumber As Double
        Dim highestVersion As Double
        highestVersion = 0.0
        For i = 0 To versionList.Count - 1
            ' Val reads the leading number for the comparison, while the original string is kept
            ' so that it can be returned.
            versionNumber = Val(versionList.GetAt(i))
            If (versionNumber > highestVersion) Then
                highestVersion = versionNumber
                latestVersion = versionList.GetAt(i)
            End If
        Next i

        Return latestVersion
    End Function

End Class
