Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.SecurityController.Interface.BusinessEntities

Namespace SecurityController.Interface.Services

    ''' <summary>How far a permission reaches: nowhere, the user's own local agency, or the whole state.</summary>
    Public Enum Level
        None
        LocalAgency
        Statewide
    End Enum

    ''' <summary>
    ''' The current user's rights at the current clinic, by system area and unit. A laId asks about
    ''' a record of that local agency. Lookups give Nothing where no permission exists.
    ''' </summary>
    Public Interface ISecurityService
        Function CanIAccessSystemAreas(area As String) As Boolean
        Function GetMyPermission(area As String, unit As String) As Permission
        Function GetUnitPermission(unit As String) As IUnitAccess
        Function GetUnitPermission(unit As String, laId As Guid) As IUnitAccess
        Function GetUnitPermission(area As String, unit As String) As IUnitAccess
        Function GetUnitPermission(area As String, unit As String, laId As Guid) As IUnitAccess
        Function GetUpdatePermissionLevel(unit As String) As Level
        Function GetViewPermissionLevel(unit As String) As Level
        Function GetExecutePermissionLevel(area As String, unit As String) As Level
        ''' <summary>Drops the permissions held so the next lookup asks again.</summary>
        Sub ResetSecurity()
    End Interface

End Namespace

Namespace SecurityController.Interface.BusinessEntities

    Public Class Permission
        Implements IUnitAccess

        Public Property CanAccess As Boolean Implements IUnitAccess.CanAccess
        Public Property CanEnable As Boolean
        Public Property CanUpdate As Boolean
    End Class

End Namespace
