Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.VendorManagementController.Interface.BusinessEntities
Imports TALMEBEX.VendorManagement.DataModule.Interface.BusinessEntities

Namespace VendorManagementController.Interface.Services
    ''' <summary>Vendor lookups; the Boolean pairs are (withBlank, activeOnly).</summary>
    Public Interface IVendorService
        ''' <summary>
        ''' The single-item getters look up by Guid. The list getters from GetVendorStatusCode on
        ''' take no flags at all, so those lists can neither gain a blank first item nor be limited
        ''' to active items at the call.
        ''' </summary>
        Function GetChain(id As Guid) As cVendorChainReadOnly
        Function GetOwner(id As Guid) As cVendorOwnerReadOnly
        Function GetChains(withBlank As Boolean, activeOnly As Boolean) As ClientList(Of cVendorChainReadOnly)
        Function GetOwners(withBlank As Boolean, activeOnly As Boolean) As ClientList(Of cVendorOwnerReadOnly)
        Function GetWholesalers(withBlank As Boolean, activeOnly As Boolean) As ClientList(Of cWholesalerReadOnly)
        Function GetVendorViolations(withBlank As Boolean, activeOnly As Boolean) As ClientList(Of cVendorViolationType)
        Function GetVendorHighRisk(withBlank As Boolean, activeOnly As Boolean) As ClientList(Of cVendorRiskType)
        Function GetVendorStatusCode() As ClientList(Of cVendorStatusCode)
        Function GetPeerGroupGeography() As ClientList(Of cVendorPeerGroupGeography)
        Function GetPeerGroupMinMax() As ClientList(Of cVendorPeerGroupCalcRange)
        Function GetPeerGroupWeight() As ClientList(Of cVendorPeerGroupWeight)
    End Interface
End Namespace

Namespace VendorManagementController.Interface.BusinessEntities
    Public Class cVendorChainReadOnly
        Public Property Name As String
        Public Property cChainAddressReadOnlyList As ClientList(Of cChainAddressReadOnly)
    End Class

    Public Class cChainAddressReadOnly
        Public Property AddressTypeCd As String
    End Class

    Public Class cVendorOwnerReadOnly
        Public Property Name As String
        Public Property cOwnerAddressReadOnlyList As ClientList(Of cOwnerAddressReadOnly)
    End Class

    Public Class cOwnerAddressReadOnly
        Public Property AddressTypeCd As String
    End Class

    Public Class cWholesalerReadOnly
        Public Property Name As String
    End Class

    Public Class cVendorViolationType
        Public Property ID As Guid
    End Class

    Public Class cVendorStatusCode
    End Class

    Public Class cVendorRiskType
    End Class

    Public Class cVendorPeerGroupGeography
    End Class

    Public Class cVendorPeerGroupCalcRange
    End Class

    Public Class cVendorPeerGroupWeight
    End Class
End Namespace

Namespace VendorManagement.DataModule.Interface.Services
    ''' <summary>
    ''' Keeps the current vendor or RSR record of vendor management and tells when it changes.
    ''' Data and DataRSR are the datasets behind Vendor and VendorRSR.
    ''' </summary>
    Public Interface IVendorManagementDataModuleServices
        ''' <summary>
        ''' Vendor and VendorRSR have no setters here, so a caller cannot assign a different record
        ''' through them; it works through the Sub members such as GetVendor or CreateNewVendor, or
        ''' edits the returned object's properties.
        ''' </summary>
        ReadOnly Property Vendor As cVendor
        ReadOnly Property VendorRSR As cVendorRSR
        ReadOnly Property Data As DataSet
        ReadOnly Property DataRSR As DataSet
        ''' <summary>
        ''' ARFCutoffDate is a nullable Date, so callers test HasValue before reading Value; reading
        ''' Value when it is Nothing throws an InvalidOperationException.
        ''' </summary>
        ReadOnly Property ARFCutoffDate As Date?
        ''' <summary>The unit of the screen being opened.</summary>
        Property UnitName As String
        Sub CreateNewVendor()
        Sub ClearVendorDataset()
        Sub GetVendor(id As Guid)
        Sub GetVendorRSR(id As Guid, startDate As Date, endDate As Date)
        Function IsEbtFoodDelivery() As Boolean
        ''' <summary>
        ''' Unlike IsEbtFoodDelivery, IsOnlineEBT returns Boolean?, so a caller must handle Nothing
        ''' as a third result; in an If or AndAlso test, Nothing counts as False.
        ''' </summary>
        Function IsOnlineEBT() As Boolean?
        Function EBTDeliveryHost() As String
        Sub NotifyVendorChanged()
        Sub RefreshVendorStatusDc()
        Sub SaveVendor()
        Sub SaveVendorRSR()
    End Interface
