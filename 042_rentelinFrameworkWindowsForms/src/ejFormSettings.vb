''' <summary>
''' Keeps a form's size and place and the column widths of its grids in an XML file under the
''' user's application data (&lt;path&gt;\&lt;file&gt;), one entry per form and key; or in an XML
''' document the caller hands in.
''' </summary>
Public Class ejFormSettings
    Public Enum enmLoadSave
        Xml
        Form
    End Enum

    Private ReadOnly oForm As Form
    Private ReadOnly strFile As String

    Public Sub New(ByVal oForm As Form, Optional ByVal strPath As String = "rentelin software\melbedor 3.0", Optional ByVal strFileName As String = "WindowSettings.xml")
        Me.oForm = oForm
        ' The settings file lies under the user's ApplicationData folder, in the folder strPath,
        ' named strFileName.
        Me.strFile = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & strPath & "\" & strFileName
    End Sub

    Public Sub Load()
        ' The empty key matches entries written by the parameterless Save.
        Load(enmLoadSave.Form, "", Nothing)
    End Sub

    ''' <summary>Sets the form and its grids as saved under the key; without an entry nothing changes.</summary>
    Public Sub Load(ByVal enmMode As enmLoadSave, ByVal strKey As String, ByVal oXml As XmlDocument)
        ' With no document given, the file is read; without a file, nothing changes.
        If oXml Is Nothing Then
            If Not IO.File.Exists(strFile) Then Exit Sub
            oXml = New XmlDocument
            oXml.Load(strFile)
        End If
        ' An entry matches on both the form's Name and the key, so one form can keep several
        ' layouts under different keys.
        Dim oNode As XmlElement = CType(oXml.SelectSingleNode("/FormSettings/Form[@name='" & oForm.Name & "'][@key='" & strKey & "']"), XmlElement)
        If oNode Is Nothing Then Exit Sub
        oForm.Size = New Size(CInt(oNode.GetAttribute("width")), CInt(oNode.GetAttribute("height")))
        ' Manual is needed, or the form's start position would override the stored Location when
        ' it is shown.
        oForm.StartPosition = FormStartPosition.Manual
        oForm.Location = New Point(CInt(oNode.GetAttribute("left")), CInt(oNode.GetAttribute("top")))
        For Each oGridNode As XmlElement In oNode.SelectNodes("Grid")
            ' Searches all nested controls by name and takes the first match; names that no longer
            ' belong to a C1FlexGrid are skipped.
            Dim oFound() As Control = oForm.Controls.Find(oGridNode.GetAttribute("name"), True)
            If oFound.Length = 0 OrElse Not TypeOf oFound(0) Is C1.Win.C1FlexGrid.C1FlexGrid Then Continue For
            Dim oGrid As C1.Win.C1FlexGrid.C1FlexGrid = CType(oFound(0), C1.Win.C1FlexGrid.C1FlexGrid)
            Dim strWidths() As String = oGridNode.GetAttribute("widths").Split(";"c)
            ' Only as many columns as both sides have, e.g. 5 stored widths on a 3-column grid set
            ' columns 0 to 2; extra widths are ignored.
            For i As Integer = 0 To Math.Min(strWidths.Length, oGrid.Cols.Count) - 1
                oGrid.Cols(i).Width = CInt(strWidths(i))
            Next
        Next
    End Sub

    Public Sub Save()
        Save(enmLoadSave.Form, "")
    End Sub

    Public Sub Save(ByVal enmMode As enmLoadSave, ByVal strKey As String)
        Save(enmMode, strKey, True, Nothing)
    End Sub

    ''' <summary>Stores the form (and with blnGrids its grids' column widths) under the key.</summary>
    Public Sub Save(ByVal enmMode As enmLoadSave, ByVal strKey As String, ByVal blnGrids As Boolean, ByVal oXml As XmlDocument)
        ' A document handed in is changed but not written to disk; only the file is saved here.
        Dim blnFile As Boolean = oXml Is Nothing
        If blnFile Then
            oXml = New XmlDocument
            ' A new file starts with the FormSettings root that Load's query expects.
            If IO.File.Exists(strFile) Then oXml.Load(strFile) Else oXml.AppendChild(oXml.CreateElement("FormSettings"))
        End If
        Dim oOld As XmlNode = oXml.SelectSingleNode("/FormSettings/Form[@name='" & oForm.Name & "'][@key='" & strKey & "']")
        ' Removing the old entry keeps one entry per name and key.
        If oOld IsNot Nothing Then oOld.ParentNode.RemoveChild(oOld)
        Dim oNode As XmlElement = oXml.CreateElement("Form")
        oNode.SetAttribute("name", oForm.Name)
        oNode.SetAttribute("key", strKey)
        ' When maximized or minimized, RestoreBounds gives the normal-window size, so Load brings
        ' back a normal window.
        Dim oBounds As Rectangle = If(oForm.WindowState = FormWindowState.Normal, oForm.Bounds, oForm.RestoreBounds)
        oNode.SetAttribute("left", oBounds.Left.ToString)
        oNode.SetAttribute("top", oBounds.Top.ToString)
        oNode.SetAttribute("width", oBounds.Width.ToString)
        oNode.SetAttribute("height", oBounds.Height.ToString)
        If blnGrids Then SaveGrids(oForm, oNode)
        oXml.DocumentElement.AppendChild(oNode)
        If blnFile Then
            ' Creates the folder on first save, since XmlDocument.Save does not.
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(strFile))
            oXml.Save(strFile)
        End If
    End Sub

    ''' <summary>
    ''' Recurses through every nested control, so grids inside panels or tabs are stored; their
    ''' names let Load find them again with Controls.Find.
    ''' </summary>
    Private Shared Sub SaveGrids(ByVal oParent As Control, ByVal oNode As XmlElement)
        For Each oControl As Control In oParent.Controls
            If TypeOf oControl Is C1.Win.C1FlexGrid.C1FlexGrid Then
                Dim oGrid As C1.Win.C1FlexGrid.C1FlexGrid = CType(oControl, C1.Win.C1FlexGrid.C1FlexGrid)
                Dim strWidths As New List(Of String)
                For i As Integer = 0 To oGrid.Cols.Count - 1
                    strWidths.Add(oGrid.Cols(i).Width.ToString)
                Next
                Dim oGridNode As XmlElement = oNode.OwnerDocument.CreateElement("Grid")
                oGridNode.SetAttribute("name", oGrid.Name)
                ' Widths are joined by ";", e.g. "50;120;80", which Load splits back in column
                ' order.
                oGridNode.SetAttribute("widths", String.Join(";", strWidths.ToArray()))
                oNode.AppendChild(oGridNode)
            End If
            SaveGrids(oControl, oNode)
        Next
    End Sub
End Class
