Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.CodeController.Interface.BusinessEntities
Imports TALMEBEX.CodeController.Interface.CodeNames
Imports TALMEBEX.FoodRuleController.Interface.BusinessEntities
Imports TALMEBEX.PeerGroupController.Interface.BusinessEntities
Imports TALMEBEX.LAClinicCountiesController.Interface.BusinessEntities

' Lookup services. A withBlank list starts with one blank item; an activeOnly list leaves out
' inactive items.

Namespace CodeController.Interface.Services
    ''' <summary>
    ''' GetCodeList takes its Boolean flags as (withBlank, activeOnly), the same order as
    ''' IVendorService but the reverse of IFoodRuleService; a swapped pair of positional Boolean
    ''' arguments still compiles and quietly returns the wrong list, so named arguments keep them
    ''' apart.
    ''' </summary>
    Public Interface ICodeService
        ''' <summary>
        ''' The list comes back wrapped in a cCodeGroup, so callers read its cCodeList;
        ''' GetCodeDescription below takes the code type as an Integer rather than a CodeType, so a
        ''' caller converts it with CInt(CodeType.X).
        ''' </summary>
        Function GetCodeList(type As CodeType, withBlank As Boolean, activeOnly As Boolean) As cCodeGroup
        ''' <summary>The description of a code value, or an empty string.</summary>
        Function GetCodeDescription(codeType As Integer, codeValue As String) As String
    End Interface
End Namespace

Namespace CodeController.Interface.BusinessEntities
    Public Class cCode
    End Class

    Public Class cCodeGroup
        Public Property cCodeList As ClientList(Of cCode)
    End Class
End Namespace

Namespace CodeController.Interface.CodeNames
    ''' <summary>
    ''' Members carry no explicit values, so Visual Basic numbers them from 0 in declaration order:
    ''' ACH is 0, AddressType is 1, and YesNo, the 46th member, is 45. Inserting, removing or
    ''' reordering a member shifts the number of every member after it, so any Integer taken from a
    ''' member for GetCodeDescription, or kept elsewhere, would then name a different code type;
    ''' adding new members at the end keeps the existing numbers.
    ''' </summary>
    Public Enum CodeType
        ACH
        AddressType
        AddressUse
        AppealOutcome
        AppealType
        ApplicationCheckList
        CheckListException
        ComplianceBuyCheckList
        ContactMethod
        ContactType
        ECRSystem
        EdBuyCheckList
        FsEligibleSales
        GEO
        Ineligibility
        InvestigationOutcome
        InvestigationType
        Limiting
        LimitingException
        Milestone
        NoticeOfChange
        PGType
        RetailCategory
        RetailFoodDeliveryMethod
        RoutineMonitoringCheckList
        SNAPSanctions
        StoreStructure
        Subject
        TIPStoreType
        Training
        TrainingContent
        TrainingMethod
        Vendor798Line
        VendorAction
        VendorCompReason
        VendorComplaintSource
        VendorComplaintType
        VendorInvestigationOutsideOrg
        VendorInvestigationReason
        VendorInvestigationSanction
        VendorInvestigationStatus
        VendorParticipantAccessReason
        VendorTermReason
        WICSanctions
        X993Version
        YesNo
    End Enum
End Namespace

Namespace FoodRuleController.Interface.Services
    ''' <summary>
    ''' These methods take (activeOnly, withBlank), the reverse of ICodeService;
    ''' GetAllDetailProducts takes only withBlank and has no activeOnly filter.
    ''' </summary>
    Public Interface IFoodRuleService
        Function GetContainersWithDetailproduct(activeOnly As Boolean, withBlank As Boolean) As ClientList(Of cProdContainerReadOnly)
        Function GetDetailProducts(containerId As Guid, activeOnly As Boolean, withBlank As Boolean) As ClientList(Of cDetailProductReadOnly)
        Function GetAllDetailProducts(withBlank As Boolean) As ClientList(Of cDetailProductReadOnly)
        Function GetFoodCategories(activeOnly As Boolean, withBlank As Boolean) As ClientList(Of cFoodCategoryReadOnly)
        Function GetProducts(activeOnly As Boolean, withBlank As Boolean) As ClientList(Of cProductReadOnly)
    End Interface
End Namespace

Namespace FoodRuleController.Interface.BusinessEntities
    Public Class cFoodCategoryReadOnly
        Public Property ID As Guid
        Public Property Name As String
        ''' <summary>
        ''' CategoryNr is a Byte, so it holds 0 to 255, while SubcategoryNr on cProductReadOnly is a
        ''' Short (-32768 to 32767); with Visual Basic's default overflow checks, assigning a larger
        ''' number throws an OverflowException.
        ''' </summary>
        Public Property CategoryNr As Byte
    End Class

    Public Class cProductReadOnly
        Public Property Name As String
        Public Property SubcategoryNr As Short
        Public Property FC_ID As Guid
    End Class

    Public Class cProdContainerReadOnly
        Public Property ID As Guid
        Public Property FIDc As String
        Public Property Prod_ID As Guid
    End Class

    Public Class cDetailProductReadOnly
        Public Property DescriptionWithUPC As String
        Public Property UPCWithDescription As String
    End Class
End Namespace

Namespace PeerGroupController.Interface.Services
    ''' <summary>
    ''' GetPeerGroups takes only withBlank; like GetLocalAgencies, it has no activeOnly flag, so any
    ''' filtering by activity has to happen in the caller.
    ''' </summary>
    Public Interface IPeerGroupService
        Function GetPeerGroup(id As Guid) As cPeerGroup
        Function GetPeerGroups(withBlank As Boolean) As ClientList(Of cPeerGroup)
    End Interface
End Namespace

Namespace PeerGroupController.Interface.BusinessEntities
    Public Class cPeerGroup
    End Class
End Namespace

Namespace LAClinicCountiesController.Interface.Services
    Public Interface ILocalAgencyService
        Function GetLocalAgencies(withBlank As Boolean) As ClientList(Of cLocalAgency)
        Function GetLocalAgency(id As Guid) As cLocalAgency
    End Interface
End Namespace

Namespace LAClinicCountiesController.Interface.BusinessEntities
    Public Class cLocalAgency
    End Class
End Namespace