End Namespace

Namespace VendorManagement.DataModule.Interface.BusinessEntities
    Public Class cVendor
        Inherits cWICBusinessObject

        Public Property ID As Guid
        Public Property LA_ID As Guid
        Public Property isNew As Boolean
        Public Property DisplayID As String
        Public Property StoreName As String
        Public Property StatusLongDc As String
        Public Property CurrentStatusDisplayDate As String
        Public Property CurrentPeerGroupNumber As String
        ''' <summary>"Y..." when the vendor is high risk now.</summary>
        Public Property IsCurrentlyHighRisk As String
        ''' <summary>Set by the screens that change the vendor; cleared when it is saved.</summary>
        Public Property CheckIfSaveNeeded As Boolean
        ''' <summary>
        ''' Each list is a ClientList, so an entry is found by property value: FindFirstInTheList
        ''' with a Hashtable holding AddressTypeCd = "M" returns the first mailing address, or
        ''' Nothing if there is none. Matching uses Object.Equals, so "m" does not match "M". A key
        ''' that is not a property name of the item type makes GetProperty return Nothing, and the
        ''' match then throws.
        ''' </summary>
        Public Property cVendorAddressList As ClientList(Of cVendorAddress)
        Public Property cVendorContactList As ClientList(Of cVendorContact)
        Public Property cVendorOperationsList As ClientList(Of cVendorOperations)
        Public Property cVendorSalesList As ClientList(Of cVendorSales)
        Public Property cVendorPGFactorsList As ClientList(Of cVendorPGFactors)
        Public Property cVendorStatusList As ClientList(Of cVendorStatus)
    End Class

    ''' <summary>A vendor's RSR record; ID is the vendor's.</summary>
    Public Class cVendorRSR
        Inherits cWICBusinessObject

        Public Property ID As Guid
        Public Property LA_ID As Guid
        Public Property FFVendorID As Integer
        Public Property StoreName As String
        Public Property StatusCodeDc As String
        ''' <summary>
        ''' PeergroupNumber is an Integer? while cVendor.CurrentPeerGroupNumber is a String, so
        ''' copying between them needs conversion: "12" becomes 12, and an empty string has to
        ''' become Nothing rather than pass through CInt, which throws on it.
        ''' </summary>
        Public Property PeergroupNumber As Integer?
        Public Property RecordedDt As Date?
        Public Property HR As String
        Public Property CheckIfSaveNeeded As Boolean
    End Class

    Public Class cVendorAddress
        ''' <summary>"P" physical, "M" mailing.</summary>
        Public Property AddressTypeCd As String
        Public Property StreetAddrLine1Display As String
        Public Property StreetAddrLine2Display As String
        Public Property CityDisplay As String
        Public Property StateDisplay As String
        Public Property ZipCodeDisplay As String
        Public Property LocationDisplay As String
        Public Property CountyNmDisplay As String
    End Class

    ''' <summary>
    ''' The primary contact is the one whose ContactTypeCd is "P". A filter on that key through
    ''' FindFirstInTheList yields Nothing when no contact has it, so check the result before reading
    ''' FirstName or LastName.
    ''' </summary>
    Public Class cVendorContact
        ''' <summary>"P" primary.</summary>
        Public Property ContactTypeCd As String
        Public Property FirstName As String
        Public Property LastName As String
        Public Property ContactTitle As String
        Public Property BusinessPhoneNumber As String
        Public Property BusinessFaxNumber As String
        Public Property EmailAddress As String
    End Class

    Public Class cVendorOperations
        Public Property FoodStampID As String
        Public Property ScannersCd As String
    End Class

    Public Class cVendorSales
        ''' <summary>
        ''' EligibleFoodSales is a plain Decimal, so an unset value reads as 0 and cannot be told
        ''' apart from sales of zero, unlike the nullable counts in cVendorPGFactors.
        ''' </summary>
        Public Property EligibleFoodSales As Decimal
    End Class

    Public Class cVendorPGFactors
        ''' <summary>
        ''' SqFootage and NumOfRegisters are nullable, so Nothing (not entered) stays distinct from
        ''' 0; arithmetic with Nothing yields Nothing, so SqFootage + 100 is Nothing when SqFootage
        ''' is unset.
        ''' </summary>
        Public Property SqFootage As Integer?
        Public Property NumOfRegisters As Integer?
    End Class

    Public Class cVendorStatus
        Public Property VendorStatusCd As String
    End Class

    Public Class cVendorTraining
    End Class

    Public Class cVendorRoutineMonitoring
    End Class
End Namespace
