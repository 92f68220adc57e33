' Turns one row of an invoice or payment query into the XML fragments of a PAW-style import file,
' which a caller builds up in a shared StringBuilder. The constructor reads every column at once,
' and the RecordType decides which columns are read and which fields stay at their defaults. An
' invoice is written in three steps on the same builder: AppendInvoice opens the header and the
' SalesLines element, AppendInvoiceItem is called once per line, and AppendInvoiceEnd closes both
' elements. A payment is written whole by AppendInvoicePayment. The Formatted* properties derive
' the dates and amounts written in the header.
Option Strict On
Option Explicit On 

Imports rentelin.melbedor.ObjectModel
Imports System.Text


Public Class ZenvatoRecord

    ''' <summary>
    ''' VAT rate as a percentage, taken from the row's VatFactor column; FormattedVatInlcusivePrice
    ''' divides it by 100.
    ''' </summary>
    Private mVatFactor As Decimal
    Private mType As RecordType
    ''' <summary>
    ''' Line amount, with the sign already adjusted by the constructor; left at 0 for records that
    ''' are not invoices.
    ''' </summary>
    Private SumPrice As Decimal
    Private InvoiceType As InvoiceType
    ''' <summary>
    ''' Number holds either the custom or the standard invoice number, depending on useCustomNumber;
    ''' CustomNumber is always the raw custom value, or "" when null.
    ''' </summary>
    Private AddressAccount, Number, CustomNumber As String
    Private InvoiceDate As Date
    ''' <summary>
    ''' Account is the VAT account for invoices and the cash account for payment details. It stays 0
    ''' when a payment row has a null CashAccount.
    ''' </summary>
    Private FirstDays, NextDays, Account As Integer
    Private FirstPercent, NextPercent As Decimal
    Private Caption As String
    Private VatID As String
    Private VatCaption As String
    Private Name1, Name2, Street, ZipCode, City, Country, State, PaymentCaption, SalesMan As String
    Private CountLines As Integer
    Private IdInvoice As Integer
    Private InvoiceSum As Decimal
    ''' <summary>
    ''' Price is read for every record type; Factor, CommitmentDays and AllowanceFactor are read
    ''' only for invoices and otherwise stay 0.
    ''' </summary>
    Private Price, Factor, CommitmentDays, AllowanceFactor As Decimal
    Private IdInvoicePayment As Integer
    Private strZenvatoAccountReceivable As String

    ''' <summary>
    ''' Reads all values eagerly, so the reader must be positioned on a row that has every column
    ''' the chosen type needs. Columns are cast directly, so a DBNull in a column without an
    ''' explicit null check fails the cast.
    ''' </summary>
    Public Sub New(ByVal datareader As IDataReader, ByVal type As RecordType, ByVal vatFactor As Decimal, ByVal useCustomNumber As Boolean, ByVal pstrZenvatoAccountReceivable As String)
        mVatFactor = CType(datareader("VatFactor"), Decimal)
        mType = type

        InvoiceType = CType(datareader("IdInvoiceType"), InvoiceType)
        ' Sums are read only for invoices. A credit note keeps the stored sign and every other
        ' invoice type is negated, so a stored 100 becomes -100 for a normal invoice.
        If type = RecordType.Invoice Then
            If InvoiceType = ObjectModel.InvoiceType.CreditNote Then
                Me.InvoiceSum = CType(datareader("InvoiceSum"), Decimal)
                Me.SumPrice = CType(datareader("SumPrice"), Decimal)
            Else
                Me.InvoiceSum = CType(datareader("InvoiceSum"), Decimal) * -1
                Me.SumPrice = CType(datareader("SumPrice"), Decimal) * -1
            End If
        End If
        AddressAccount = CType(datareader("AddressAccount"), String)

        ' With useCustomNumber set, the custom number wins unless it is null, in which case the
        ' standard number is used.
        If useCustomNumber Then
            If datareader("CustomNumber") Is DBNull.Value Then
                Number = CType(datareader("Number"), String)
            Else
                Number = CType(datareader("CustomNumber"), String)
            End If
        Else
            Number = CType(datareader("Number"), String)
        End If

        If datareader("CustomNumber") Is DBNull.Value Then
            CustomNumber = ""
        Else
            CustomNumber = CType(datareader("CustomNumber"), String)
        End If
        InvoiceDate = CType(datareader("InvoiceDate"), Date)
        FirstDays = CType(datareader("FirstDays"), Integer)
        NextDays = CType(datareader("NextDays"), Integer)

        ' The Account field is reused for whichever account the record type needs; any other type
        ' leaves it at 0.
        If type = RecordType.Invoice Then
            Account = CType(datareader("VatAccount"), Integer)
        ElseIf type = RecordType.PaymentDetail Then
            If datareader("CashAccount") IsNot DBNull.Value Then
                Account = CType(datareader("CashAccount"), Integer)
            End If
            IdInvoicePayment = CType(datareader("IdInvoicePayment"), Integer)
        End If

        FirstPercent = CType(datareader("FirstPercent"), Decimal)
        NextPercent = CType(datareader("NextPercent"), Decimal)
        If datareader("Caption") Is DBNull.Value Then
            Caption = ""
        Else
            Caption = CType(datareader("Caption"), String)
        End If
        If IsDBNull(datareader("VatId")) Then
            VatID = ""
        Else
            VatID = CType(datareader("VatId"), String)
        End If
        VatCaption = CType(datareader("VatCaption"), String)
        ' Price, CountLines and the invoice factors are converted through their string form, so
        ' any column type that prints as a number is accepted; the text is parsed under the
        ' current culture.
        Price = CType(CStr(datareader("Price")), Decimal)
        SalesMan = CType(datareader("SalesMan"), String)
        IdInvoice = CType(datareader("IdInvoice"), Integer)
        ' Address, terms and line-count columns are only read for invoices, so payment queries
        ' need not return them.
        If type = RecordType.Invoice Then
            Name1 = CType(datareader("Name1"), String)
            Name2 = CType(datareader("Name2"), String)
            Street = CType(datareader("Street"), String)
            ZipCode = CType(datareader("ZipCode"), String)
            City = CType(datareader("City"), String)
            Country = CType(datareader("Country"), String)
            State = CType(datareader("State"), String)
            PaymentCaption = CType(datareader("PaymentCaption"), String)
            CountLines = CType(CStr(datareader("CountLines")), Integer)
            Factor = CType(CStr(datareader("Factor")), Decimal)
            CommitmentDays = CType(CStr(datareader("CommitmentDays")), Decimal)
            AllowanceFactor = CType(CStr(datareader("AllowanceFactor")), Decimal)
        End If
        strZenvatoAccountReceivable = pstrZenvatoAccountReceivable
    End Sub

    ''' <summary>
    ''' After the constructor's sign flip, a normal invoice with a positive stored SumPrice gives
    ''' "-", while a credit note with a positive stored SumPrice gives "+". Non-invoice records
    ''' always give "+".
    ''' </summary>
    Public ReadOnly Property Prefix() As String
        Get
            If SumPrice < 0 Then
                Return "-"
            Else
                Return "+"
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the absolute invoice sum, VAT added for invoices, scaled by 100 and rounded to two
    ''' places. For example, a sum of -100 with VAT 19 gives 100 × 1.19 × 100 = 11900. For other
    ''' record types InvoiceSum is never set, so the result is "0".
    ''' </summary>
    Public ReadOnly Property FormattedVatInlcusivePrice() As String
        Get

            If mType = RecordType.Invoice Then
                Return CStr(RoundArithmetic(System.Math.Abs(Me.InvoiceSum) * (1 + mVatFactor / 100) * 100, 2))
            Else
                Return CStr(RoundArithmetic(System.Math.Abs(Me.InvoiceSum) * 100, 2))
            End If


        End Get
    End Property

    Public ReadOnly Property FormattedDateValue() As String
        Get
            ' The invariant culture keeps "/" as the date separator, so the text matches
            ' M/d/yy whatever the current culture is.
            Return InvoiceDate.ToString("M/d/yy", System.Globalization.CultureInfo.InvariantCulture)
        End Get
    End Property

    ''' <summary>
    ''' Due date is the invoice date plus the longer of the two day counts. With FirstDays 10 and
    ''' NextDays 30, a date of 1/1/24 gives 1/31/24.
    ''' </summary>
    Public ReadOnly Property FormattedDueDateValue() As String
        Get
            Dim dueDate As Date
            If FirstDays >= NextDays Then
                dueDate = InvoiceDate.AddDays(FirstDays)
            Else
                dueDate = InvoiceDate.AddDays(NextDays)
            End If
            Return dueDate.ToString("M/d/yy", System.Globalization.CultureInfo.InvariantCulture)
        End Get
    End Property

    ''' <summary>
    ''' Applies the larger of the two percentages to the absolute invoice sum and rounds to two
    ''' places. For example, a sum of 250 at 2% gives 5.
    ''' </summary>
    Public ReadOnly Property FormattedDiscount() As String
        Get
            Dim decActualPercent As Decimal
            If FirstPercent >= NextPercent Then
                decActualPercent = FirstPercent
            Else
                decActualPercent = NextPercent
            End If

            Return RoundArithmetic(Math.Abs(CType(Me.InvoiceSum, Double)) * CType(decActualPercent, Double) / 100, 2).ToString

        End Get
    End Property

    ''' <summary>
    ''' Rounds half up by adding 0.5 at the scaled position and flooring with Int. For example, 1.25
    ''' at one place gives Int(12.5 + 0.5) / 10 = 1.3. Because Int floors, a negative half rounds
    ''' toward zero: -1.25 gives Int(-12) / 10 = -1.2. Binary doubles can make a value just below a
    ''' half round down.
    ''' </summary>
    Public Function RoundArithmetic(ByVal value As Double, ByVal DecimalPlaces As Integer) As Double
        Dim powerOfTen As Double = Math.Pow(10, DecimalPlaces)
        Return Int((value * powerOfTen) + 0.5) / powerOfTen
    End Function

    ''' <summary>
    ''' Writes a complete receipt element. The cash amount is the negated Price, while the paid
    ''' total and the single distribution both carry Price itself. Decimal values are formatted by
    ''' StringBuilder under the current culture, unlike the dates, which use the invariant culture.
    ''' </summary>
    Public Sub AppendInvoicePayment(ByVal stringBuilder As StringBuilder)

        stringBuilder.Append("<PAW_Receipt xsi:type=""paw:receipt"">")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Customer_ID xsi:type=""paw:id"">")
        stringBuilder.Append(AddressAccount)
        stringBuilder.Append("</Customer_ID>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Reference>")
        stringBuilder.Append(IdInvoicePayment)
        stringBuilder.Append("</Reference>")
        stringBuilder.Append("<Date xsi:type=""paw:date"">")
        stringBuilder.Append(FormattedDateValue)
        stringBuilder.Append("</Date>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Payment_Method>")
        stringBuilder.Append("Cash")
        stringBuilder.Append("</Payment_Method>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Cash_Account xsi:type=""paw:id"">")
        ' Holds the CashAccount, or 0 when that column was null.
        stringBuilder.Append(Account)
        stringBuilder.Append("</Cash_Account>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Cash_Amount>")
        stringBuilder.Append(Price * -1)
        stringBuilder.Append("</Cash_Amount>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Sales_Tax_Code xsi:type=""paw:id"">")
        stringBuilder.Append(VatCaption)
        stringBuilder.Append("</Sales_Tax_Code>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Total_Paid_On_Invoices>")
        stringBuilder.Append(Price)
        stringBuilder.Append("</Total_Paid_On_Invoices>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<VendorReceipt>FALSE</VendorReceipt> ")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Prepayment>FALSE</Prepayment>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Sales_Representative_ID xsi:type=""paw:id""><![CDATA[")
        stringBuilder.Append(SalesMan)
        stringBuilder.Append("]]></Sales_Representative_ID>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Sales_Tax_Code xsi:type=""paw:id""><![CDATA[")
        stringBuilder.Append(VatCaption)
        stringBuilder.Append("]]></Sales_Tax_Code>")
        stringBuilder.Append(Environment.NewLine)
        ' The receipt always declares exactly one distribution, matching the single Distribution
        ' element written below.
        stringBuilder.Append("<Number_of_Distributions>1</Number_of_Distributions> ")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Distributions>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Distribution>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<InvoicePaid>")
        ' Names the invoice this payment is applied to, using the same Number choice (custom or
        ' standard) as the invoice export.
        stringBuilder.Append(Number)
        stringBuilder.Append("</InvoicePaid>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Amount>")
        stringBuilder.Append(Price)
        stringBuilder.Append("</Amount>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("</Distribution>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("</Distributions>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("</PAW_Receipt>")
        stringBuilder.Append(Environment.NewLine)

    End Sub

    ''' <summary>
    ''' Leaves PAW_Invoice and SalesLines open. The caller must append the line items and then call
    ''' AppendInvoiceEnd on the same builder, or the XML stays unbalanced.
    ''' </summary>
    Public Sub AppendInvoice(ByVal stringBuilder As StringBuilder)

        stringBuilder.Append("<PAW_Invoice xsi:type=""paw:invoice"">")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Customer_ID xsi:type=""paw:id"">")
        stringBuilder.Append(AddressAccount)
        stringBuilder.Append("</Customer_ID>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Invoice_Number>")
        stringBuilder.Append(Number)
        stringBuilder.Append("</Invoice_Number>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Customer_PO>")
        stringBuilder.Append(CustomNumber)
        stringBuilder.Append("</Customer_PO>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Date xsi:type=""paw:date"">")
        stringBuilder.Append(FormattedDateValue)
        stringBuilder.Append("</Date>")
        stringBuilder.Append(Environment.NewLine)
        ' Only Name1, Street, City and ZipCode go into the ship-to address; the other address
        ' fields read by the constructor are not written here.
        stringBuilder.Append("<ShipToAddress>")
        stringBuilder.Append("<Name><![CDATA[")
        stringBuilder.Append(Name1)
        stringBuilder.Append("]]></Name>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Line1><![CDATA[")
        stringBuilder.Append(Street)
        stringBuilder.Append("]]></Line1>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<City><![CDATA[")
        stringBuilder.Append(City)
        stringBuilder.Append("]]></City>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Zip><![CDATA[")
        stringBuilder.Append(ZipCode)
        stringBuilder.Append("]]></Zip>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Sales_Tax_Code xsi:type=""paw:id""><![CDATA[")
        stringBuilder.Append(VatCaption)
        stringBuilder.Append("]]></Sales_Tax_Code>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("</ShipToAddress>")
        stringBuilder.Append(Environment.NewLine)

        stringBuilder.Append("<Date_Due xsi:type=""paw:date"">")
        stringBuilder.Append(FormattedDueDateValue)
        stringBuilder.Append("</Date_Due>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Discount_Amount>")
        stringBuilder.Append(FormattedDiscount)
        stringBuilder.Append("</Discount_Amount>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Discount_Date xsi:type=""paw:date"">")
        ' The discount date uses FirstDays alone, while the due date above uses the larger of
        ' FirstDays and NextDays.
        stringBuilder.Append(InvoiceDate.AddDays(FirstDays).ToString("M/d/yy", System.Globalization.CultureInfo.InvariantCulture))
        stringBuilder.Append("</Discount_Date>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Displayed_Terms><![CDATA[")
        stringBuilder.Append(PaymentCaption)
        stringBuilder.Append("]]></Displayed_Terms>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Sales_Representative_ID xsi:type=""paw:id""><![CDATA[")
        stringBuilder.Append(SalesMan)
        stringBuilder.Append("]]></Sales_Representative_ID>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Accounts_Receivable_Account xsi:type=""paw:id"">")
        ' The receivables account comes from the constructor argument, not from the row.
        stringBuilder.Append(strZenvatoAccountReceivable)
        stringBuilder.Append("</Accounts_Receivable_Account>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Accounts_Receivable_Amount>")
        ' The receivable amount is the VAT-inclusive figure scaled by 100, so it is written in
        ' hundredths.
        stringBuilder.Append(FormattedVatInlcusivePrice)
        stringBuilder.Append("</Accounts_Receivable_Amount>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Number_of_Distributions>")
        ' The declared distribution count comes from the row's CountLines. It should match the
        ' number of AppendInvoiceItem calls made before AppendInvoiceEnd.
        stringBuilder.Append(CountLines)
        stringBuilder.Append("</Number_of_Distributions>")
        stringBuilder.Append(Environment.NewLine)

        stringBuilder.Append("<SalesLines>")
        stringBuilder.Append(Environment.NewLine)


    End Sub

    ''' <summary>
    ''' Closes the two elements that AppendInvoice left open; it must come after the last
    ''' AppendInvoiceItem for that invoice.
    ''' </summary>
    Public Sub AppendInvoiceEnd(ByRef stringBuilder As StringBuilder)
        stringBuilder.Append("</SalesLines>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("</PAW_Invoice>")
        stringBuilder.Append(Environment.NewLine)

    End Sub

    ''' <summary>
    ''' Writes one sales line inside the open SalesLines element. The intCount argument becomes the
    ''' distribution number, so callers number the lines themselves.
    ''' </summary>
    Public Sub AppendInvoiceItem(ByRef stringBuilder As StringBuilder, ByVal intCount As Integer)

        stringBuilder.Append("<SalesLine>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<SalesOrderDistributionNumber>0</SalesOrderDistributionNumber>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Apply_To_Sales_Order>FALSE</Apply_To_Sales_Order>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<InvoiceCMDistribution>")
        stringBuilder.Append(intCount)
        stringBuilder.Append("</InvoiceCMDistribution>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Quantity>")
        ' Quantity is the product of the two row factors. For example, Factor 2 and CommitmentDays
        ' 5 give 10.
        stringBuilder.Append(Factor * CommitmentDays)
        stringBuilder.Append("</Quantity>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Description><![CDATA[")
        stringBuilder.Append(Caption)
        stringBuilder.Append("]]></Description>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<GL_Account xsi:type=""paw:id"">")
        ' For invoice records this is the VatAccount column, used here as the line's GL account.
        stringBuilder.Append(Account)

        stringBuilder.Append("</GL_Account>")
        stringBuilder.Append(Environment.NewLine)

        stringBuilder.Append("<Unit_Price>")
        stringBuilder.Append(Price)
        stringBuilder.Append("</Unit_Price>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Tax_Type>")
        ' Every line is written with a fixed tax type of 1.
        stringBuilder.Append(1)
        stringBuilder.Append("</Tax_Type>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Amount>")
        ' Writes the sign-adjusted line amount, which is negative for a normal invoice and keeps
        ' the stored sign for a credit note.
        stringBuilder.Append(SumPrice)
        stringBuilder.Append("</Amount>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("</SalesLine>")
        stringBuilder.Append(Environment.NewLine)
    End Sub

End Class
