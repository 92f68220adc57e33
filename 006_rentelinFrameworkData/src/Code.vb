' Wraps stored-procedure and plain-SQL calls behind shared DataService methods and rethrows their
' failures as DataServiceException. DataService builds its connection string lazily from a shared
' ConnectionSettings object and caches it until the settings object is replaced or raises
' Modified. By default that object is loaded from ConnectionSettings.xml beside the calling
' assembly. ParamArray overloads first fetch the procedure's parameter list, fill it by position,
' then pass it to the ArrayList overload, which hands off to SqlHelper. ConnectionSettings reads
' and writes the XML file, storing the password encrypted with RijndaelCrypto.
Imports Microsoft.VisualBasic
Imports System
Imports System.Configuration
Imports System.Collections
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OracleClient
Imports System.Xml
Imports rentelin.Framework.Encryption
Imports System.Reflection
Imports System.IO

Public Class DataService
    ''' <summary>
    ''' Cached connection string; an empty value means ConnectionString must rebuild it from
    ''' ConnectionSettings on its next call.
    ''' </summary>
    Private Shared _ConnectionString As String = ""
    ''' <summary>
    ''' WithEvents makes the Modified handlers below follow whichever object is assigned here,
    ''' including one assigned through the property setter.
    ''' </summary>
    Private Shared WithEvents _ConnectionSettings As ConnectionSettings

    Public Shared Property ConnectionSettings() As ConnectionSettings
        Get
            ' Lazy load: the first read, or the first read after the property is set to Nothing,
            ' builds settings from the XML file next to the calling assembly.
            If _ConnectionSettings Is Nothing Then
                Try
                    _ConnectionSettings = New ConnectionSettings
                Catch ex As System.Configuration.ConfigurationException
                    ' Only configuration errors are rewrapped here; a missing file or XML element
                    ' escapes with its own exception type.
                    Throw New ApplicationException( _
                       "Configuration settings have not been " & _
                       "supplied and they could not be retrieved " & _
                       "by the configuration manager.", ex)
                End Try
            End If

            Return _ConnectionSettings
        End Get

        Set(ByVal Value As ConnectionSettings)
            _ConnectionSettings = Value
            ' Clearing the cache makes ConnectionString read the new object's string on its next
            ' call, so a query never runs with the string of a replaced settings object.
            _ConnectionString = ""
        End Set
    End Property
    ''' <summary>
    ''' Drops the current settings so the next access reloads them from ConnectionSettings.xml.
    ''' </summary>
    Public Sub RefreshConnectionSettings()
        ConnectionSettings = Nothing
    End Sub
    Public Shared ReadOnly Property Type() As String
        Get
            ' Fixed tag matching GetParameter, which creates a SqlParameter.
            Return "SQL"
        End Get
    End Property

    Public Shared Function ConnectionString() As String
        ' Built once and reused; the property setter and the Modified handler are the two places
        ' that change it afterwards.
        If _ConnectionString = "" Then
            _ConnectionString = ConnectionSettings.GetConnectionString
        End If
        Return _ConnectionString
    End Function
    ''' <summary>
    ''' Both steps sit inside the Try, so a count mismatch from LoadParameters surfaces as the inner
    ''' exception of a new DataServiceException naming the procedure.
    ''' </summary>
    Public Shared Function GetParameters(ByVal storedProcedure As String, ByVal ParamArray parameterValues() As Object) As ArrayList
        Try
            ' Gets the parameters
            Dim parameters As ArrayList = GetParameters(storedProcedure)

            ' Load the parameters with the supplied values
            LoadParameters(parameters, parameterValues)

            Return parameters

        Catch ex As Exception
            Throw New DataServiceException("Could not get parameters for stored procedure '" & storedProcedure & "'.", ex)
        End Try
    End Function
    ''' <summary>
    ''' Assigns values by position. Supplying more values than the procedure has parameters throws,
    ''' while supplying fewer is allowed: with three parameters and two values, the first two get
    ''' the values and the third gets DBNull.
    ''' </summary>
    Private Shared Sub LoadParameters(ByVal parameters As ArrayList, ByRef parameterValues() As Object)
        ' Ensures that we have the right number of parameters
        If parameters.Count < parameterValues.Length Then
            Throw New DataServiceException("The stored procedure expects a different number of parameters.")
        End If

        Dim parameter As IDataParameter
        Dim lParameterIndex As Integer
        For Each parameter In parameters
            If lParameterIndex < parameterValues.GetLength(0) Then
                ' assign parameters
                parameter.Value = parameterValues(lParameterIndex)
            ElseIf parameter.ParameterName = "@ODBCVer" Then
                parameter.Value = 3
            Else
                parameter.Value = DBNull.Value
            End If
            lParameterIndex = lParameterIndex + 1
        Next
    End Sub
    ''' <summary>
    ''' Errors come back already wrapped by GetParameters or the ArrayList overload, so no Try is
    ''' needed here.
    ''' </summary>
    Public Shared Function ExecuteDataSet(ByVal storedProcedure As String, ByVal ParamArray parameterValues() As Object) As System.Data.DataSet
        Return ExecuteDataSet(storedProcedure, GetParameters(storedProcedure, parameterValues))
    End Function
    Public Shared Function ExecuteReader(ByVal storedProcedure As String, ByVal ParamArray parameterValues() As Object) As IDataReader
        Dim datareader As IDataReader

        Try
            ' Failures from the inner overload are already DataServiceExceptions, so they end up
            ' nested one level deeper here.
            Return ExecuteReader(storedProcedure, GetParameters(storedProcedure, parameterValues))
        Catch ex As Exception
            CloseDataReader(datareader)
            Throw New DataServiceException("Could not return an IDataReader from stored procedure '" & storedProcedure & "'.", ex)
        End Try
    End Function
    Protected Shared Sub RequireRecords(ByRef dataReader As IDataReader)
        Try
        Catch ex As InvalidOperationException
            Throw New DataServiceException("The data reader contains no records.")
        End Try
    End Sub
    ''' <summary>
    ''' Dispose on an IDataReader also closes it; the caller's variable still holds the disposed
    ''' reader afterwards.
    ''' </summary>
    Protected Shared Sub CloseDataReader(ByRef dataReader As IDataReader)

        ' Closes the data reader
        If Not dataReader Is Nothing Then
            dataReader.Dispose()
        End If

    End Sub
    Public Shared Function ExecuteNonQuery(ByVal storedProcedure As String, ByVal ParamArray parameterValues() As Object) As Integer
        Try
            ' A failure from GetParameters or the inner overload is wrapped again, giving nested
            ' DataServiceExceptions.
            Return ExecuteNonQuery(storedProcedure, GetParameters(storedProcedure, parameterValues))
        Catch ex As Exception
            Throw New DataServiceException("Could not execute stored procedure '" & storedProcedure & "'.", ex)
        End Try
    End Function
    Public Shared Function ExecuteScalar(ByVal storedProcedure As String, ByVal ParamArray parameterValues() As Object) As Object
        Return ExecuteScalar(storedProcedure, GetParameters(storedProcedure, parameterValues))
    End Function

    ''' <summary>
    ''' Returns a new unattached SqlParameter that callers can add to a list passed to the ArrayList
    ''' overloads.
    ''' </summary>
    Public Shared Function GetParameter() As IDataParameter
        Return New SqlParameter
    End Function
    ''' <summary>
    ''' Every ParamArray overload reaches the database through this call before LoadParameters fills
    ''' the returned list.
    ''' </summary>
    Public Shared Function GetParameters(ByVal storedProcedure As String) As ArrayList
        Try
            ' Gets the parameters, discovering them if necessary
            Return SqlHelperParameterCache.GetSpParameterSet(ConnectionString, storedProcedure, False)
        Catch ex As Exception
            Throw New DataServiceException("Could not get parameters for stored procedure '" & storedProcedure & "'.", ex)
        End Try
    End Function
    ''' <summary>
    ''' parameters is normally the list from GetParameters after LoadParameters has filled it.
    ''' </summary>
    Public Shared Function ExecuteDataSet(ByVal storedProcedure As String, ByRef parameters As ArrayList) As System.Data.DataSet
        Try
            Return SqlHelper.ExecuteDataset(ConnectionString, CommandType.StoredProcedure, storedProcedure, parameters)
        Catch ex As Exception
            Throw New DataServiceException("Could not execute stored procedure '" & storedProcedure & "'.", ex)
        End Try
    End Function
    ''' <summary>
    ''' Runs sql as literal text with no parameters, so any values must already be embedded in the
    ''' string by the caller.
    ''' </summary>
    Public Shared Function ExecuteDataSet(ByVal sql As String) As System.Data.DataSet
        Try
            Return SqlHelper.ExecuteDataset(ConnectionString, CommandType.Text, sql)
        Catch ex As Exception
            Throw New DataServiceException("Could not execute sql statement '" & sql & "'.", ex)
        End Try
    End Function
    Public Shared Function ExecuteReader(ByVal storedProcedure As String, ByRef parameters As ArrayList) As IDataReader
        Dim datareader As IDataReader

        Try
            ' On success the reader is returned open and the caller must close it, for example
            ' through CloseDataReader; it is disposed here only when something fails.
            datareader = SqlHelper.ExecuteReader(ConnectionString, CommandType.StoredProcedure, storedProcedure, parameters)
            RequireRecords(datareader)
            Return datareader
        Catch ex As Exception
            CloseDataReader(datareader)
            Throw New DataServiceException("Could not return an IDataReader from stored procedure '" & storedProcedure & "'.", ex)
        End Try
    End Function
    Public Shared Function ExecuteReader(ByVal sql As String) As IDataReader
        Dim datareader As IDataReader

        Try
            ' Same contract as the stored-procedure overload: the caller owns and closes the
            ' returned reader.
            datareader = SqlHelper.ExecuteReader(ConnectionString, CommandType.Text, sql)
            RequireRecords(datareader)
            Return datareader
        Catch ex As Exception
            CloseDataReader(datareader)
            Throw New DataServiceException("Could not return an IDataReader from stored procedure '" & sql & "'.", ex)
        End Try
    End Function
    Public Shared Function ExecuteNonQuery(ByVal storedProcedure As String, ByRef parameters As ArrayList) As Integer
        Try
            ' Returns the count SqlHelper reports for the executed procedure.
            Return SqlHelper.ExecuteNonQuery(ConnectionString, CommandType.StoredProcedure, storedProcedure, parameters)
        Catch ex As Exception
            Throw New DataServiceException("Could not execute stored procedure '" & storedProcedure & "'.", ex)
        End Try
    End Function
    Public Shared Function ExecuteNonQuery(ByVal sql As String) As Integer
        Try
            Return SqlHelper.ExecuteNonQuery(ConnectionString, CommandType.Text, sql)
        Catch ex As Exception
            Throw New DataServiceException("Could not execute sql statement '" & sql & "'.", ex)
        End Try
    End Function
    Public Shared Function ExecuteScalar(ByVal storedProcedure As String, ByRef parameters As ArrayList) As Object
        Try
            ' Returns whatever single value SqlHelper reads from the result.
            Return SqlHelper.ExecuteScalar(ConnectionString, CommandType.StoredProcedure, storedProcedure, parameters)
        Catch ex As Exception
            Throw New DataServiceException("Could not execute stored procedure '" & storedProcedure & "'.", ex)
        End Try
    End Function
    Public Shared Function ExecuteScalar(ByVal sql As String) As Object
        Try
            Return SqlHelper.ExecuteScalar(ConnectionString, CommandType.Text, sql)
        Catch ex As Exception
            Throw New DataServiceException("Could not execute sql statement '" & sql & "'.", ex)
        End Try
    End Function
    ''' <summary>
    ''' Names of 30 characters or fewer pass through unchanged; longer ones are replaced by the
    ''' decimal text of their hash code with a minus sign turned into "n", so a hash of -123456789
    ''' gives "n123456789".
    ''' </summary>
    Public Shared Function GetShortProcedureName(ByVal longName As String) As String
        '
        ' To truncate the name of a procedure if it is >30 characters.
        ' The actual value is being used to look up existing procedures.
        '

        If longName.Length > 30 Then
            Return Replace(longName.GetHashCode.ToString, "-", "n")
        Else
            Return longName
        End If


    End Function
    ''' <summary>
    ''' Keeps the cached string in step with the settings object; the setters regenerate
    ''' GetConnectionString before raising Modified, so the value read here is already current.
    ''' </summary>
    Private Shared Sub _ConnectionSettings_Modified() Handles _ConnectionSettings.Modified
        _ConnectionString = _ConnectionSettings.GetConnectionString
    End Sub

    Private Shared Sub _ConnectionSettings_Modified1() Handles _ConnectionSettings.Modified
    End Sub

