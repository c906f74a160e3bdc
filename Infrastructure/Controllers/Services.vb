Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities
Imports TALMEBEX.SystemParameterController.Interface.BusinessEntities

Namespace SystemParameterController.Interface.Services
    Public Interface ISystemParameterService
        ''' <summary>Never Nothing: an unknown name gives a parameter whose CharacterValue is Nothing.</summary>
        Function GetSystemParameter(name As String) As cSystemParameter
    End Interface
End Namespace

Namespace SystemParameterController.Interface.BusinessEntities
    Public Class cSystemParameter
        Public Property CharacterValue As String
    End Class
End Namespace

Namespace ErrorMessageController.Interface.Services
    Public Interface IErrorMessageService
        ''' <summary>A new message each call, or Nothing for an unknown code.</summary>
        Function GetErrorMessage(code As Integer) As cErrorMessage
    End Interface
End Namespace

Namespace ErrorMessageController.Interface.BusinessEntities
    ''' <summary>A message whose MessageBoxType is Nothing or MessageBoxIcon.Error (16) blocks the user.</summary>
    Public Class cErrorMessage
        Public Property PublicErrorDc As String
        Public Property MessageBoxType As Integer?
    End Class
End Namespace

Namespace LoginController.Interface.Services
    Public Interface ILoginService
        Function GetStfpID() As Guid
        Function GetUserName(staffId As Guid) As String
    End Interface
End Namespace

Namespace UIOutPutController.Interface.Services
    ''' <summary>Renders the report of a key with its parameters.</summary>
    Public Interface IUIOutputService
        Sub PrintUIOutput(key As Byte, parameters As Hashtable)
        Sub PrintUIOutput(key As Byte, parameters As Dictionary(Of Object, Object), landscape As Boolean)
    End Interface
End Namespace

Namespace CacheConfigController.Interface.Services
    Public Interface ICacheConfigService
        ''' <summary>Refreshes the local copy of the vendor-management lookup data.</summary>
        Sub GetVMCache()
    End Interface
End Namespace
