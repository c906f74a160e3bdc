' Stand-ins for the program's back-end services, answering from ServerData: security and login,
' the lookups and their local cache, and the report renderer. Also the host's module catalog.
Imports System.Configuration
Imports Microsoft.Practices.CompositeUI.Configuration
Imports Microsoft.Practices.CompositeUI.Services
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Library.Services
Imports TALMEBEX.SecurityController.Interface.Services
Imports TALMEBEX.SecurityController.Interface.BusinessEntities
Imports TALMEBEX.LoginController.Interface.Services
Imports TALMEBEX.SystemParameterController.Interface.Services
Imports TALMEBEX.SystemParameterController.Interface.BusinessEntities
Imports TALMEBEX.ErrorMessageController.Interface.Services
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities
Imports TALMEBEX.CodeController.Interface.Services
Imports TALMEBEX.CodeController.Interface.BusinessEntities
Imports TALMEBEX.CodeController.Interface.CodeNames
Imports TALMEBEX.FoodRuleController.Interface.Services
Imports TALMEBEX.FoodRuleController.Interface.BusinessEntities
Imports TALMEBEX.LAClinicCountiesController.Interface.Services
Imports TALMEBEX.LAClinicCountiesController.Interface.BusinessEntities
Imports TALMEBEX.PeerGroupController.Interface.Services
Imports TALMEBEX.PeerGroupController.Interface.BusinessEntities
Imports TALMEBEX.VendorManagementController.Interface.Services
Imports TALMEBEX.VendorManagementController.Interface.BusinessEntities
Imports TALMEBEX.CacheConfigController.Interface.Services
Imports TALMEBEX.UIOutPutController.Interface.Services

''' <summary>
''' Security and login stand-in. The user's rights are the Permission rows of the login's clinic:
''' the row of the unit, else the area's "*" row; View, Update and Execute give a Level. A
''' LocalAgency level reaches only records of the clinic's own agency. The rows are held until
''' ResetSecurity.
''' </summary>
Public Class SessionServices
    Implements ISecurityService, ILoginService

    Private ReadOnly _server As ServerData
    Private _clinic As XElement

    Public Sub New(server As ServerData)
        _server = server
    End Sub

    Private Function Clinic() As XElement
        If _clinic Is Nothing Then _clinic = _server.Clinic
        Return _clinic
    End Function

    Private Function Row(area As String, unit As String) As XElement
        Dim rows = Clinic().<Permission>.Where(Function(p) area Is Nothing OrElse p.@Area = area)
        Return If(rows.FirstOrDefault(Function(p) p.@Unit = unit), rows.FirstOrDefault(Function(p) p.@Unit = "*"))
    End Function

    Private Shared Function LevelOf(row As XElement, kind As String) As Level
        If row Is Nothing OrElse row.Attribute(kind) Is Nothing Then Return Level.None
        Return CType([Enum].Parse(GetType(Level), row.Attribute(kind).Value), Level)
    End Function

    Private Function Permission(area As String, unit As String, laId As Guid?) As Permission
        Dim r = Row(area, unit)
        If r Is Nothing Then Return Nothing
        Dim view = LevelOf(r, "View")
        Return New Permission With {
            .CanEnable = view <> Level.None,
            .CanAccess = view = Level.Statewide OrElse (view = Level.LocalAgency AndAlso (Not laId.HasValue OrElse laId.Value = New Guid(Clinic().@LA_ID))),
            .CanUpdate = LevelOf(r, "Update") <> Level.None}
    End Function

    Public Function CanIAccessSystemAreas(area As String) As Boolean Implements ISecurityService.CanIAccessSystemAreas
        Return Clinic().@Areas.Split(" "c).Contains(area)
    End Function

    Public Function GetMyPermission(area As String, unit As String) As Permission Implements ISecurityService.GetMyPermission
        Return Permission(area, unit, Nothing)
    End Function

    Public Function GetUnitPermission(unit As String) As IUnitAccess Implements ISecurityService.GetUnitPermission
        Return Permission(Nothing, unit, Nothing)
    End Function

    Public Function GetUnitPermission(unit As String, laId As Guid) As IUnitAccess Implements ISecurityService.GetUnitPermission
        Return Permission(Nothing, unit, laId)
    End Function

    Public Function GetUnitPermission(area As String, unit As String) As IUnitAccess Implements ISecurityService.GetUnitPermission
        Return Permission(area, unit, Nothing)
    End Function

    Public Function GetUnitPermission(area As String, unit As String, laId As Guid) As IUnitAccess Implements ISecurityService.GetUnitPermission
        Return Permission(area, unit, laId)
    End Function

    Public Function GetUpdatePermissionLevel(unit As String) As Level Implements ISecurityService.GetUpdatePermissionLevel
        Return LevelOf(Row(Nothing, unit), "Update")
    End Function

    Public Function GetViewPermissionLevel(unit As String) As Level Implements ISecurityService.GetViewPermissionLevel
        Return LevelOf(Row(Nothing, unit), "View")
    End Function

    Public Function GetExecutePermissionLevel(area As String, unit As String) As Level Implements ISecurityService.GetExecutePermissionLevel
        Return LevelOf(Row(area, unit), "Execute")
    End Function

    Public Sub ResetSecurity() Implements ISecurityService.ResetSecurity
        _clinic = Nothing
    End Sub

    Public Function GetStfpID() As Guid Implements ILoginService.GetStfpID
        Return New Guid(_server.Data.<Staff>.@ID)
    End Function

    Public Function GetUserName(staffId As Guid) As String Implements ILoginService.GetUserName
        Return _server.Data.<Staff>.Where(Function(s) s.@ID = staffId.ToString()).Select(Function(s) s.@Name).FirstOrDefault()
    End Function
