Imports System.Reflection
Imports System.Xml
Imports rentelin.melbedor.InvoiceExport
Imports rentelin.melbedor.Settings

''' <summary>
''' melbedor export: runs an invoice export plug-in as the main application does. It loads the
''' plug-in's Exporter, keeps its options in the global property "InvoiceExport.XMLConfig", hands
''' it the selection, validates, exports and names the files written.
''' </summary>
Module ExportCommand

    Private Const USAGE As String = "usage: melbedor export <exporter.dll> <output folder> [--invoices 1,2] [--payments 3] [--purchaseinvoices 4] [--vat 19] [--customnumber] [--set ""Caption=Value""]..."

    Function Run(ByVal args() As String) As Integer
        If args.Length < 2 Then
            Console.WriteLine(USAGE)
            Return 1
        End If
        ' These start as empty arrays, so Initialise never gets Nothing for invoices or payments;
        ' CommaSeparatedString turns an empty array into "0".
        Dim idInvoices() As Integer = {}
        Dim idInvoicePayments() As Integer = {}
        ' Nothing means --purchaseinvoices was not given. That selects the five-argument
        ' Initialise and skips ValidatePI. An empty list such as "--purchaseinvoices ''" still
        ' gives an empty array and takes the purchase-invoice path.
        Dim idPurchaseInvoices() As Integer = Nothing
        Dim vatFactor As Decimal
        Dim useCustomNumber As Boolean
        Dim options As New Dictionary(Of String, String)
        ' The switches start at index 2, after the plug-in DLL and the output folder.
        Dim i As Integer = 2
        While i < args.Length
            Select Case args(i)
                Case "--invoices" : i += 1 : idInvoices = ParseIds(args(i))
                Case "--payments" : i += 1 : idInvoicePayments = ParseIds(args(i))
                Case "--purchaseinvoices" : i += 1 : idPurchaseInvoices = ParseIds(args(i))
                ' Parsing uses the invariant culture, so the decimal point is always ".": "19.5"
                ' gives 19.5 under any system locale.
                Case "--vat" : i += 1 : vatFactor = Decimal.Parse(args(i), Globalization.CultureInfo.InvariantCulture)
                Case "--customnumber" : useCustomNumber = True
                ' The key is the text before the first "=" and the value is everything after it,
                ' so "Path=a=b" gives key Path and value "a=b". Repeating --set for the same
                ' caption keeps the last value.
                Case "--set" : i += 1 : options(args(i).Split("="c)(0)) = args(i).Substring(args(i).IndexOf("="c) + 1)
                Case Else
                    Console.WriteLine(USAGE)
                    Return 1
            End Select
            i += 1
        End While

        ' Session.ReadSettings runs before the plug-in loads, so PrgSet is already filled when the
        ' exporter's code reads it.
        Session.ReadSettings()
        Dim oAssembly As Assembly = Assembly.LoadFrom(IO.Path.GetFullPath(args(0)))
        ' The first type found that derives from ExporterBase is used; if there is none, First
        ' throws InvalidOperationException.
        Dim exporterType As Type = oAssembly.GetTypes().First(Function(t) t.IsSubclassOf(GetType(ExporterBase)))
        Dim exporter As ExporterBase = CType(oAssembly.CreateInstance(exporterType.FullName), ExporterBase)
        Console.WriteLine(exporter.ToString() & " " & exporter.Version & " (" & exporter.Author & "): " & exporter.Description)

        Dim config As XmlNode = exporter.GetConfigXML()
        If config IsNot Nothing Then
            ' The options screen: stored values of the same Caption, then the ones given here.
            Dim stored As XmlNode = config.OwnerDocument.CreateElement("XMLConfig")
            ' The stored inner XML is wrapped in an XMLConfig element so that
            ' SelectNodes("Config") finds its entries; an empty property gives no entries.
            stored.InnerXml = Session.GetGlobalProperty("InvoiceExport.XMLConfig")
            For Each node As XmlNode In config.SelectNodes("Config")
                Dim caption As String = node.SelectSingleNode("Caption").InnerText
                For Each storedNode As XmlNode In stored.SelectNodes("Config")
                    ' The order of precedence is: the plug-in default, then the stored value for
                    ' the same Caption, then --set in the next line. If several stored entries
                    ' share a caption, the last one wins.
                    If storedNode.SelectSingleNode("Caption").InnerText = caption Then node.SelectSingleNode("Value").InnerText = storedNode.SelectSingleNode("Value").InnerText
                Next
                If options.ContainsKey(caption) Then node.SelectSingleNode("Value").InnerText = options(caption)
                Console.WriteLine("  " & caption & " = " & node.SelectSingleNode("Value").InnerText)
            Next
            ' The merged values are written back, so a --set value becomes the stored value for
            ' the next run.
            Session.SetGlobalProperty("InvoiceExport.XMLConfig", config.InnerXml)
        End If

        Try
            If idPurchaseInvoices Is Nothing Then
                exporter.Initialise(idInvoices, idInvoicePayments, vatFactor, useCustomNumber, args(1))
            Else
                exporter.Initialise(idInvoices, idInvoicePayments, idPurchaseInvoices, vatFactor, useCustomNumber, args(1))
            End If
            exporter.Validate()
            ' Validate and ValidatePI run before Export, so the first invalid row stops the run
            ' before any file is written.
            If idPurchaseInvoices IsNot Nothing Then exporter.ValidatePI()
            exporter.Export()
        Catch ex As ValidationException
            Console.WriteLine(ex.Message)
            Return 2
        End Try

        ' The plug-ins give their files as Result, or Result1 and Result2.
        For Each member As MemberInfo In exporterType.GetMembers()
            Dim result As Object = Nothing
            ' Both public properties and public fields of type FileInfo are checked; members left
            ' as Nothing print nothing.
            If TypeOf member Is PropertyInfo AndAlso CType(member, PropertyInfo).PropertyType Is GetType(IO.FileInfo) Then result = CType(member, PropertyInfo).GetValue(exporter, Nothing)
            If TypeOf member Is FieldInfo AndAlso CType(member, FieldInfo).FieldType Is GetType(IO.FileInfo) Then result = CType(member, FieldInfo).GetValue(exporter)
            If result IsNot Nothing Then Console.WriteLine(CType(result, IO.FileInfo).FullName)
        Next
        ' Exit code 0 is returned after a complete export, even if no FileInfo member was set.
        Return 0
    End Function

    Private Function ParseIds(ByVal list As String) As Integer()
        ' Empty entries are dropped, so "1,,2" gives {1, 2}; any other text that is not a number
        ' makes Integer.Parse throw FormatException.
        Return list.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(id) Integer.Parse(id)).ToArray()
    End Function

End Module
