''' <summary>
''' Implementations are created by the type name "rentelin.melbedor.sms.&lt;name&gt;.Provider". Send
''' receives the international number, or "" for short input.
''' </summary>
Public Interface SMSProvider


    'friendly name of the provider
    ReadOnly Property Name() As String

    'short information about official website or company information
    ReadOnly Property Description() As String

    'name of provider
    ReadOnly Property Manufactor() As String

    'address to provider website
    ReadOnly Property WebInformation() As String

    ''' <summary>
    ''' Used as the dialog's maximum length; 0 means no limit.
    ''' </summary>
    ReadOnly Property MaxSize() As Integer

    ''' <summary>
    ''' Every character the user may type, including control keys.
    ''' </summary>
    ReadOnly Property CharTable() As String

    'name of dll (only provider,language....)
    ReadOnly Property ProviderDllName() As String

    'login as string
    Property Login() As String

    'password as string
    Property Password() As String

    'Property FromNumber
    Property FromNumber() As String

    'absolute path to correct method
    Property ExecPath() As String

    'send message
    Sub Send(ByVal Number As String, ByVal Message As String)

End Interface
