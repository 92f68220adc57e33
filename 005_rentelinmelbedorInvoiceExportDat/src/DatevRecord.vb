' Builds one text record of a bookkeeping export for an invoice, credit note or payment taken from
' a DataRow. The constructor copies the columns into public fields and normalises them, and the
' read-only Formatted properties turn those fields into fixed field texts. Output then appends the
' fields to the caller's StringBuilder in a fixed order, each followed by a letter or
' control-character tag. The Exporter passed in supplies the custom-number switch, the Encoding
' used for character masking and the VAT ID, and the VAT factor that Output writes.
Imports System.Collections
Imports System.Text

Public Class DatevRecord
    ''' <summary>
    ''' Its sign carries meaning: Prefix reads it, and the formatted amounts use its absolute value.
    ''' </summary>
    Public Price As Decimal
    Public InvoiceType As InvoiceType
    Public AddressAccount As String
    Public Number As String
    Public CustomNumber As String
    Public FirstDays As Integer
    Public NextDays As Integer
    Public InvoiceDate As Date
    Public Account As Integer
    Public FirstPercent As Decimal
    Public NextPercent As Decimal
    Public Caption As String
    Public VatID As String
    Public Exporter As Exporter
    Public VatFactor As Decimal
    ''' <summary>
    ''' Decides which account column is read, whether VAT is added to Price, and whether a payment
    ''' sum is computed.
    ''' </summary>
    Public rtType As RecordType

    ''' <summary>
    ''' Columns are assigned by implicit conversion, so a DBNull in any column not checked below
    ''' makes a typed assignment throw InvalidCastException.
    ''' </summary>
    Public Sub New(ByVal dataRow As DataRow, ByVal type As RecordType, ByVal exporter As Exporter)

        rtType = type
        VatFactor = dataRow("VatFactor")
        Me.Exporter = exporter

        Me.InvoiceType = dataRow("IdInvoiceType")

        ' Only CreditInvoice and RecredInvoice keep the stored sign. For example, a normal invoice
        ' with Price 100 becomes -100, and Prefix then gives "-".
        If Me.InvoiceType = InvoiceType.CreditInvoice OrElse Me.InvoiceType = InvoiceType.RecredInvoice Then
            Price = dataRow("Price")
        Else
            Price = CDec(dataRow("Price")) * -1
        End If

        AddressAccount = dataRow("AddressAccount")

        ' The custom number is used only for non-credit-note records, when the exporter enables it
        ' and the column holds a value. In every other case the Number column is used with its
        ' dashes removed, so "12-34" becomes "1234".
        If type <> RecordType.CreditNote AndAlso Exporter.UseCustomNumber AndAlso Not dataRow("CustomNumber") Is DBNull.Value Then

            ' Beim Export muss die Rechnungsnummer 6-stellig sein:
            ' => Sollte wegen deprekated MelbeDor.EngineManager.InvoiceNumberManager die CustomNumberfield.itemvalue nicht 6-stellig sein wird RE---- eingetragen um den Fehler zu indizieren!
            Dim strCustomNumber As String = dataRow("CustomNumber")

            If Len(strCustomNumber) = 6 Then
                ' Dashes become zeros, so the length stays six: "12-345" becomes "120345".
                Me.Number = Replace(strCustomNumber, "-", "0")
            Else
                Me.Number = "RE----"
            End If
        Else
            Me.Number = Replace(dataRow("Number"), "-", "")
        End If

        InvoiceDate = dataRow("InvoiceDate")
        FirstDays = dataRow("FirstDays")
        NextDays = dataRow("NextDays")

        ' A payment without a CashAccount, and any other record type, leaves Account at 0, which
        ' Output writes as "0".
        Select Case type
            Case RecordType.Invoice, RecordType.CreditNote
                Account = dataRow("VatAccount")
            Case RecordType.Payment

                If Not dataRow("CashAccount") Is DBNull.Value Then
                    Account = dataRow("CashAccount")
                End If
            Case Else
        End Select

        FirstPercent = dataRow("FirstPercent")
        NextPercent = dataRow("NextPercent")

        If dataRow("Caption") Is DBNull.Value Then
            Caption = ""
        Else
            ' Umlaute und Sonderzeichen entfernen
            Caption = GetStringWithoutSpecialChars(dataRow("Caption"), True)

            If Caption.Length > 50 Then
                Caption = Caption.Substring(0, 50)
            End If
        End If

        If IsDBNull(dataRow("VatId")) Then
            VatID = ""
        Else
            ' Umlaute und Sonderzeichen entfernen
            VatID = GetStringWithoutSpecialChars(dataRow("VatId"))
        End If
    End Sub

    ''' <summary>
    ''' Entfernt Umlaute und andere für Datev ungültige Zeichen aus dem String
    ''' </summary>
    ''' <param name="str2Convert"></param>
    ''' <param name="blnAllowEmptySpace">"=False" => Mit Empty Space
    '''                                  "=True"  => Ohne Empty Space</param>
    ''' <returns></returns>
    ''' <remarks>Die cSonderzeichen werden je nach blnAllowEmptySpace parametrisiert</remarks>
    Private Function GetStringWithoutSpecialChars(ByVal str2Convert As String, Optional ByVal blnAllowEmptySpace As Boolean = False) As String
        ' Each listed character is removed with its own Replace pass. The True variant differs
        ' only in leaving out the trailing space.
        Dim SonderzeichenFalsch = "!$§'""%-&/()=?ß\`´+*~#.,;:_<>|^° "
        If blnAllowEmptySpace Then SonderzeichenFalsch = "!$§'""%-&/()=?ß\`´+*~#.,;:_<>|^°"

        For Each c As Char In SonderzeichenFalsch.ToCharArray()
            str2Convert = str2Convert.Replace(c, "")
        Next

        Return str2Convert
    End Function

    Public ReadOnly Property Prefix() As Char
        Get
            If Price < 0 Then
                Return "-"
            Else
                Return "+"
            End If
        End Get
    End Property

    Public ReadOnly Property FormattedVatInclusivePrice() As String
        Get
            ' The amount is turned into whole cents without a sign or separator. For example,
            ' -119.00 gives Abs 119, times 100 is 11900, which is written as "11900".
            Return RoundArithmetic(Math.Abs(VatInclusivePrice) * 100, 0)
        End Get
    End Property

    Public ReadOnly Property VatInclusivePrice() As Decimal
        Get
            If rtType = RecordType.Invoice Or rtType = RecordType.CreditNote Then
                ' With Price 100 and VatFactor 19 this gives 100 * 1.19 = 119. Payment records
                ' return Price unchanged.
                Return Price * (1 + VatFactor / 100)
            End If
            Return Price
        End Get
    End Property

    Public ReadOnly Property FormattedInvoicePaymentDate() As String
        Get
            Dim dtPaymentDate As Date
            ' The due date uses the larger of the two day counts. For example, with 14 and 30 days
            ' it is InvoiceDate plus 30, written as ddMMyy.
            If FirstDays >= NextDays Then
                dtPaymentDate = InvoiceDate.AddDays(FirstDays)
            Else
                dtPaymentDate = InvoiceDate.AddDays(NextDays)
            End If
            Return dtPaymentDate.ToString("ddMMyy")
        End Get
    End Property

    Public ReadOnly Property FormattedPaymentSum() As String
        Get
            ' Invoices and credit notes always give "000000". For payments, the absolute gross
            ' amount is multiplied by the larger percent. For example, 119 * 2 = 238 gives
            ' "000238". Results of 1,000,000 or more are wider than six digits.
            If rtType = RecordType.Invoice Or rtType = RecordType.CreditNote Then Return 0.ToString("000000")

            Dim decPaymentPercent As Decimal
            If FirstPercent >= NextPercent Then
                decPaymentPercent = FirstPercent
            Else
                decPaymentPercent = NextPercent
            End If
            Return CInt(RoundArithmetic(Math.Abs(VatInclusivePrice) * decPaymentPercent, 0)).ToString("000000")
        End Get
    End Property

    Public Function RoundArithmetic(value As Decimal, DecimalPlaces As Integer) As Double
        ' AwayFromZero rounds 2.5 to 3, where the default banker's rounding would give 2.
        Return Math.Round(value, DecimalPlaces, MidpointRounding.AwayFromZero)
    End Function

    Public ReadOnly Property FormattedCaption() As String
        Get
            ' An empty caption becomes a single space, so the field between its tags is never
            ' empty.
            If Me.Caption = "" Then Return " "
            Return ApplyCharacterMask(Left(Caption, 30))
        End Get
    End Property

    ''' <summary>
    ''' Each character found in the mask is replaced by a space in place, so the text keeps its
    ''' length.
    ''' </summary>
    Private Function ApplyCharacterMask(ByVal text As String) As String
        Dim mask As ArrayList = GetMask()
        Dim textCharArray() As Char = text.ToCharArray()
        Dim iPosition As Integer

        For Each c As Char In textCharArray
            If mask.Contains(c) Then
                textCharArray(iPosition) = " "
            End If
            iPosition = iPosition + 1
        Next

        Return New String(textCharArray)
    End Function

    ''' <summary>
    ''' Decodes each single byte from 0 to 255 through the exporter's Encoding and collects the
    ''' characters of the listed byte ranges. The list is rebuilt on every call.
    ''' </summary>
    Public Function GetMask() As ArrayList
        Dim retVal As New ArrayList()
        Dim byteArray(0) As Byte
        Dim unmaskedChars As New ArrayList()
        For i As Integer = 0 To 255
            byteArray(0) = CByte(i)
            Select Case i
                Case 0 To 20, 22 To 31, 91 To 94, 123 To 128, 130, 131, 133 To 141, 143 To 147, 149 To 152, 155 To 224, 226 To 248, 250 To 253, 255

                    retVal.Add(Exporter.Encoding.GetChars(byteArray)(0))
                Case Else
                    unmaskedChars.Add(Exporter.Encoding.GetChars(byteArray)(0))
            End Select
        Next

        Return retVal
    End Function

    Public ReadOnly Property FormattedVatID() As String
        Get
            Dim strFormattedVatId As String = ""

            ' Without a VAT ID the result is empty, so Output writes nothing between the separator
            ' and "j".
            If VatID <> "" Then

                Dim byteArray(0) As Byte
                byteArray(0) = 186
                ' The prefix character is taken by decoding one byte with the exporter's Encoding,
                ' so it depends on that encoding.
                strFormattedVatId = Exporter.Encoding.GetChars(byteArray)(0)
                strFormattedVatId += VatID
                strFormattedVatId += Chr(28) ' FS - File Seperator

            End If

            Return strFormattedVatId
        End Get
    End Property

    Public ReadOnly Property FormattedInvoiceDate() As String
        Get
            ' Only day and month are written here, unlike the payment date, which also has a
            ' two-digit year.
            Return InvoiceDate.ToString("ddMM")
        End Get
    End Property

    ''' <summary>
    ''' No line terminator is appended, so the caller has to separate successive records.
    ''' </summary>
    Public Sub Output(ByVal stringBuilder As StringBuilder)
        stringBuilder.Append(Prefix)
        stringBuilder.Append(FormattedVatInclusivePrice)
        stringBuilder.Append("a")
        stringBuilder.Append(AddressAccount)
        stringBuilder.Append("b")
        stringBuilder.Append(Number)
        stringBuilder.Append("c")
        stringBuilder.Append(FormattedInvoicePaymentDate)
        stringBuilder.Append("d")
        stringBuilder.Append(FormattedInvoiceDate)
        stringBuilder.Append("e")
        stringBuilder.Append(CStr(Account))
        stringBuilder.Append("h")
        stringBuilder.Append(FormattedPaymentSum)
        stringBuilder.Append(Chr(30))
        stringBuilder.Append(FormattedCaption)
        stringBuilder.Append(Chr(28))
        stringBuilder.Append(FormattedVatID)
        stringBuilder.Append("j")
        ' This writes the exporter's VatFactor, not the VatFactor field of this record.
        stringBuilder.Append(GetVatFactorFormated(Exporter.VatFactor.ToString()))
        stringBuilder.Append("o")
        stringBuilder.Append("01")
        stringBuilder.Append("y")


    End Sub

    'Hochkomma oder Punkt entfernen
    Private Function GetVatFactorFormated(ByVal strVatFactor As String) As String
        ' A single leading digit is padded with a zero, the separators are dropped, and zeros are
        ' added on the right up to four characters. For example, "7" becomes "0700", "7.5" becomes
        ' "0750", and "19" becomes "1900".
        If strVatFactor.Length = 1 OrElse strVatFactor.IndexOf(".") = 1 OrElse strVatFactor.IndexOf(",") = 1 OrElse strVatFactor.IndexOf("'") = 1 Then
            strVatFactor = "0" + strVatFactor
        End If

        strVatFactor = strVatFactor.Replace(",", "").Replace(".", "").Replace("'", "")
        While strVatFactor.Length < 4
            strVatFactor = strVatFactor + "0"
        End While

        Return strVatFactor
    End Function
End Class