End Class

''' <summary>
''' Lookup stand-in: system parameters, error messages, codes, food rules, local agencies, peer
''' groups and vendor lists, read from the local cache that GetVMCache refreshes.
''' </summary>
Public Class LookupServices
    Implements ISystemParameterService, IErrorMessageService, ICodeService, IFoodRuleService, ILocalAgencyService,
               IPeerGroupService, IVendorService, ICacheConfigService

    Private ReadOnly _server As ServerData

    Public Sub New(server As ServerData)
        _server = server
    End Sub

    Private Function All(Of T As New)(withBlank As Boolean, activeOnly As Boolean) As ClientList(Of T)
        Return _server.List(Of T)(_server.Rows(Of T)(), withBlank, activeOnly)
    End Function

    Public Sub GetVMCache() Implements ICacheConfigService.GetVMCache
        _server.RefreshCache()
    End Sub

    Public Function GetSystemParameter(name As String) As cSystemParameter Implements ISystemParameterService.GetSystemParameter
        Return New cSystemParameter With {.CharacterValue = _server.Parameter(name)}
    End Function

    Public Function GetErrorMessage(code As Integer) As cErrorMessage Implements IErrorMessageService.GetErrorMessage
        Return _server.Rows(Of cErrorMessage)().Where(Function(m) m.@Code = code.ToString()).Select(Function(m) ServerData.Fill(Of cErrorMessage)(m)).FirstOrDefault()
    End Function

    Private Function Codes(type As CodeType) As IEnumerable(Of XElement)
        Return _server.Rows(Of cCode)().Where(Function(c) c.@Type = type.ToString())
    End Function

    Public Function GetCodeList(type As CodeType, withBlank As Boolean, activeOnly As Boolean) As cCodeGroup Implements ICodeService.GetCodeList
        Return New cCodeGroup With {.cCodeList = _server.List(Of cCode)(Codes(type), withBlank, activeOnly)}
    End Function

    Public Function GetCodeDescription(codeType As Integer, codeValue As String) As String Implements ICodeService.GetCodeDescription
        Return If(Codes(CType(codeType, CodeType)).Where(Function(c) c.@Value = codeValue).Select(Function(c) c.@Description).FirstOrDefault(), String.Empty)
    End Function

    ''' <summary>Only containers that have detail products.</summary>
    Public Function GetContainersWithDetailproduct(activeOnly As Boolean, withBlank As Boolean) As ClientList(Of cProdContainerReadOnly) Implements IFoodRuleService.GetContainersWithDetailproduct
        Dim products = _server.Rows(Of cDetailProductReadOnly)()
        Return _server.List(Of cProdContainerReadOnly)(_server.Rows(Of cProdContainerReadOnly)().Where(Function(c) products.Any(Function(d) d.@Container = c.@ID)), withBlank, activeOnly)
    End Function

    Public Function GetDetailProducts(containerId As Guid, activeOnly As Boolean, withBlank As Boolean) As ClientList(Of cDetailProductReadOnly) Implements IFoodRuleService.GetDetailProducts
        Return _server.List(Of cDetailProductReadOnly)(_server.Rows(Of cDetailProductReadOnly)().Where(Function(d) d.@Container = containerId.ToString()), withBlank, activeOnly)
    End Function

    Public Function GetAllDetailProducts(withBlank As Boolean) As ClientList(Of cDetailProductReadOnly) Implements IFoodRuleService.GetAllDetailProducts
        Return All(Of cDetailProductReadOnly)(withBlank, False)
    End Function

    Public Function GetFoodCategories(activeOnly As Boolean, withBlank As Boolean) As ClientList(Of cFoodCategoryReadOnly) Implements IFoodRuleService.GetFoodCategories
        Return All(Of cFoodCategoryReadOnly)(withBlank, activeOnly)
    End Function

    Public Function GetProducts(activeOnly As Boolean, withBlank As Boolean) As ClientList(Of cProductReadOnly) Implements IFoodRuleService.GetProducts
        Return All(Of cProductReadOnly)(withBlank, activeOnly)
    End Function

    Public Function GetLocalAgencies(withBlank As Boolean) As ClientList(Of cLocalAgency) Implements ILocalAgencyService.GetLocalAgencies
        Return All(Of cLocalAgency)(withBlank, False)
    End Function

    Public Function GetLocalAgency(id As Guid) As cLocalAgency Implements ILocalAgencyService.GetLocalAgency
        Return _server.Find(Of cLocalAgency)(id)
    End Function

    Public Function GetPeerGroup(id As Guid) As cPeerGroup Implements IPeerGroupService.GetPeerGroup
        Return _server.Find(Of cPeerGroup)(id)
    End Function

    Public Function GetPeerGroups(withBlank As Boolean) As ClientList(Of cPeerGroup) Implements IPeerGroupService.GetPeerGroups
        Return All(Of cPeerGroup)(withBlank, False)
    End Function

    Public Function GetChain(id As Guid) As cVendorChainReadOnly Implements IVendorService.GetChain
        Return _server.Find(Of cVendorChainReadOnly)(id)
    End Function

    Public Function GetOwner(id As Guid) As cVendorOwnerReadOnly Implements IVendorService.GetOwner
        Return _server.Find(Of cVendorOwnerReadOnly)(id)
    End Function

    Public Function GetChains(withBlank As Boolean, activeOnly As Boolean) As ClientList(Of cVendorChainReadOnly) Implements IVendorService.GetChains
        Return All(Of cVendorChainReadOnly)(withBlank, activeOnly)
    End Function

    Public Function GetOwners(withBlank As Boolean, activeOnly As Boolean) As ClientList(Of cVendorOwnerReadOnly) Implements IVendorService.GetOwners
        Return All(Of cVendorOwnerReadOnly)(withBlank, activeOnly)
    End Function

    Public Function GetWholesalers(withBlank As Boolean, activeOnly As Boolean) As ClientList(Of cWholesalerReadOnly) Implements IVendorService.GetWholesalers
        Return All(Of cWholesalerReadOnly)(withBlank, activeOnly)
    End Function

    Public Function GetVendorViolations(withBlank As Boolean, activeOnly As Boolean) As ClientList(Of cVendorViolationType) Implements IVendorService.GetVendorViolations
        Return All(Of cVendorViolationType)(withBlank, activeOnly)
    End Function

    Public Function GetVendorHighRisk(withBlank As Boolean, activeOnly As Boolean) As ClientList(Of cVendorRiskType) Implements IVendorService.GetVendorHighRisk
        Return All(Of cVendorRiskType)(withBlank, activeOnly)
    End Function

    Public Function GetVendorStatusCode() As ClientList(Of cVendorStatusCode) Implements IVendorService.GetVendorStatusCode
        Return All(Of cVendorStatusCode)(False, False)
    End Function

    Public Function GetPeerGroupGeography() As ClientList(Of cVendorPeerGroupGeography) Implements IVendorService.GetPeerGroupGeography
        Return All(Of cVendorPeerGroupGeography)(False, False)
    End Function

    Public Function GetPeerGroupMinMax() As ClientList(Of cVendorPeerGroupCalcRange) Implements IVendorService.GetPeerGroupMinMax
        Return All(Of cVendorPeerGroupCalcRange)(False, False)
    End Function

    Public Function GetPeerGroupWeight() As ClientList(Of cVendorPeerGroupWeight) Implements IVendorService.GetPeerGroupWeight
        Return All(Of cVendorPeerGroupWeight)(False, False)
    End Function
End Class

''' <summary>
''' Stand-in for the program's report renderer and printer: writes the report key and its
''' parameters, one "name=value" line each, to the file that the ReportFile setting names.
''' </summary>
Public Class ReportWriter
    Implements IUIOutputService

    Public Shared ReadOnly Property ReportFile As String
        Get
            Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ConfigurationManager.AppSettings("ReportFile"))
        End Get
    End Property

    Public Sub PrintUIOutput(key As Byte, parameters As Hashtable) Implements IUIOutputService.PrintUIOutput
        Write(key, parameters, False)
    End Sub

    Public Sub PrintUIOutput(key As Byte, parameters As Dictionary(Of Object, Object), landscape As Boolean) Implements IUIOutputService.PrintUIOutput
        Write(key, parameters, landscape)
    End Sub

    ''' <summary>An array value is written as its items joined by " | ".</summary>
    Private Shared Sub Write(key As Byte, parameters As IDictionary, landscape As Boolean)
        Dim lines As New List(Of String)
        For Each entry As DictionaryEntry In parameters
            Dim value = If(TypeOf entry.Value Is Array, String.Join(" | ", DirectCast(entry.Value, IEnumerable).Cast(Of Object)()), entry.Value)
            lines.Add(String.Format(CultureInfo.InvariantCulture, "{0}={1}", entry.Key, value))
        Next
        lines.Sort(StringComparer.Ordinal)
        lines.Insert(0, "Report " & key & If(landscape, " landscape", ""))
        File.WriteAllLines(ReportFile, lines)
    End Sub
End Class

''' <summary>The host's module catalog: the file it points at is read anew at each enumeration.</summary>
Public Class ModuleCatalog
    Implements IModuleInfoStore, IModuleEnumerator

    Private _path As String

    Public Sub SetCatalogPath(path As String) Implements IModuleInfoStore.SetCatalogPath
        _path = path
    End Sub

    Public Function EnumerateModules() As IModuleInfo() Implements IModuleEnumerator.EnumerateModules
        Return XElement.Load(_path).<Modules>.<ModuleInfo>.Select(Function(m) New ModuleInfo(m.@AssemblyFile)).ToArray()
    End Function
End Class
