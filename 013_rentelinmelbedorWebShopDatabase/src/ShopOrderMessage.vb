' Holds one web shop order (customer address, rental dates, service flags and a list of items) and
' turns it into two texts. GetCustomerEmailText fills a plain-text mail template and expands one
' template row into a fixed-width row per item. It relies on GetLinePart and
' GetTableLineSpaceToNext, which size each column from the gap between placeholders. GetXMLMessage
' writes the header fields and the items as an XML document, escaping string fields through
' XmlText. Items must be added before either text is built, and both texts keep the order in which
' they were added.
Imports System.Text

Public Class ShopOrderMessage
    ''' <summary>
    ''' WebshopId starts as an empty string, while the other string fields start as Nothing until
    ''' the caller sets them.
    ''' </summary>
    Public WebshopId As String = ""
    Public FirstName As String
    Public LastName As String
    Public Name1 As String
    Public CustomerCode As String
    Public Email As String
    Public Line1 As String
    Public Line2 As String
    Public Line3 As String
    Public Zip As String
    Public City As String
    Public ProjectName As String
    Public IdCountry As Integer
    Public State As String
    Public StartDate As Date
    Public EndDate As Date
    Public CryptCode As String
    Public Phone As String
    Public Comment As String
    Public Service_Delivery As Boolean
    Public Service_Setup As Boolean
    Public IdStock As Integer
    Public CountryCaption As String
    Public Service_FullService As Boolean
    Public IdUserManager As Integer
    ''' <summary>
    ''' Created with the order, so AddItem can be called at once; the email rows and the XML items
    ''' both follow this collection's order.
    ''' </summary>
    Public ShopOrderItems As New Collections.ObjectModel.Collection(Of ShopOrderItem)

    Public Sub AddItem(ByVal ShopOrderItem As ShopOrderItem)
        ShopOrderItems.Add(ShopOrderItem)
    End Sub

    Public Function GetCustomerEmailText(ByVal MessageTemplate As String) As String
        Dim ResultString As String = MessageTemplate
        ResultString = ResultString.Replace("{Customer.Name}", Name1)
        ResultString = ResultString.Replace("{Now.Date}", Now.ToShortDateString)
        ' The check is greater than zero, so the item table is expanded only when {Qty} is not the
        ' template's very first character.
        Dim QtyPosition As Integer = ResultString.IndexOf("{Qty}")

        If QtyPosition > 0 Then
            Dim ItemTableString, NewItemTableString As String
            NewItemTableString = ""
            ' The row template runs from {Qty} up to, but not including, the next line break, for
            ' example "{Qty}   {Item}      {Price}", so the template needs a line break after that
            ' row.
            ItemTableString = ResultString.Substring(QtyPosition, ResultString.IndexOf(Environment.NewLine, QtyPosition) - QtyPosition)

            ' Each item yields one row padded to the template's column widths, and each row ends
            ' with its own line break.
            For Each ShopOrderItem As ShopOrderItem In ShopOrderItems
                NewItemTableString = NewItemTableString & GetLinePart("{Qty}", ItemTableString, ShopOrderItem.Qty) & _
                    GetLinePart("{Item}", ItemTableString, ShopOrderItem.Caption) & _
                    GetLinePart("{Price}", ItemTableString, ShopOrderItem.Price) & Environment.NewLine
            Next
            ' Replace swaps every occurrence of the row text for the generated rows.
            ResultString = ResultString.Replace(ItemTableString, NewItemTableString)

        End If
        Return ResultString
    End Function


    ''' <summary>
    ''' Formats one value to the width of its column in the row template, truncating long values and
    ''' padding short ones.
    ''' </summary>
    Public Function GetLinePart(ByVal Field As String, ByVal TableItemLine As String, ByVal Val As Object) As Object

        ' A placeholder missing from the row gives a width of 0, and the truncation below then
        ' returns an empty string for it.
        Dim SpaceCount As Integer = GetTableLineSpaceToNext(TableItemLine, Field)
        Dim StringVal As String


        ' N2 uses the current culture, so separators in the mail depend on the thread culture.
        If Field = "{Price}" Then
            StringVal = CDbl(Val).ToString("N2")
        Else
            StringVal = CStr(Val)
        End If



        ' A value as long as the column or longer is cut to the column width, leaving no space
        ' before the next column.
        If StringVal.Length >= SpaceCount Then
            Return StringVal.Substring(0, SpaceCount)
        End If

        ' Qty and Price are Double, so they are right-aligned with one trailing space. For
        ' example, Qty 2 in a column of width 8 gives six spaces, "2" and a space.
        If TypeOf (Val) Is Double Then
            If SpaceCount - StringVal.Length > 0 Then
                Return New String(" ", SpaceCount - StringVal.Length - 1) & StringVal & " "

            Else
                'Zahl zu groß um gleich ausgegeben werden zu können (macht hier glaub ich nie Sinn)
                Return StringVal
            End If
        Else
            ' Strings such as the caption are left-aligned. For example, "Chair" in a column of
            ' width 12 gets seven trailing spaces.
            Return StringVal & New String(" ", SpaceCount - StringVal.Length)
        End If

    End Function

    ''' <summary>
    ''' Column width is the distance from the field to the next "{". In "{Qty}   {Item}
    ''' {Price}", {Qty} gets 8 and {Item} gets 12.
    ''' </summary>
    Private Function GetTableLineSpaceToNext(ByVal Itemline As String, ByVal Field As String) As Integer
        Dim start As Integer
        Dim [end] As Integer

        start = Itemline.IndexOf(Field)
        If start < 0 Then
            Return 0
        Else
            [end] = Itemline.IndexOf("{", start + Field.Length)
            If [end] > 0 Then
                Return [end] - start
            Else
                ' The last field runs to the end of the row plus one, so {Price} at index 20 in a
                ' 27-character row gets 27 - 20 + 1 = 8.
                Return Itemline.Length - start + 1
            End If
        End If
    End Function

    ''' <summary>
    ''' Builds the XML as plain text line by line, so element names and indentation are fixed here
    ''' and string values go through XmlText.
    ''' </summary>
    Public Function GetXMLMessage() As String

        Dim MessageString As New StringBuilder

        MessageString.AppendLine("<?xml version=""1.0"" encoding=""utf-8""?>")
        MessageString.AppendLine("<root>")
        MessageString.AppendLine("     <ShopOrder xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"" Version=""1.0.0"">")
        MessageString.AppendLine("           <Header>")
        MessageString.AppendLine("			      <WebshopId>" & XmlText(WebshopId) & "</WebshopId>")
        ' A new GUID is created on every call, so two calls for the same order produce different
        ' OrderIds.
        MessageString.AppendLine("                 <OrderId>" & Guid.NewGuid.ToString & "</OrderId>")
        MessageString.AppendLine("                 <CryptCode>" & XmlText(CryptCode) & "</CryptCode>")
        MessageString.AppendLine("                 <Address>")
        MessageString.AppendLine("                       <Name1>" & XmlText(Name1) & "</Name1>")
        MessageString.AppendLine("                       <Addressnumber>" & XmlText(CustomerCode) & "</Addressnumber>")
        MessageString.AppendLine("                       <Firstname>" & XmlText(FirstName) & "</Firstname>")
        MessageString.AppendLine("                       <Lastname>" & XmlText(LastName) & "</Lastname>")
        MessageString.AppendLine("                       <Street>" & XmlText(Line1) & "</Street>")
        MessageString.AppendLine("                       <Line2>" & XmlText(Line2) & "</Line2>")
        MessageString.AppendLine("                       <Zip>" & XmlText(Zip) & "</Zip>")
        MessageString.AppendLine("                       <City>" & XmlText(City) & "</City>")
        MessageString.AppendLine("                       <Email>" & XmlText(Email) & "</Email>")
        MessageString.AppendLine("                       <Phone>" & XmlText(Phone) & "</Phone>")
        MessageString.AppendLine("                       <IdCountry>" & IdCountry & "</IdCountry>")
        MessageString.AppendLine("                       <State>" & XmlText(State) & "</State>")
        MessageString.AppendLine("						<CountryCaption>" & XmlText(CountryCaption) & "</CountryCaption>")
        MessageString.AppendLine("                 </Address>")
        MessageString.AppendLine("                 <ProjectName>" & XmlText(ProjectName) & "</ProjectName>")
        ' Dates are converted to UTC and written in the sortable "s" pattern
        ' (year-month-dayThour:minute:second) without a zone marker.
        MessageString.AppendLine("                 <StartDate>" & StartDate.ToUniversalTime.ToString("s") & "</StartDate>")
        MessageString.AppendLine("                 <EndDate>" & EndDate.ToUniversalTime.ToString("s") & "</EndDate>")
        MessageString.AppendLine("                 <Comment>" & XmlText(Comment) & "</Comment>")
        ' Boolean.ToString writes "True" or "False".
        MessageString.AppendLine("                 <Service.Delivery>" & Service_Delivery.ToString & "</Service.Delivery>")
        MessageString.AppendLine("                 <Service.Setup>" & Service_Setup.ToString & "</Service.Setup>")
        MessageString.AppendLine("                 <IdStock>" & IdStock.ToString & "</IdStock>")

        MessageString.AppendLine("                 <Service_FullService>" & Service_FullService.ToString & "</Service_FullService>")
        MessageString.AppendLine("                 <IdUserManager>" & IdUserManager.ToString & "</IdUserManager>")

        MessageString.AppendLine("           </Header>")
        MessageString.AppendLine("           <Body>")
        MessageString.AppendLine("                 <Items>")

        ' Only the stock type, quantity and price of each item reach the XML; the caption is used
        ' in the email alone.
        For Each ShopOrderItem As ShopOrderItem In ShopOrderItems
            MessageString.AppendLine("                    <Item>")
            ' Qty and Price are written with the invariant culture, so their decimal separator
            ' is a point whatever the thread culture.
            MessageString.AppendLine("                          <IdStockType>" & ShopOrderItem.IdStockType & "</IdStockType>")
            MessageString.AppendLine("                          <Factor>" & ShopOrderItem.Qty.ToString(System.Globalization.CultureInfo.InvariantCulture) & "</Factor>")
            MessageString.AppendLine("                          <Price>" & ShopOrderItem.Price.ToString(System.Globalization.CultureInfo.InvariantCulture) & "</Price>")

            MessageString.AppendLine("                    </Item>")
        Next

        MessageString.AppendLine("                 </Items>")
        MessageString.AppendLine("           </Body>")
        MessageString.AppendLine("     </ShopOrder>")
        MessageString.AppendLine("</root>")

        Return MessageString.ToString

    End Function

    ''' <summary>
    ''' SecurityElement.Escape replaces &lt;, &gt;, &amp;, " and ' with their XML entities so field
    ''' values cannot break the markup.
    ''' </summary>
    Private Shared Function XmlText(ByVal Value As String) As String
        Return System.Security.SecurityElement.Escape(Value)
    End Function



End Class

''' <summary>
''' One order line holding a stock type id, a quantity, a unit price and a caption, set through the
''' constructor and read by both output methods of ShopOrderMessage.
''' </summary>
Public Class ShopOrderItem
    Public IdStockType As Integer
    Public Qty As Double
    Public Price As Double
    Public Caption As String

    Public Sub New(ByVal IdStockType As Integer, ByVal Qty As Double, ByVal Price As Double, ByVal Caption As String)
        Me.IdStockType = IdStockType
        Me.Qty = Qty
        Me.Price = Price
        Me.Caption = Caption
    End Sub
End Class
