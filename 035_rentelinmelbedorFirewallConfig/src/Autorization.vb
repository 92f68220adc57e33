''' <summary>
''' A user control that tells the user an application cannot reach the network and lets them grant
''' it access. SetInfo must run first: it stores the application entry, name, path and profile, and
''' chooses which button and message to show. Either button calls RunCommand, which enables the
''' existing entry or passes the name and path to AutorizeApp with the profile's authorized
''' applications, then raises Done.
''' </summary>
Public Class Autorization
  Inherits System.Windows.Forms.UserControl

  ''' <summary>
  ''' Existing entry for the application, or Nothing when none exists; this alone decides
  ''' RunCommand's branch.
  ''' </summary>
  Private poAutApp As Object
  Private pofwProfile As Object
  Private pstrName, pstrFilename As String

  Public Event Done()

  Private Sub Autorization_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

  End Sub

  Public Sub RunCommand()
    If Not poAutApp Is Nothing Then
      poAutApp.enabled = True
      RaiseEvent Done()
    Else
      ' Needs the profile stored by SetInfo, since AuthorizedApplications is read from it at run
      ' time.
      AutorizeApp(pstrName, pstrFilename, pofwProfile.AuthorizedApplications)
      RaiseEvent Done()
    End If
  End Sub

  Public Sub SetInfo(ByVal oAutApp As Object, ByVal strName As String, ByVal strFilename As String, ByVal ofwProfile As Object)
    poAutApp = oAutApp
    pofwProfile = ofwProfile
    pstrName = strName
    pstrFilename = strFilename

    ' When an entry exists and is already enabled, neither button is shown and the label text is
    ' left unchanged.
    If oAutApp Is Nothing Then
      Me.cmdPortAdd.Visible = True
      Me.lblInfo.Text = String.Format("Die Anwendung '{0}' ist nicht berechtigt auf das Netzwerk zuzugreifen.{1}" & _
                                      "Zur Nutzung der Anwendung über das Netzwerk muss die Anwendung '{2}' freigegeben werden.", strName, Environment.NewLine, strFilename)
    ElseIf Not oAutApp.Enabled Then
      Me.cmdPortEnable.Visible = True
      Me.lblInfo.Text = String.Format("Die Anwendung '{0}' ist nicht berechtigt auf das Netzwerk zuzugreifen.{1}" & _
                                      "Zur Nutzung der Anwendung über das Netzwerk muss die Anwendung '{2}' freigegeben werden.", strName, Environment.NewLine, strFilename)
    End If

  End Sub

  Private Sub cmdPortAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPortAdd.Click
    RunCommand()
  End Sub

  ''' <summary>
  ''' Both buttons share RunCommand, so the stored entry, not the clicked button, picks the action.
  ''' </summary>
  Private Sub cmdPortEnable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPortEnable.Click
    RunCommand()
  End Sub

End Class