End Class

''' <summary>
''' Holds server, database, credentials and timeout, turns them into a connection string, and can
''' write them back to the XML file they came from.
''' </summary>
<Serializable()> _
Public Class ConnectionSettings
    ''' <summary>
    ''' Stays empty when built from an XmlDocument or from explicit values, which makes Save return
    ''' without writing.
    ''' </summary>
    Private strConPath As String = ""
    Private _Server As String
    Private _Database As String
    Private _User As String
    Private _Password As String
    Private _TimeOut As Integer
    ''' <summary>
    ''' Public field filled only by GenConnectionString; DataService reads it as the connection
    ''' string.
    ''' </summary>
    Public GetConnectionString As String
    ''' <summary>
    ''' Raised by the Server, Database, User and Password setters, only after an actual change and
    ''' after the string is regenerated.
    ''' </summary>
    Public Event Modified()


    Public Sub New()
        ' The file is looked for in the directory of the assembly that calls this constructor.
        Dim oFile As FileInfo = New FileInfo(System.Reflection.Assembly.GetCallingAssembly.Location)
        strConPath = oFile.Directory.FullName & "\ConnectionSettings.xml"


        LoadXmlConnectionSettings(strConPath)
        GenConnectionString()

    End Sub
    Public Sub New(ByVal XMLConnection As XmlDocument)
        ' No path is kept, so Save does nothing for settings built this way.
        LoadXmlConnectionSettings(XMLConnection)
        GenConnectionString()
    End Sub
    Public Sub New(ByVal strConfigPath As String)
        LoadXmlConnectionSettings(strConfigPath)
        strConPath = strConfigPath
        GenConnectionString()

    End Sub

    ''' <summary>
    ''' No file is involved, so Save does nothing; a Nothing or empty user selects integrated
    ''' security in GenConnectionString.
    ''' </summary>
    Public Sub New(ByVal server As String, _
    ByVal database As String, _
    ByVal user As String, _
    ByVal password As String, _
    ByVal timeOut As Integer)
        _Server = server
        _Database = database
        _User = user
        _Password = password
        _TimeOut = timeOut
        GenConnectionString()
    End Sub

    ' This is the section of the configuration file representing 
    ' the custom settings.
    Friend Shared ReadOnly Property ConfigurationSection() As String
        Get
            ' The same section name is written out literally in the node chains used by Save and
            ' LoadXmlConnectionSettings.
            Return "Data.ConnectionSettings"
        End Get
    End Property

    Public Property Server() As String
        Get
            Return Me._Server
        End Get
        Set(ByVal Value As String)
            ' Assigning an equal value leaves the string untouched and raises no event.
            If Me._Server <> Value Then
                Me._Server = Value
                Me.GenConnectionString()
                RaiseEvent Modified()
            End If
        End Set
    End Property

    Public Property Database() As String
        Get
            Return Me._Database
        End Get
        Set(ByVal Value As String)
            If Me._Database <> Value Then
                Me._Database = Value
                Me.GenConnectionString()
                RaiseEvent Modified()
            End If
        End Set
    End Property

    Public Property User() As String
        Get
            Return Me._User
        End Get
        Set(ByVal Value As String)
            If Me._User <> Value Then
                Me._User = Value
                Me.GenConnectionString()
                RaiseEvent Modified()
            End If
        End Set
    End Property

    Public Property Password() As String
        Get
            Return Me._Password
        End Get
        Set(ByVal Value As String)
            If Me._Password <> Value Then
                Me._Password = Value
                Me.GenConnectionString()
                RaiseEvent Modified()
            End If
        End Set
    End Property

    Public Property TimeOut() As Integer
        Get
            Return Me._TimeOut
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other setters, this neither regenerates GetConnectionString nor raises
            ' Modified, so a new timeout appears in the string only at the next
            ' GenConnectionString call.
            Me._TimeOut = Value
        End Set
    End Property

    ''' <summary>
    ''' Produces the same encrypted form that Save writes to the EncryptedPassword element.
    ''' </summary>
    Public Function GetPasswordCrypt() As String
        Return GetEncrypt(Me._Password)
    End Function

    Public Sub Save()

        If strConPath = "" Then
            Exit Sub
        End If

        Dim XmlSettings As New Xml.XmlDocument
        ' The existing file is reloaded and edited in place, so other content in it is kept; the
        ' file and every element in the node chain must already exist.
        XmlSettings.Load(strConPath)

        Dim xmlNode As XmlNode = XmlSettings.SelectSingleNode("configuration").SelectSingleNode("Data.ConnectionSettings").SelectSingleNode("XmlSerializerSection").SelectSingleNode("ConnectionSettings")

        xmlNode.SelectSingleNode("Server").InnerText = Me._Server
        xmlNode.SelectSingleNode("Database").InnerText = Me._Database
        xmlNode.SelectSingleNode("User").InnerText = Me._User
        ' Only these four values are written; TimeOut is not stored, so a reload falls back to the
        ' default timeout.
        xmlNode.SelectSingleNode("EncryptedPassword").InnerText = GetEncrypt(Me._Password)
        XmlSettings.Save(strConPath)

    End Sub 'Save
    ''' <summary>
    ''' Sets GetConnectionString rather than returning a value. With an empty User, Database
    ''' "Sales", Server "db1" and TimeOut 15 it yields "Integrated Security=True;initial
    ''' catalog=Sales;data source=db1;Connection Timeout=15".
    ''' </summary>
    Public Function GenConnectionString() As String
        If Me._User = "" Then
            Me.GetConnectionString = "Integrated Security=True;initial catalog=" & Me._Database & ";data source=" & Me._Server & ";Connection Timeout=" & Me._TimeOut
        Else
            ' The plain password is embedded in the string, while the file copy stays encrypted.
            Me.GetConnectionString = "user id=" & Me._User & ";password=" & Me._Password & ";initial catalog=" & Me._Database & ";data source=" & Me._Server & ";Connection Timeout=" & Me._TimeOut
        End If


    End Function

    ''' <summary>
    ''' Loads the file, then defers to the XmlDocument overload; a missing or malformed file throws
    ''' from XmlDocument.Load.
    ''' </summary>
    Public Sub LoadXmlConnectionSettings(ByVal strXmlSettingsPath As String)
        Dim XmlSettings As New Xml.XmlDocument
        XmlSettings.Load(strXmlSettingsPath)
        LoadXmlConnectionSettings(XmlSettings)
        Exit Sub


    End Sub
    Public Sub LoadXmlConnectionSettings(ByVal oXml As XmlDocument)


        ' SelectSingleNode returns Nothing for a missing element, so any gap in this chain or in
        ' the elements below ends in a NullReferenceException.
        Dim xmlNode As XmlNode = oXml.SelectSingleNode("configuration").SelectSingleNode("Data.ConnectionSettings").SelectSingleNode("XmlSerializerSection").SelectSingleNode("ConnectionSettings")
        Me._Server = xmlNode.SelectSingleNode("Server").InnerText
        Me._Database = xmlNode.SelectSingleNode("Database").InnerText
        Me._User = xmlNode.SelectSingleNode("User").InnerText
        ' The file holds only the encrypted form; it is decrypted here and kept in memory as plain
        ' text.
        Me._Password = GetDecrypt(xmlNode.SelectSingleNode("EncryptedPassword").InnerText)
        ' A timeout already set is kept; otherwise it takes SqlConnectionStringBuilder's default
        ' ConnectTimeout, since the file carries no timeout.
        If Me._TimeOut = 0 Then Me._TimeOut = New SqlConnectionStringBuilder().ConnectTimeout


    End Sub
    Private Function GetEncrypt(ByVal strValue As String) As String
        ' Built with the same two arguments as in GetDecrypt, so values written by Save can be
        ' read back by LoadXmlConnectionSettings.
        Dim oRijndaelCrypto As New RijndaelCrypto("ENCRYPTION-KEY-PLACEHOLDER", "ENCRYPTION-IV-PLACEHOLDER")
        Return oRijndaelCrypto.Encrypt(strValue)
    End Function
    Private Function GetDecrypt(ByVal strValue As String) As String
        Dim oRijndaelCrypto As New RijndaelCrypto("ENCRYPTION-KEY-PLACEHOLDER", "ENCRYPTION-IV-PLACEHOLDER")
        Return oRijndaelCrypto.Decrypt(strValue)
    End Function
End Class

''' <summary>
''' Exposes only a read-only integer Id.
''' </summary>
Public Interface IParent
    ReadOnly Property Id() As Integer
End Interface 'IParent

''' <summary>
''' Contract for objects that can save, delete, delete with an integer replacement, and refresh
''' themselves.
''' </summary>
Public Interface IPersistable
    Sub Save()
    Sub Delete()
    Sub Delete(ByVal replacement As Integer)
    Sub Refresh()
End Interface 'IPersistable
