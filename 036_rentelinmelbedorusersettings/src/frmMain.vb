' Main window whose buttons run the settings export and import routines and close the program.
Imports C1.C1Zip

Public Class frmMain
    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub cmdSaveUserSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSaveUserSettings.Click
        Call ExportConfig()
    End Sub

    Private Sub cmdRestoreUserSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRestoreUserSettings.Click
        Call ImportConfig()
    End Sub

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Closing the form passed to Application.Run ends the message loop and the application.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

End Class
