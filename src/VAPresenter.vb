' Generic presenter base that adds a cached lookup of the default area code from the system
' parameter service and drops its references on dispose.
Imports TALMEBEX.SystemParameterController.Interface
Imports TALMEBEX.SystemParameterController.Interface.BusinessEntities

Public MustInherit Class VAPresenter(Of TView)
    Inherits BasePresenter(Of TView)

    Private _defaultAreaCode As cSystemParameter

    Protected Sub New()
        MyBase.New()
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        MyBase.Dispose(disposing)
        ' Clearing the cached parameter and the service reference on dispose means they are no
        ' longer held after the presenter is disposed.
        If disposing Then
            _defaultAreaCode = Nothing
            _systemParameterService = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Reads the "System.DefaultAreaCode" parameter on the first call and caches it for later
    ''' calls. A missing character value becomes an empty string; otherwise it is trimmed, so " 612
    ''' " is returned as "612". The trimmed text is written back into the cached parameter object
    ''' itself.
    ''' </summary>
    Protected Function GetDefaultAreaCode() As String
        If _defaultAreaCode Is Nothing Then
            Dim parameterName As String = "System.DefaultAreaCode"
            _defaultAreaCode = _systemParameterService.GetSystemParameter(parameterName)
            'set to String.Empty if nothing
            If _defaultAreaCode.CharacterValue Is Nothing Then
                _defaultAreaCode.CharacterValue = String.Empty
            Else
                'trim blanks
                _defaultAreaCode.CharacterValue = _defaultAreaCode.CharacterValue.Trim()
            End If
        End If
        Return _defaultAreaCode.CharacterValue
    End Function

End Class
