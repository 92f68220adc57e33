''' <summary>
''' Declares the contract for designing, printing, previewing and exporting reports and for writing
''' them to PDF. Design, Print and Preview each have two overloads. One takes a report file, a field
''' data set, a variable data set and a constants dictionary. The other takes an RDL string and a
''' file, with the field data set optional. OpenPrintDialog hands back a file type and an output
''' path by reference, which have the same shapes as the strings that Export takes.
''' </summary>
Public Interface FreelancerReporting
    Sub Design(ByVal oFileInfo As System.IO.FileInfo, _
                   ByVal strType As String, _
                   ByVal oDSFields As System.Data.DataSet, _
                   ByVal oDSVaris As System.Data.DataSet, _
                   ByVal oConstants As System.Collections.IDictionary)
    ''' <summary>
    ''' The field data set defaults to Nothing, so an implementation must handle a call made without
    ''' data.
    ''' </summary>
    Sub Design(ByVal strRDL As String, ByVal oFileInfo As System.IO.FileInfo, Optional ByVal oDSFields As DataSet = Nothing)
    Sub Print(ByVal oFileInfo As System.IO.FileInfo, _
                  ByVal strType As String, _
                  ByVal oDSFields As System.Data.DataSet, _
                  ByVal oDSVaris As System.Data.DataSet, _
                  ByVal oConstants As System.Collections.IDictionary)
    Sub Print(ByVal strRDL As String, ByVal oFileInfo As System.IO.FileInfo, Optional ByVal oDSFields As DataSet = Nothing)
    Sub Preview(ByVal oFileInfo As System.IO.FileInfo, _
            ByVal oDSFields As System.Data.DataSet, _
            ByVal oDSVaris As System.Data.DataSet, _
            ByVal oConstants As System.Collections.IDictionary)
    Sub Preview(ByVal strRDL As String, ByVal oFileInfo As System.IO.FileInfo, Optional ByVal oDSFields As DataSet = Nothing)
    ''' <summary>
    ''' Export takes no FileInfo; the output path and file type are plain strings.
    ''' </summary>
    Sub Export(ByVal strRDL As String, _
               ByVal oDSFields As System.Data.DataSet, _
               ByVal strFileOutput As String, _
               ByVal strFileType As String)
    Sub Print2PDF(ByVal oReportFileInfo As System.IO.FileInfo, _
                     ByVal oPDFFileInfo As System.IO.FileInfo, _
                     ByVal oDSFields As System.Data.DataSet, _
                     ByVal oDSVaris As System.Data.DataSet, _
                     ByVal oConstants As System.Collections.IDictionary)

    ''' <summary>
    ''' Besides the Object result, the caller's print output choice, file type, dialog result,
    ''' output path and print document come back through the ByRef arguments.
    ''' </summary>
    Function OpenPrintDialog(ByVal cmdDesignEnabled As Boolean, _
                             ByRef enmPrintOutput As Integer, _
                             ByRef strFileType As String, _
                             ByRef enmDialogResult As Integer, _
                             ByRef strFileOutput As String, _
                             ByRef oPrintDocument As System.Drawing.Printing.PrintDocument) As Object

    Property Logging As Boolean
    Property blnNoData As Boolean
    Property oDigiTachoScreen As System.Drawing.Bitmap
    Property oDSSocialLaw As System.Data.DataSet

    Property oMdiMain As System.Windows.Forms.IWin32Window

End Interface
