Imports System.Windows
Imports System.Windows.Browser
Partial Public Class App
    Inherits Application

    ''' <summary>
    ''' Shared so that any code can read it. It stays False unless the startup parameters turn it
    ''' on.
    ''' </summary>
    Public Shared blnPreviewMode As Boolean = False

    Public Sub New()
        AddHandler Startup, AddressOf Application_Startup
        AddHandler [Exit], AddressOf Application_Exit
#If SILVERLIGHT Then
        AddHandler UnhandledException, AddressOf Application_UnhandledException
#End If

        InitializeComponent()
    End Sub

    Private Sub Application_Startup(ByVal o As Object, ByVal e As StartupEventArgs)
#If SILVERLIGHT Then
        RootVisual = New Page()

        ' Only the exact value "enabled" turns preview mode on. Any other value turns it off, and
        ' a missing key keeps the default.
        If e.InitParams.ContainsKey("PreviewMode") Then
            If e.InitParams("PreviewMode") = "enabled" Then
                blnPreviewMode = True
            Else
                blnPreviewMode = False
            End If

        End If
#End If

        ' Page script reaches ResizeSlShop and JSetElementColorByHex under the name "ejSLShop".
        ' RootVisual is set first because both calls cast it to Page.
        Dim oScriptable As New MyScriptableManagedType()
        HtmlPage.RegisterScriptableObject("ejSLShop", oScriptable)

    End Sub

    Private Sub Application_Exit(ByVal o As Object, ByVal e As EventArgs)

    End Sub

    Private Sub Application_UnhandledException(ByVal sender As Object, ByVal e As ApplicationUnhandledExceptionEventArgs)
        ' If the application is running outside of the debugger, then report the exception using
        ' the browser's exception mechanism. On IE this will display it a yellow alert icon
        ' in the status bar and Firefox will display a script error.
        If Not System.Diagnostics.Debugger.IsAttached Then

            ' NOTE: This will allow the application to continue running after an exception has been thrown
            ' but not handled. 
            ' For production applications this error handling should be replaced with something that will 
            ' report the error to the website and stop the application.
            e.Handled = True
            Try
                Dim errorMsg As String = e.ExceptionObject.Message + e.ExceptionObject.StackTrace
                ' Double quotes become single quotes and CRLF becomes the two characters \n, so
                ' the text fits inside the double-quoted JavaScript literal passed to Eval.
                errorMsg = errorMsg.Replace(""""c, "'"c).Replace(vbCrLf, "\n")

                HtmlPage.Window.Eval("throw new Error(""Unhandled Error in Silverlight 2 Application " + errorMsg + """);")
            Catch
            End Try
        End If
    End Sub

    Public Sub ResizeApp(ByVal width As Integer, ByVal height As Integer)

#If SILVERLIGHT Then
        Dim oPage As Page = TryCast(App.Current.RootVisual, Page)

        oPage.Width = width
        oPage.Height = height

        oPage = Nothing
#End If
    End Sub

    ''' <summary>
    ''' DFT is cast to DisplayFormatType by its number, with no range check here, so script callers
    ''' must pass a value of that enum.
    ''' </summary>
    Public Sub SetElementColorByHex(ByVal DFT As Integer, ByVal HtmlHexCode As String)
#If SILVERLIGHT Then
        Dim oPage As Page = TryCast(App.Current.RootVisual, Page)

        oPage.SetElementColorByDisplayFormatType(CType(DFT, rentelin.melbedor.WebShop.Database.DisplayFormatType), HtmlHexCode, False)

        oPage = Nothing
#End If

    End Sub


End Class
