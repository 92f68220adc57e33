Partial Public Class ProgramSettings
    ''' <summary>The signed-in user (frmUserLogin, or a program's /iduser argument).</summary>
    Public oejLoggedUser As rentelin.melbedor.ObjectModel.User
    ''' <summary>The program's folder, without a closing separator.</summary>
    Public strProgrammPath As String
    Public oXmlSettings As Xml.XmlDocument
    ''' <summary>The main window; in the main application it serves the pickers (IejApp).</summary>
    Public oMdiMain As Object
End Class
