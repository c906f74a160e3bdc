' Shared, process-wide presenter settings: two context keys for moving to another unit of work or
' functional area, plus read-only mode, unit access, a survey vendor, status bar labels and action
' and violation flags. All of these are Shared, so every presenter reads and writes the same
' values. The Boolean flags stay False until something sets them.
Imports TALMEBEX.Infrastructure.Interface

Namespace Constants
    Public Class Presenter

        '----------------------
        'Presenter Class Constants
        '----------------------
        Public Const NextUnitOfWork As String = "NextUnitOfWork"
        Public Const NextFunctionalArea As String = "NextFunctionalArea"

        '----------------------
        'Presenter Class variables
        '----------------------
        Private Shared _IsReadOnly As Boolean
        ''' <summary>
        ''' A single flag for every view, so switching it on affects all presenters at once, not
        ''' only the one that set it.
        ''' </summary>
        Public Shared Property IsReadOnly() As Boolean
            Get
                Return _IsReadOnly
            End Get
            Set(value As Boolean)
                _IsReadOnly = value
            End Set
        End Property

        Private Shared _unitAccess As IUnitAccess
        ''' <summary>
        ''' A public shared field with no property wrapper; any code can replace it directly, and it
        ''' stays Nothing until assigned.
        ''' </summary>
        Public Shared _surveyVendor As TALMEBEX.Infrastructure.Interface.BusinessEntities.cWICBusinessObject

        Public Shared Property UnitAccess() As IUnitAccess
            Get
                Return _unitAccess
            End Get
            Set(ByVal value As IUnitAccess)
                _unitAccess = value
            End Set
        End Property

        Private Shared _statusBarLabels As Hashtable
        ''' <summary>
        ''' Created on the first get, so callers never receive Nothing. Setting it to Nothing means
        ''' the next get starts again with an empty table.
        ''' </summary>
        Public Shared Property StatusBarLabels() As Hashtable
            Get
                If _statusBarLabels Is Nothing Then
                    _statusBarLabels = New Hashtable()
                End If
                Return _statusBarLabels
            End Get
            Set(value As Hashtable)
                _statusBarLabels = value
            End Set
        End Property

        Private Shared _actionsCanExecute As Boolean
        Public Shared Property ActionsCanExecute() As Boolean
            Get
                Return _actionsCanExecute
            End Get
            Set(value As Boolean)
                _actionsCanExecute = value
            End Set
        End Property

        Private Shared _violationsCanExecute As Boolean
        Public Shared Property ViolationsCanExecute() As Boolean
            Get
                Return _violationsCanExecute
            End Get
            Set(value As Boolean)
                _violationsCanExecute = value
            End Set
        End Property

    End Class
End Namespace
