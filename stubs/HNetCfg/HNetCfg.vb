' Stand-in for the Windows Firewall's COM objects HNetCfg.FwMgr, HNetCfg.FwOpenPort and
' HNetCfg.FwAuthorizedApplication, which the program makes by CreateObject through their ProgIds.
' The firewall (on or off, its globally open ports and its authorized programs) is kept in the XML
' file named by HNETCFG_STATE (else HNetCfg.xml in the local application data folder): each
' CurrentProfile reads it, each change writes it.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Xml.Serialization

<ProgId("HNetCfg.FwMgr")> Public Class FwMgr
    Public ReadOnly Property LocalPolicy As New FwPolicy
End Class

Public Class FwPolicy
    Public ReadOnly Property CurrentProfile As FwProfile
        Get
            Return FwProfile.Load()
        End Get
    End Property
End Class

Public Class FwProfile
    Public FirewallEnabled As Boolean = True
    Public ExceptionsNotAllowed As Boolean
    Public GloballyOpenPorts As New FwExceptions
    Public AuthorizedApplications As New FwExceptions
    ''' <summary>The firewall's own services; this one has none.</summary>
    <XmlIgnore()> Public Services As New ArrayList

    Private Shared ReadOnly Serializer As New XmlSerializer(GetType(FwProfile))

    Private Shared ReadOnly Property StateFile As String
        Get
            Dim f As String = Environment.GetEnvironmentVariable("HNETCFG_STATE")
            If String.IsNullOrEmpty(f) Then f = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "HNetCfg.xml")
            Return f
        End Get
    End Property

    Friend Shared Function Load() As FwProfile
        Dim p As New FwProfile
        If File.Exists(StateFile) Then
            Using r As New StreamReader(StateFile)
                p = CType(Serializer.Deserialize(r), FwProfile)
            End Using
        End If
        For Each l As FwExceptions In {p.GloballyOpenPorts, p.AuthorizedApplications}
            l.Profile = p
            For Each e As FwException In l
                e.Profile = p
            Next
        Next
        Return p
    End Function

    Friend Sub Save()
        Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(StateFile)))
        Using w As New StreamWriter(StateFile)
            Serializer.Serialize(w, Me)
        End Using
    End Sub
End Class

''' <summary>
''' The open ports or the authorized programs of a profile. Add puts an exception in place of one
''' with the same key (port and protocol, or program file), as the firewall holds one per key.
''' </summary>
Public Class FwExceptions
    Inherits ObjectModel.Collection(Of FwException)

    Friend Profile As FwProfile

    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As FwException)
        For i As Integer = 0 To Count - 1
            If String.Equals(Me(i).Key, item.Key, StringComparison.OrdinalIgnoreCase) Then
                RemoveAt(i)
                index = i
                Exit For
            End If
        Next
        MyBase.InsertItem(index, item)
        If Profile IsNot Nothing Then
            item.Profile = Profile
            Profile.Save()
        End If
    End Sub
End Class

<XmlInclude(GetType(FwOpenPort)), XmlInclude(GetType(FwAuthorizedApplication))>
Public MustInherit Class FwException
    Friend Profile As FwProfile
    Private m_Enabled As Boolean

    Public Property Name As String
    Public Property IpVersion As Integer
    Public Property Scope As Integer

    Public Property Enabled As Boolean
        Get
            Return m_Enabled
        End Get
        Set(ByVal value As Boolean)
            m_Enabled = value
            If Profile IsNot Nothing Then Profile.Save()
        End Set
    End Property

    Friend MustOverride ReadOnly Property Key As String
End Class

<ProgId("HNetCfg.FwOpenPort")> Public Class FwOpenPort
    Inherits FwException

    Public Property Port As Integer
    Public Property Protocol As Integer

    Friend Overrides ReadOnly Property Key As String
        Get
            Return Port & "/" & Protocol
        End Get
    End Property
End Class

<ProgId("HNetCfg.FwAuthorizedApplication")> Public Class FwAuthorizedApplication
    Inherits FwException

    Public Property ProcessImageFileName As String

    Friend Overrides ReadOnly Property Key As String
        Get
            Return ProcessImageFileName
        End Get
    End Property
End Class
