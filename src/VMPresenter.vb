' Supplies the vendor-management screens with lookup lists (code tables, food categories,
' products, containers, chains, owners, wholesalers, peer groups, local agencies) and wires vendor
' toolbar buttons, File and Printout menu items and a header into the shell. The lookups pass
' straight to services that the CompositeUI container injects through the ServiceDependency
' setters, so none of them works until injection has run. A few food lists are fetched once and
' kept in fields for later calls. AddCommands builds the UI when the view activates and
' RemoveCommands tears it down. RSR permission and document-scan or printout actions travel as
' globally published broker events.
Imports System.Windows.Forms
Imports System.Drawing
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.CodeController.Interface.Services
Imports TALMEBEX.VendorManagementController.Interface.Services
Imports TALMEBEX.VendorManagementController.Interface.BusinessEntities
Imports TALMEBEX.PeerGroupController.Interface.Services
Imports TALMEBEX.PeerGroupController.Interface.BusinessEntities
Imports TALMEBEX.CodeController.Interface.BusinessEntities
Imports System.ComponentModel
Imports TALMEBEX.CodeController.Interface.CodeNames
Imports TALMEBEX.VendorManagement.DataModule.Interface.Services
Imports Microsoft.Practices.CompositeUI.Commands
Imports TALMEBEX.LAClinicCountiesController.Interface.Services
Imports TALMEBEX.LAClinicCountiesController.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.FoodRuleController.Interface.Services
Imports TALMEBEX.FoodRuleController.Interface.BusinessEntities
Imports TALMEBEX.SystemParameterController.Interface.BusinessEntities
Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.CompositeUI.EventBroker

Partial Public MustInherit Class VMPresenter(Of tview)
	Inherits BasePresenter(Of tview)

#Region "field"

	''' <summary>
	''' Injected service references; DisposeLookups drops most of them when the presenter is
	''' disposed.
	''' </summary>
	Private _codeService As ICodeService
	Private _foodRuleService As IFoodRuleService
	Private _localAgencyService As ILocalAgencyService
	Private _peerGroupService As IPeerGroupService
	Private _translatorService As Infrastructure.Interface.Services.IEntityTranslatorService
	Private _vendorService As IVendorService

	''' <summary>
	''' Lazily filled caches. Each is loaded on first use and then reused for the life of the
	''' presenter, whatever flags later calls pass.
	''' </summary>
	Private _foodCategoryListNoBlank As ClientList(Of cFoodCategoryReadOnly) 'food categories with no blank
	Private _foodSubcategoryListNoBlank As ClientList(Of cProductReadOnly) 'food subcategory with no blank
	Private _foodCategoryListWithBlank As ClientList(Of cFoodCategoryReadOnly) 'food categories with a blank
	Private _foodSubcategoryListWithBlank As ClientList(Of cProductReadOnly) 'food subcategory with a blank
	Private _productContainerWithBlank As ClientList(Of cProdContainerReadOnly)


	''' <summary>
	''' Created on demand by Header(), and disposed and cleared in Dispose.
	''' </summary>
	Private _header As VMHeaderManager

	Private _vmDemogSummary As New VMDemographicsSummary

	Private _newVendorButton As ToolStripButton
	Private _vendorSearchButton As ToolStripButton
	Private _switchDataButton As ToolStripButton
	Private _menuNewVendor As ToolStripMenuItem
	Private _menuDocumentScan As ToolStripMenuItem

	''' <summary>
	''' Printout menu items this presenter added, keyed by menu name, so that RemovePrintoutMenus
	''' can take them back off the Printout drop-down.
	''' </summary>
	Private _printoutMenus As New Hashtable

	''' <summary>
	''' When True, ResetContext keeps the loaded vendor dataset instead of clearing it.
	''' </summary>
	Private _switchData As Boolean = False

#End Region

#Region "method public"


	''' <summary>
	''' Each code-list wrapper below takes (activeOnly, withBlank) and forwards it through GetCodes
	''' with one fixed CodeType.
	''' </summary>
	Public Function AchInfo(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
		Return GetCodes(CodeType.ACH, activeOnly, withBlank)
	End Function

	Public Function AddressTypeCodes(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
		Return GetCodes(CodeType.AddressType, activeOnly, withBlank)
	End Function

	Public Function AddressUseCodes(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
		Return GetCodes(CodeType.AddressUse, activeOnly, withBlank)
	End Function

	Public Function AppCheckListCodes(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
		Return GetCodes(CodeType.ApplicationCheckList, activeOnly, withBlank)
	End Function


       Public Function AppealOutcome(activeOnly As Boolean, withBlank As Boolean) As ClientList(Of cCode)
           Return GetCodes(CodeType.AppealOutcome, activeOnly, withBlank)
       End Function
       Public Function AppealType(activeOnly As Boolean, withBlank As Boolean) As ClientList(Of cCode)
           Return GetCodes(CodeType.AppealType, activeOnly, withBlank)
       End Function

	Public Function CheckListExceptionCodes(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
		Return GetCodes(CodeType.CheckListException, activeOnly, withBlank)
	End Function


	Public Function ComplianceBuyCheckListCodes(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
		Return GetCodes(CodeType.ComplianceBuyCheckList, activeOnly, withBlank)
	End Function

	Public Function ContactMethod(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
		Return GetCodes(CodeType.ContactMethod, activeOnly, withBlank)
	End Function

	Public Function ContactTypeCodes(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
		Return GetCodes(CodeType.ContactType, activeOnly, withBlank)
	End Function

	Public Function NoticeOfChangeList(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
		Return GetCodes(CodeType.NoticeOfChange, activeOnly, withBlank)
	End Function


	''' <summary>
	''' Filled by the CompositeUI container at build time; every code-list method depends on it.
	''' </summary>
	<ServiceDependency()> Public WriteOnly Property CodeService() As ICodeService
		Set(ByVal value As ICodeService)
			_codeService = value
		End Set
	End Property

	''' <summary>
	''' Nulls the service references so the disposed presenter no longer holds them; it is called
	''' from Dispose after the base has been disposed.
	''' </summary>
	Private Sub DisposeLookups()
		_codeService = Nothing
		_localAgencyService = Nothing
		_peerGroupService = Nothing
		_systemParameterService = Nothing
		_translatorService = Nothing
		_vendorService = Nothing
	End Sub

	Public Function EdBuyCheckListCodes(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
		Return GetCodes(CodeType.EdBuyCheckList, activeOnly, withBlank)
	End Function

	''' <summary>
	''' Injected service behind the food category, product, container and detail-product lookups.
	''' </summary>
	<ServiceDependency()> Public WriteOnly Property FoodRuleService() As IFoodRuleService
		Set(ByVal value As IFoodRuleService)
			_foodRuleService = value
		End Set
	End Property

	Public Function FSEligibleSales(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
		Return GetCodes(CodeType.FsEligibleSales, activeOnly, withBlank)
	End Function

	Public Function GeoIndicator(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
		Return GetCodes(CodeType.GEO, activeOnly, withBlank)
	End Function

	''' <summary>
	''' Loads the whole chain each call and returns the first chain address whose AddressTypeCd
	''' equals addressTypeCd. The result is Nothing when none matches.
	''' </summary>
	Public Function GetChainAddress(ByVal id As System.Guid, ByVal addressTypeCd As String) As cChainAddressReadOnly
		Dim parameter As New Hashtable
		parameter.Add("AddressTypeCd", addressTypeCd)
		Return GetChainAddressList(id).FindFirstInTheList(parameter)
	End Function

	Public Function GetChainAddressList(ByVal id As System.Guid) As ClientList(Of cChainAddressReadOnly)
		Return _vendorService.GetChain(id).cChainAddressReadOnlyList
	End Function

	''' <summary>
	''' The service takes withBlank before activeOnly, so the two flags are swapped here. For
	''' example, AchInfo(True, False) becomes GetCodeList(ACH, False, True).
	''' </summary>
	Private Function GetCodes(ByVal type As CodeType, ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
		Return _codeService.GetCodeList(type, withBlank, activeOnly).cCodeList
	End Function

	''' <summary>
	''' Takes the code type as a plain Integer, so callers can pass X993VersionCodeType without
	''' referencing the CodeType enum.
	''' </summary>
	Public Function GetCodeDescription(ByVal codeType As Integer, ByVal codeValue As String) As String
		Return _codeService.GetCodeDescription(codeType, codeValue)
	End Function

	Public ReadOnly Property X993VersionCodeType() As Integer
		Get
			Return CodeType.X993Version
		End Get
	End Property

       ''' <summary>
       ''' Returns the containers sorted by FIDc. UPCListWithBlank caches the result of the first
       ''' call.
       ''' </summary>
       Public Function GetFoodContainers(ByVal activeonly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cProdContainerReadOnly)

           'get containers with detail product
           Dim responsedata As ClientList(Of cProdContainerReadOnly) = _foodRuleService.GetContainersWithDetailproduct(activeonly, withBlank)
           responsedata.SortList("FIDc", ListSortDirection.Ascending)
           Return responsedata

       End Function

	''' <summary>
	''' Detail products of a single container, sorted by DescriptionWithUPC; the overload below
	''' returns them for all containers.
	''' </summary>
	Public Function GetFoodProductDetails(ByVal containerId As Guid, ByVal activeonly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cDetailProductReadOnly)
		Dim list As ClientList(Of cDetailProductReadOnly) = _foodRuleService.GetDetailProducts(containerId, activeonly, withBlank)
		list.SortList("DescriptionWithUPC", ListSortDirection.Ascending)
		Return list
	End Function

	Public Function GetFoodProductDetails(ByVal withBlank As Boolean) As ClientList(Of cDetailProductReadOnly)
		Dim list As ClientList(Of cDetailProductReadOnly) = _foodRuleService.GetAllDetailProducts(withBlank)
		list.SortList("DescriptionWithUPC", ListSortDirection.Ascending)
		Return list
	End Function

	''' <summary>
	''' Fetched fresh on every call, including inactive categories plus a blank entry. Only the
	''' no-blank variant is cached.
	''' </summary>
	Public Function AllFoodCategoriesWithBlank() As ClientList(Of cFoodCategoryReadOnly)
		Return _foodRuleService.GetFoodCategories(False, True)
	End Function

	''' <summary>
	''' Cached after the first call. FoodCategoryDescription and FoodSubcategoryDescription resolve
	''' category numbers against this list.
	''' </summary>
	Public Function AllFoodCategoriesNoBlank() As ClientList(Of cFoodCategoryReadOnly)
		If _foodCategoryListNoBlank Is Nothing Then
			_foodCategoryListNoBlank = _foodRuleService.GetFoodCategories(False, False)
		End If

		Return _foodCategoryListNoBlank
	End Function

	''' <summary>
	''' The flags only count on the first call, which fills _foodCategoryListWithBlank. Later calls
	''' return the same cached list even when they pass different activeOnly or withBlank values.
	''' </summary>
	Public Function FoodCategories(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cFoodCategoryReadOnly)
           If _foodCategoryListWithBlank Is Nothing Then
               _foodCategoryListWithBlank = _foodRuleService.GetFoodCategories(activeOnly, withBlank)
           End If

           Return _foodCategoryListWithBlank

	End Function


	''' <summary>
	''' Filters the cached product list by food category. The cache is filled with the flags of the
	''' first call only.
	''' </summary>
	Public Function FoodSubcategories(ByVal FCID As Guid, ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cProductReadOnly)

		Dim subcategoryList As New ClientList(Of cProductReadOnly)
		If _foodSubcategoryListWithBlank Is Nothing Then
			_foodSubcategoryListWithBlank = _foodRuleService.GetProducts(activeOnly, withBlank)
		End If

		' When a category is given, only its products are copied and a new blank product is put at
		' index 0, whether or not withBlank was requested.
		If FCID <> Guid.Empty AndAlso _foodSubcategoryListWithBlank IsNot Nothing Then
			Dim status As New Hashtable
			status.Add("FC_ID", FCID)
			_foodSubcategoryListWithBlank.FindIntheList(status, subcategoryList)
			subcategoryList.Insert(0, New cProductReadOnly)

		Else
			' With Guid.Empty the whole cached list is copied into a new list, so adding to or
			' removing from the result does not change the cache.
			subcategoryList.AddRange(_foodSubcategoryListWithBlank)
		End If
		Return subcategoryList
	End Function

       ''' <summary>
       ''' Maps a product (Prod_ID) to its first matching container in the cached container list,
       ''' then returns that container's detail products sorted by UPCWithDescription.
       ''' </summary>
       Public Function UPCListWithBlank(ByVal Prod_Id As Guid, ByVal activeonly As Boolean, ByVal withblank As Boolean) As ClientList(Of cDetailProductReadOnly)

           Dim detailproductlist As New ClientList(Of cDetailProductReadOnly)

           If _productContainerWithBlank Is Nothing Then
               _productContainerWithBlank = GetFoodContainers(activeonly, withblank)
           End If

           ' Guid.Empty skips the lookup, and the method returns an empty new list. If no
           ' container matches, the empty list is still sorted and returned.
           If Prod_Id <> Guid.Empty Then
               Dim list As New ClientList(Of cProdContainerReadOnly)
               Dim status As New Hashtable
               status.Add("Prod_ID", Prod_Id)
               _productContainerWithBlank.FindIntheList(status, list)

               If list.Count > 0 Then
                   ' Only the first matching container counts. Because the cache is sorted by
                   ' FIDc, that is the container with the lowest FIDc.
                   detailproductlist = Me.GetFoodProductDetails(list(0).ID, activeonly, withblank)
               End If

               detailproductlist.SortList("UPCWithDescription", ListSortDirection.Ascending)
           End If
           Return detailproductlist

       End Function
       Public Function AllFoodSubcategoriesWithBlank() As ClientList(Of cProductReadOnly)

           Return _foodRuleService.GetProducts(False, True)

       End Function

       ''' <summary>
       ''' Cached like AllFoodCategoriesNoBlank, and used by FoodSubcategoryDescription.
       ''' </summary>
       Public Function AllFoodSubcategoriesNoBlank() As ClientList(Of cProductReadOnly)
           If _foodSubcategoryListNoBlank Is Nothing Then
               _foodSubcategoryListNoBlank = _foodRuleService.GetProducts(False, False)
           End If

           Return _foodSubcategoryListNoBlank
       End Function

       ''' <summary>
       ''' Looks up the category by its CategoryNr in the cached no-blank list. It returns
       ''' String.Empty when the number is not found.
       ''' </summary>
       Public Function FoodCategoryDescription(ByVal ctg As Byte) As String
           Dim retval As String = String.Empty

           Dim status As New Hashtable
           status.Add("CategoryNr", ctg)

           Dim cat As cFoodCategoryReadOnly = AllFoodCategoriesNoBlank().FindFirstInTheList(status)

           If cat IsNot Nothing Then
               retval = cat.Name
           End If

           Return retval
       End Function
       ''' <summary>
       ''' Subcategory numbers are only unique within a category, so the category number is first
       ''' resolved to its ID and the match requires both SubcategoryNr and FC_ID.
       ''' </summary>
       Public Function FoodSubcategoryDescription(ByVal subctg As Short, ByVal ctg As Byte) As String
           Dim retval As String = String.Empty

           Dim status As New Hashtable
           status.Add("CategoryNr", ctg)

           Dim cat As cFoodCategoryReadOnly = AllFoodCategoriesNoBlank().FindFirstInTheList(status)

           Dim foodCatID As Guid = Guid.Empty

           ' If the category number is unknown, foodCatID stays Guid.Empty and the subcategory
           ' filter is run with Guid.Empty as FC_ID.
           If cat IsNot Nothing Then
               foodCatID = cat.ID
           End If

           Dim scstatus As New Hashtable
           scstatus.Add("SubcategoryNr", subctg)
           scstatus.Add("FC_ID", foodCatID)

           Dim subcat As cProductReadOnly = AllFoodSubcategoriesNoBlank.FindFirstInTheList(scstatus)

           If subcat IsNot Nothing Then
               retval = subcat.Name
           End If

           Return retval
       End Function

       ''' <summary>
       ''' Pads the number to two digits and adds the name when one is found. For example, category
       ''' 5 named Milk gives "05 Milk", and an unknown 5 gives "05".
       ''' </summary>
       Public Function FormattedFoodCategoryDescription(ByVal ctg As Byte) As String
           Dim retval As String = String.Empty
           retval = FoodCategoryDescription(ctg)
           If String.IsNullOrEmpty(retval) Then
               retval = ctg.ToString("00")
           Else
               retval = ctg.ToString("00") & " " & retval
           End If

           Return retval
       End Function

       ''' <summary>
       ''' The same as the category version with three-digit padding. For example, subcategory 7
       ''' gives "007 " plus the name, or just "007" when there is no name.
       ''' </summary>
       Public Function FormattedFoodSubcategoryDescription(ByVal subctg As Short, ByVal ctg As Byte) As String
           Dim retval As String = String.Empty
           retval = FoodSubcategoryDescription(subctg, ctg)
           If String.IsNullOrEmpty(retval) Then
               retval = subctg.ToString("000")
           Else
               retval = subctg.ToString("000") & " " & retval
           End If

           Return retval
       End Function


       ''' <summary>
       ''' Owner counterpart of GetChainAddress: the whole owner is loaded, and its first address
       ''' with the given type code is returned.
       ''' </summary>
       Public Function GetOwnerAddress(ByVal id As System.Guid, ByVal addressTypeCd As String) As cOwnerAddressReadOnly
           Dim parameter As New Hashtable
           parameter.Add("AddressTypeCd", addressTypeCd)

           Return GetOwnerAddressList(id).FindFirstInTheList(parameter)

       End Function
       Public Function GetOwnerAddressList(ByVal id As System.Guid) As ClientList(Of cOwnerAddressReadOnly)
           Return _vendorService.GetOwner(id).cOwnerAddressReadOnlyList
       End Function

       Public Function GetPeerGroup(ByVal id As Guid) As cPeerGroup
           Return _peerGroupService.GetPeerGroup(id)
       End Function

	Public Function GetPeerGroups(ByVal withBlank As Boolean) As ClientList(Of cPeerGroup)
		Return _peerGroupService.GetPeerGroups(withBlank)
	End Function

	Public Function GetPeerGroupGeography() As ClientList(Of cVendorPeerGroupGeography)
		Return _vendorService.GetPeerGroupGeography()
	End Function

	Public Function GetPeerGroupMinMax() As ClientList(Of cVendorPeerGroupCalcRange)
		Return _vendorService.GetPeerGroupMinMax()
	End Function

	Public Function GetPeerGroupWeight() As ClientList(Of cVendorPeerGroupWeight)
		Return _vendorService.GetPeerGroupWeight()
	End Function

	Public Function GetSystemParameter(ByVal name As String) As cSystemParameter
		Return _systemParameterService.GetSystemParameter(name)
	End Function

	Public Function GetVendorchain(ByVal id As Guid) As cVendorChainReadOnly
		Return _vendorService.GetChain(id)
	End Function

	Public Function GetVendorOwner(ByVal id As Guid) As cVendorOwnerReadOnly
		Return _vendorService.GetOwner(id)
	End Function

	''' <summary>
	''' Searches the full violation list (inactive included, no blank) for the matching ID, and
	''' returns Nothing when it is absent.
	''' </summary>
	Public Function GetVendorViolation(ByVal id As Guid) As cVendorViolationType
		Dim violationList As ClientList(Of cVendorViolationType) = Me.VendorViolationList(False, False)

		Dim parameter As New Hashtable
		parameter.Add("ID", id)

		Return violationList.FindFirstInTheList(parameter)

	End Function

       Public Function FoodDeliveryMethods(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
           Return GetCodes(CodeType.RetailFoodDeliveryMethod, activeOnly, withBlank)
       End Function

       Public Function RetailCategories(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
           Return GetCodes(CodeType.RetailCategory, activeOnly, withBlank)
       End Function

	Public Function ECRSystemCodes(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
		Return GetCodes(CodeType.ECRSystem, activeOnly, withBlank)
	End Function

	Public Function IneligibilityCodes(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
		Return GetCodes(CodeType.Ineligibility, activeOnly, withBlank)
	End Function

	Public Function InvestigationOutcomeCodes(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
		Return GetCodes(CodeType.InvestigationOutcome, activeOnly, withBlank)
	End Function

	Public Function InvestigationTypeCodes(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
		Return GetCodes(CodeType.InvestigationType, activeOnly, withBlank)
	End Function

	Public Function LocalAgencies(ByVal withBlank As Boolean) As ClientList(Of cLocalAgency)
		Return _localAgencyService.GetLocalAgencies(withBlank)
	End Function

	Public Function LocalAgency(ByVal id As Guid) As cLocalAgency
		Return _localAgencyService.GetLocalAgency(id)
	End Function

	<ServiceDependency()> Public WriteOnly Property LocalAgencyService() As ILocalAgencyService
		Set(ByVal value As ILocalAgencyService)
			_localAgencyService = value
		End Set
	End Property


	Public Function LimitingCodes(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
		Return GetCodes(CodeType.Limiting, activeOnly, withBlank)
	End Function


	Public Function LimitingExceptionCodes(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
		Return GetCodes(CodeType.LimitingException, activeOnly, withBlank)
	End Function

	Public Function MileStoneCodes(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
		Return GetCodes(CodeType.Milestone, activeOnly, withBlank)
	End Function
	Public Function PeerGroupList(ByVal withBlank As Boolean) As ClientList(Of cPeerGroup)
		Return _peerGroupService.GetPeerGroups(withBlank)
	End Function

	Public Function PGType(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
		Return GetCodes(CodeType.PGType, activeOnly, withBlank)
	End Function


	<ServiceDependency()> Public WriteOnly Property PeerGroupService() As IPeerGroupService
		Set(ByVal value As IPeerGroupService)
			_peerGroupService = value
		End Set
	End Property

	Public Function RoutineMonitoringCheckListCodes(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
		Return GetCodes(CodeType.RoutineMonitoringCheckList, activeOnly, withBlank)
	End Function


	Public Function StoreStructure(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
		Return GetCodes(CodeType.StoreStructure, activeOnly, withBlank)
	End Function

	<ServiceDependency()> Public Property TranslatorService() As Infrastructure.Interface.Services.IEntityTranslatorService
		Get
			Return _translatorService
		End Get
		Set(ByVal value As Infrastructure.Interface.Services.IEntityTranslatorService)
			_translatorService = value
		End Set
	End Property

	Public Function TipStoreType(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
		Return GetCodes(CodeType.TIPStoreType, activeOnly, withBlank)
	End Function


	Public Function TrainingContent(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
		Return GetCodes(CodeType.TrainingContent, activeOnly, withBlank)
	End Function

	Public Function TrainingMethod(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
		Return GetCodes(CodeType.TrainingMethod, activeOnly, withBlank)
	End Function


	Public Function Vendor798LineCodes(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
		Return GetCodes(CodeType.Vendor798Line, activeOnly, withBlank)
	End Function

	Public Function VendorActionCodes(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
		Return GetCodes(CodeType.VendorAction, activeOnly, withBlank)
	End Function

	''' <summary>
	''' The vendor service also takes withBlank before activeOnly. The list comes back sorted by
	''' Name.
	''' </summary>
	Public Function VendorChains(ByVal activeonly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cVendorChainReadOnly)
		Dim vendorList As ClientList(Of cVendorChainReadOnly) = _vendorService.GetChains(withBlank, activeonly)
		vendorList.SortList("Name", ListSortDirection.Ascending)
		Return vendorList
	End Function

	Public Function VendorCmpReasonCodes(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
		Return GetCodes(CodeType.VendorCompReason, activeOnly, withBlank)
	End Function

	Public Function VendorComplaintSourceCodes(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
		Return GetCodes(CodeType.VendorComplaintSource, activeOnly, withBlank)
	End Function

	Public Function VendorComplaintTypeCodes(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
		Return GetCodes(CodeType.VendorComplaintType, activeOnly, withBlank)
	End Function


	''' <summary>
	''' Passed through unsorted. Note the swapped argument order here as well.
	''' </summary>
	Public Function VendorHighRiskList(ByVal activeonly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cVendorRiskType)
		Return _vendorService.GetVendorHighRisk(withBlank, activeonly)
	End Function

	Public Function VendorInvestigationActivityCodes(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
		Return GetCodes(CodeType.InvestigationType, activeOnly, withBlank)
	End Function


	Public Function VendorInvestigationReasonCodes(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
		Return GetCodes(CodeType.VendorInvestigationReason, activeOnly, withBlank)
	End Function

	Public Function VendorInvestigationSanctionCodes(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
		Return GetCodes(CodeType.VendorInvestigationSanction, activeOnly, withBlank)
	End Function

	Public Function VendorInvestigationOutsideOrgCodes(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
		Return GetCodes(CodeType.VendorInvestigationOutsideOrg, activeOnly, withBlank)
	End Function

	Public Function VendorInvestigationStatusCodes(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
		Return GetCodes(CodeType.VendorInvestigationStatus, activeOnly, withBlank)
	End Function

       Public Function WICSanctions(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
           Return GetCodes(CodeType.WICSanctions, activeOnly, withBlank)
       End Function

       Public Function SNAPSanctions(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
           Return GetCodes(CodeType.SNAPSanctions, activeOnly, withBlank)
       End Function


	Public Function VendorOwners(ByVal activeonly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cVendorOwnerReadOnly)
		Dim vendorList As ClientList(Of cVendorOwnerReadOnly) = _vendorService.GetOwners(withBlank, activeonly)
		vendorList.SortList("Name", ListSortDirection.Ascending)
		Return vendorList
	End Function


	<ServiceDependency()> Public WriteOnly Property VendorService() As IVendorService
		Set(ByVal value As IVendorService)
			_vendorService = value
		End Set
	End Property

	''' <summary>
	''' Copies the service's status codes into a new list. When withBlank is set, a new empty
	''' cVendorStatusCode is put at index 0.
	''' </summary>
	Public Function VendorStatusList(ByVal withBlank As Boolean) As ClientList(Of cVendorStatusCode)
		Dim statuslist As New ClientList(Of cVendorStatusCode)

		For Each s As cVendorStatusCode In _vendorService.GetVendorStatusCode
			statuslist.Add(s)
		Next

		If withBlank Then
			statuslist.Insert(0, New cVendorStatusCode)
		End If

		Return statuslist
	End Function


	Public Function VendorSubject(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
		Return GetCodes(CodeType.Subject, activeOnly, withBlank)
	End Function

	Public Function VendorTermReason(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
		Return GetCodes(CodeType.VendorTermReason, activeOnly, withBlank)
	End Function

       Public Function VendorParticipantAccessReason(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
           Return GetCodes(CodeType.VendorParticipantAccessReason, activeOnly, withBlank)
       End Function

	Public Function VendorTraining(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
		Return GetCodes(CodeType.Training, activeOnly, withBlank)
	End Function

	Public Function VendorViolationList(ByVal activeonly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cVendorViolationType)
		Return _vendorService.GetVendorViolations(withBlank, activeonly)
	End Function

	''' <summary>
	''' Sorted by Name like VendorChains and VendorOwners.
	''' </summary>
	Public Function Wholesalers(ByVal activeonly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cWholesalerReadOnly)
		Dim retval As ClientList(Of cWholesalerReadOnly) = _vendorService.GetWholesalers(withBlank, activeonly)
		retval.SortList("Name", ListSortDirection.Ascending)
		Return retval
	End Function


	Public Function YesNo(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cCode)
		Return GetCodes(CodeType.YesNo, activeOnly, withBlank)
	End Function

	''' <summary>
	''' Raised by GetRSRPermission. Subscribers receive the local agency ID in First and are
	''' expected to put the permission text into Second.
	''' </summary>
	<EventPublication("RequestRSRPermission", PublicationScope.Global)> _
	Public Event OnRSRPermissionRequested As EventHandler(Of Infrastructure.Interface.EventArgs(Of Guid, String))

#End Region

#Region "Methods Protected"

	''' <summary>
	''' Runs when the view's commands are built. Search is added before the new-vendor button, and
	''' each is moved in front of the same status label, so the toolbar reads Search, NewVendor,
	''' Switch Data, then the label.
	''' </summary>
	Protected Overrides Sub AddCommands()
		AddEditMenu()
		AddFileMenuDocumentScan()
		AddSaveButton()

		AddFileMenuNewVendor()
		AddButtonSearchVendor()
		AddButtonNewVendor()
		' The Switch Data button exists only in EBT food delivery mode, so RemoveMenus checks for
		' Nothing before removing it.
		If DataService.IsEbtFoodDelivery Then
			AddButtonSwitchData()
		End If

		' The printout menus need a loaded vendor, because Printclick reads DataService.Vendor
		' without checking it.
		If DataService.Vendor IsNot Nothing Then
			OnAddPrintoutMenu()

			AddPrintoutMenuDemographicsSummary()
		End If

		' Header() creates the header manager on first use.
		Header.Add()

	End Sub

	''' <summary>
	''' Ctrl+N shortcut. It is enabled only when "Demographics" access exists and CanAccess is true,
	''' and it is checked without a local agency.
	''' </summary>
	Protected Sub AddFileMenuNewVendor()
		Dim vmaccess As Infrastructure.Interface.IUnitAccess = GetAccess("Demographics")

		_menuNewVendor = New ToolStripMenuItem("New Vendor")
		With _menuNewVendor
			.Tag = "NewVendor"
			.ShowShortcutKeys = True
			.ShortcutKeys = Keys.Control Or Keys.N
               .Enabled = vmaccess IsNot Nothing AndAlso vmaccess.CanAccess

			AddHandler .Click, AddressOf OnNewVendor
		End With


		WorkItem.UIExtensionSites("File_DropDown").Add(_menuNewVendor)
	End Sub

	''' <summary>
	''' Access is checked against the loaded record's local agency. The Vendor's LA_ID wins over the
	''' VendorRSR's.
	''' </summary>
	Protected Sub AddFileMenuDocumentScan()
		Dim vmaccess As Infrastructure.Interface.IUnitAccess = Nothing

		Dim services As IVendorManagementDataModuleServices = WorkItem.Services.Get(Of IVendorManagementDataModuleServices)()
		If services IsNot Nothing Then
			If services.Vendor IsNot Nothing OrElse services.VendorRSR IsNot Nothing Then
				Dim laID As Guid = Guid.Empty

				If services.Vendor IsNot Nothing Then
					laID = services.Vendor.LA_ID
				ElseIf services.VendorRSR IsNot Nothing Then
					laID = services.VendorRSR.LA_ID
				End If

				vmaccess = GetAccess("MN Document Scan", laID)
			End If
		End If

		_menuDocumentScan = New ToolStripMenuItem("Document Scan")
		With _menuDocumentScan
			.Tag = "Document Scan"
			.ShowShortcutKeys = True
			' vmaccess stays Nothing when the data-module services or both records are missing,
			' which leaves the menu disabled. OnVendorChanged re-evaluates this later.
			.Enabled = vmaccess IsNot Nothing AndAlso vmaccess.CanAccess

			AddHandler .Click, AddressOf OnDocumentScan
		End With

		WorkItem.UIExtensionSites("File_DropDown").Add(_menuDocumentScan)
	End Sub

	''' <summary>
	''' Enabled from "Demographics" access in the same way as the New Vendor menu item.
	''' </summary>
	Sub AddButtonNewVendor()

		Dim vmAccess As Infrastructure.Interface.IUnitAccess = GetAccess("Demographics")

		Dim name As String = "NewVendor"
		Dim caption As String = "Add new vendor"
		Dim icon As Image = My.Resources.Create

		_newVendorButton = New ToolStripButton
		With _newVendorButton
			.DisplayStyle = ToolStripItemDisplayStyle.Image
			.ImageScaling = ToolStripItemImageScaling.None
			.Image = icon
			.ToolTipText = caption
			.Name = name
			.Enabled = vmAccess IsNot Nothing AndAlso vmAccess.CanAccess

			AddHandler .Click, AddressOf OnNewVendor
		End With

		WorkItem.UIExtensionSites("MainToolbar").Add(_newVendorButton)

		' The loop takes the first value enumerated from StatusBarLabels and exits. lastLabel
		' holds that label, or Nothing when there are none.
		Dim lastLabel As ToolStripLabel = Nothing
		For Each lastLabel In [Constants].Presenter.StatusBarLabels.Values
			Exit For
		Next
		' After the button has been added to MainToolbar, it is removed from its owner strip and
		' inserted at the label's index, so it sits just before that label.
		If Nothing IsNot lastLabel Then
			With _newVendorButton.Owner
				.Items.Remove(_newVendorButton)
				.Items.Insert(.Items.IndexOf(lastLabel), _newVendorButton)
			End With
		End If

	End Sub

	Sub AddButtonSearchVendor()

		Dim name As String = "SearchVendor"
		Dim caption As String = "Search vendor"
		Dim icon As Image = My.Resources.Search

		_vendorSearchButton = New ToolStripButton
		With _vendorSearchButton
			.DisplayStyle = ToolStripItemDisplayStyle.Image
			.ImageScaling = ToolStripItemImageScaling.None
			.Image = icon
			.ToolTipText = caption
			.Name = name

			AddHandler .Click, AddressOf OnSearchVendor
		End With

		WorkItem.UIExtensionSites("MainToolbar").Add(_vendorSearchButton)
		Dim lastLabel As ToolStripLabel = Nothing
		' The same repositioning as in AddButtonNewVendor, using the first enumerated status-bar
		' label.
		For Each lastLabel In [Constants].Presenter.StatusBarLabels.Values
			Exit For
		Next
		If Nothing IsNot lastLabel Then
			With _vendorSearchButton.Owner
				.Items.Remove(_vendorSearchButton)
				.Items.Insert(.Items.IndexOf(lastLabel), _vendorSearchButton)
			End With
		End If

	End Sub

	''' <summary>
	''' Publishes the request synchronously and returns whatever the handlers left in Second. The
	''' result is String.Empty if no handler set it.
	''' </summary>
	Protected Overridable Function GetRSRPermission(ByVal laID As Guid) As String
		Dim vmArgs As New Infrastructure.Interface.EventArgs(Of Guid, String)(laID, String.Empty)
		RaiseEvent OnRSRPermissionRequested(Me, vmArgs)

		Return vmArgs.Second
	End Function


	''' <summary>
	''' The button is enabled only when an agency is known, the RSR permission text for that agency
	''' is not blank, and Demographics access for that agency allows it.
	''' </summary>
	Sub AddButtonSwitchData()
		Dim enableSwitchButton As Boolean = False

		Dim vmAccess As Infrastructure.Interface.IUnitAccess = Nothing

		Dim laID As Guid? = Nothing
		If DataService IsNot Nothing Then
			' A Vendor with an empty LA_ID is skipped in favour of the VendorRSR. If neither gives
			' an agency, laID stays Nothing and the button is disabled.
			If DataService.Vendor IsNot Nothing AndAlso DataService.Vendor.LA_ID <> Guid.Empty Then
				laID = DataService.Vendor.LA_ID
			ElseIf DataService.VendorRSR IsNot Nothing Then
				laID = DataService.VendorRSR.LA_ID
			End If
		End If

		If laID.HasValue = True Then
			Dim mnRSRAccess As String = GetRSRPermission(laID.Value)
			enableSwitchButton = Not String.IsNullOrWhiteSpace(mnRSRAccess)
			vmAccess = GetAccess("Demographics", laID.Value)
		End If

		Dim name As String = "Switch Data"
		Dim caption As String = "Switch Data"
		Dim icon As Image = My.Resources.SwitchIcon

		_switchDataButton = New ToolStripButton
		With _switchDataButton
			.DisplayStyle = ToolStripItemDisplayStyle.Image
			.ImageScaling = ToolStripItemImageScaling.None
			.Image = icon
			.ToolTipText = caption
			.Name = name
			.Enabled = (enableSwitchButton AndAlso vmAccess IsNot Nothing AndAlso vmAccess.CanAccess)

			AddHandler .Click, AddressOf OnSwitchData
		End With

		WorkItem.UIExtensionSites("MainToolbar").Add(_switchDataButton)

		Dim lastLabel As ToolStripLabel = Nothing
		' The same repositioning before the first enumerated status-bar label as the other toolbar
		' buttons.
		For Each lastLabel In [Constants].Presenter.StatusBarLabels.Values
			Exit For
		Next
		If Nothing IsNot lastLabel Then
			With _switchDataButton.Owner
				.Items.Remove(_switchDataButton)
				.Items.Insert(.Items.IndexOf(lastLabel), _switchDataButton)
			End With
		End If
	End Sub

	''' <summary>
	''' Publishes MainMenuPrintout with empty text and an integer of 3.
	''' </summary>
	Private Sub OnAddPrintoutMenu()
		RaiseEvent AddPrintoutMenu(Me, New Infrastructure.Interface.EventArgs(Of String, Integer)(String.Empty, 3))

	End Sub

	''' <summary>
	''' Publishes PrintoutMenuDelete. RemoveCommands calls this to undo OnAddPrintoutMenu.
	''' </summary>
	Private Sub OnDeletePrintoutMenu()
		RaiseEvent DeletePrintoutMenu(Me, New Infrastructure.Interface.EventArgs(Of String))

	End Sub
	<EventPublication("MainMenuPrintout", PublicationScope.Global)> _
	Public Event AddPrintoutMenu As EventHandler(Of Infrastructure.Interface.EventArgs(Of String, Integer))

	<EventPublication("ShowVMDocumentScan", PublicationScope.Global)> _
	Public Event ShowDocumentScan As EventHandler(Of EventArgs)

       <EventPublication("PrintoutMenuDelete", PublicationScope.Global)> _
       Public Event DeletePrintoutMenu As EventHandler(Of EventArgs)

       ''' <summary>
       ''' DeleteVendorFileMenu and DeleteDocumentScanFileMenu both publish to the same
       ''' "FileMenuDelete" topic, carrying the caption or name of the item.
       ''' </summary>
       <EventPublication("FileMenuDelete", PublicationScope.Global)> _
       Public Event DeleteVendorFileMenu As EventHandler(Of Infrastructure.Interface.EventArgs(Of String))

       <EventPublication("FileMenuDelete", PublicationScope.Global)> _
       Public Event DeleteDocumentScanFileMenu As EventHandler(Of Infrastructure.Interface.EventArgs(Of String))
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		' The header is disposed first, while the base still knows the unit of work that keeps
		' the header in place. Then the base is disposed and the service references are dropped.
		If disposing AndAlso Not (_header Is Nothing) Then
			_header.Dispose()
			_header = Nothing
		End If
		MyBase.Dispose(disposing)
		If disposing Then
			DisposeLookups()
		End If
	End Sub

	Protected Overrides Function IsDataChanged() As Boolean
		Dim changed As Boolean = False

		If HasValidContext() Then
			If DataService.Vendor IsNot Nothing Then
				' When both records are loaded, either one's unsaved changes count.
				changed = DataService.Vendor.CheckIfSaveNeeded
			End If
			If DataService.VendorRSR IsNot Nothing Then
				changed = changed OrElse DataService.VendorRSR.CheckIfSaveNeeded
			End If

		End If

		Return changed
	End Function

	Protected Overrides Function HasValidContext() As Boolean
		Return DataService IsNot Nothing AndAlso (DataService.Vendor IsNot Nothing OrElse DataService.VendorRSR IsNot Nothing)
	End Function

	''' <summary>
	''' Lazy accessor. RemoveCommands and OnVendorChanged call it too, so either of them can create
	''' the header if AddCommands has not.
	''' </summary>
	Protected Function Header() As VMHeaderManager
		If _header Is Nothing Then
			_header = New VMHeaderManager(DataService, WorkItem.RootWorkItem, Me)
		End If
		Return _header
	End Function

       ''' <summary>
       ''' Forwards to the data service, which raises the change that OnVendorChanged listens for.
       ''' </summary>
       Protected Sub NotifyVendorChanged()
           DataService.NotifyVendorChanged()
       End Sub

       ''' <summary>
       ''' Handles the "edf" command by running the same save-then-print path as the printout menu
       ''' click.
       ''' </summary>
       <CommandHandler("edf")> _
           Public Sub OnDemographicsSummaryPrintout(ByVal sender As Object, ByVal e As EventArgs)
           Printclick(sender, e)
       End Sub

       ''' <summary>
       ''' Both the menu item and the toolbar button route here and open the new-vendor node as if
       ''' it had been clicked.
       ''' </summary>
       <CommandHandler("NewVendor")> _
       Public Sub OnNewVendor(ByVal sender As Object, ByVal e As EventArgs)
           OnSimulateNodeClick("nodeVendorNew")
       End Sub

       <CommandHandler("Document Scan")> _
       Public Sub OnDocumentScan(ByVal sender As Object, ByVal e As EventArgs)
           RaiseEvent ShowDocumentScan(Me, New EventArgs)
       End Sub

       <CommandHandler("SearchVendor")> _
       Public Sub OnSearchVendor(ByVal sender As Object, ByVal e As EventArgs)
           OnSimulateNodeClick("nodeVendorSearch")
       End Sub

       <CommandHandler("Switch Data")> _
       Public Sub OnSwitchData(ByVal sender As Object, ByVal e As EventArgs)
           ' An RSR view switches to vendor demographics, and a vendor view switches to RSR.
           ' When both are loaded, the RSR branch wins.
           If DataService.VendorRSR IsNot Nothing Then
               DisplayStatusMessage("Loading Vendor ...", Cursors.WaitCursor)
               OnVendorClick("nodeVendorDemographics", True)
               DisplayStatusMessage("Ready", Cursors.Default)
           ElseIf DataService.Vendor IsNot Nothing Then
               Dim vendorID As Guid = DataService.Vendor.ID

               'set the vendor ID for the cases node
               Dim isNew As Boolean = DataService.Vendor.isNew
               ' Root state is seeded only for a new vendor or when the key is absent, so values
               ' an earlier screen already set are kept.
               If isNew OrElse WorkItem.RootWorkItem.State("vendorId") Is Nothing Then
                   WorkItem.RootWorkItem.State("vendorID") = vendorID
               End If

               'set the cases node start and end date fields 
               If isNew OrElse WorkItem.RootWorkItem.State("StartDate") Is Nothing Then
                   ' Takes the date part only, so StartDate falls at midnight of the ARF cutoff
                   ' day.
                   WorkItem.RootWorkItem.State("StartDate") = DataService.ARFCutoffDate.Value.Date
               End If

               If isNew OrElse WorkItem.RootWorkItem.State("EndDate") Is Nothing Then
                   ' Moves the current local time to the last millisecond of the same day. For
                   ' example, 14:20:33.120 plus 9 h, 39 min, 26 s and 879 ms gives 23:59:59.999.
                   Dim currentDate As Date = Date.Now

                   currentDate = currentDate.AddHours(23 - currentDate.Hour)
                   currentDate = currentDate.AddMinutes(59 - currentDate.Minute)
                   currentDate = currentDate.AddSeconds(59 - currentDate.Second)
                   currentDate = currentDate.AddMilliseconds(999 - currentDate.Millisecond)

                   WorkItem.RootWorkItem.State("EndDate") = currentDate
               End If

               Dim mnrsrAccess As String = String.Empty
               Dim laID As Guid = Guid.Empty
               ' Guid.Empty is passed on when the vendor has no agency.
               If DataService.Vendor.LA_ID <> Guid.Empty Then
                   laID = DataService.Vendor.LA_ID
               End If

               ' The returned permission text is passed to OnVendorClick as the node to open, with
               ' False as its flag.
               mnrsrAccess = GetRSRPermission(laID)
               OnVendorClick(mnrsrAccess, False)
           End If
       End Sub

	''' <summary>
	''' Runs on the UI thread whenever VendorChanged is published. It refreshes the status data and
	''' the header, then re-checks Document Scan access for the current record's agency.
	''' </summary>
	<EventSubscription("VendorChanged", Thread:=ThreadOption.UserInterface)> _
	Public Sub OnVendorChanged(ByVal sender As Object, ByVal e As EventArgs)
		DataService.RefreshVendorStatusDc()
		Header.Refresh()

		Dim services As IVendorManagementDataModuleServices = WorkItem.Services.Get(Of IVendorManagementDataModuleServices)()
		If services IsNot Nothing Then
			If services.Vendor IsNot Nothing OrElse services.VendorRSR IsNot Nothing Then
				Dim laID As Guid = Guid.Empty

				If services.Vendor IsNot Nothing Then
					laID = services.Vendor.LA_ID
				ElseIf services.VendorRSR IsNot Nothing Then
					laID = services.VendorRSR.LA_ID
				End If

				' This check uses the three-argument GetAccess overload with "VM". If no Vendor or
				' VendorRSR is loaded, the menu keeps its previous state.
				Dim vmaccess As Infrastructure.Interface.IUnitAccess = GetAccess("VM", "MN Document Scan", laID)
				If _menuDocumentScan IsNot Nothing Then
					_menuDocumentScan.Enabled = vmaccess IsNot Nothing AndAlso vmaccess.CanAccess
				End If
			End If
		End If

	End Sub

	''' <summary>
	''' Roughly the reverse of AddCommands: header, then toolbar and menu items, then printout, save
	''' and edit entries.
	''' </summary>
	Protected Overrides Sub RemoveCommands()
		Header.Remove()
		RemoveMenus()
		OnDeletePrintoutMenu()
		RemoveSaveTask()
		RemoveEditMenu()
	End Sub

       ''' <summary>
       ''' Each item that was created is unhooked from its click handler and taken off its extension
       ''' site, and a FileMenuDelete notice is then published with its name. Items that were never
       ''' created are skipped.
       ''' </summary>
       Protected Sub RemoveMenus()
           If _newVendorButton IsNot Nothing Then
               RemoveHandler _newVendorButton.Click, AddressOf OnNewVendor
               WorkItem.UIExtensionSites("MainToolbar").Remove(_newVendorButton)
           End If
           RaiseEvent DeleteVendorFileMenu(Me, New Infrastructure.Interface.EventArgs(Of String)("New Vendor"))
           If _menuNewVendor IsNot Nothing Then
               RemoveHandler _menuNewVendor.Click, AddressOf OnNewVendor
               WorkItem.UIExtensionSites("File_DropDown").Remove(_menuNewVendor)
           End If

           RaiseEvent DeleteVendorFileMenu(Me, New Infrastructure.Interface.EventArgs(Of String)("New Vendor"))
           If _menuDocumentScan IsNot Nothing Then
               RemoveHandler _menuDocumentScan.Click, AddressOf OnDocumentScan
               WorkItem.UIExtensionSites("File_DropDown").Remove(_menuDocumentScan)
           End If

           RaiseEvent DeleteDocumentScanFileMenu(Me, New Infrastructure.Interface.EventArgs(Of String)("Document Scan"))


           If _vendorSearchButton IsNot Nothing Then
               RemoveHandler _vendorSearchButton.Click, AddressOf OnSearchVendor
               WorkItem.UIExtensionSites("MainToolbar").Remove(_vendorSearchButton)
           End If
           RaiseEvent DeleteVendorFileMenu(Me, New Infrastructure.Interface.EventArgs(Of String)("SearchVendor"))

           If _switchDataButton IsNot Nothing Then
               RemoveHandler _switchDataButton.Click, AddressOf OnSwitchData
               WorkItem.UIExtensionSites("MainToolbar").Remove(_switchDataButton)
           End If
           RaiseEvent DeleteVendorFileMenu(Me, New Infrastructure.Interface.EventArgs(Of String)("Switch Data"))

           ' Also clears _printoutMenus, so a later AddCommands can add the "edf" item again.
           RemovePrintoutMenus()
       End Sub

       ''' <summary>
       ''' With _switchData True, the loaded vendor data survives the reset.
       ''' </summary>
       Protected Overrides Sub ResetContext()
           If _switchData = False Then
               DataService.ClearVendorDataset()
           End If
       End Sub

	''' <summary>
	''' Saves whichever of the vendor and RSR records are loaded, and both when both are present.
	''' </summary>
	Protected Overrides Sub SaveData()
		If DataService.Vendor IsNot Nothing Then
               DataService.SaveVendor()

		End If
		If DataService.VendorRSR IsNot Nothing Then
               DataService.SaveVendorRSR()
		End If
	End Sub


#End Region

#Region "method private"

	''' <summary>
	''' Calling Validate on the active form commits the focused control's pending edit before the
	''' dirty check.
	''' </summary>
	<CommandHandler("edf")> _
	Private Sub Printclick(ByVal sender As Object, ByVal e As EventArgs)
		'1. if dirty save
		'2. fire event to open a rpt preview and send rpt type
		Dim activeview As Object = WorkItem.RootWorkItem.Workspaces("MainWorkspace").ActiveSmartPart
		If Not (activeview Is Nothing) AndAlso TypeOf (activeview) Is Form Then
			CType(activeview, Form).Validate()
		End If

		' Saves only when there are unsaved changes, then checks again. If the vendor is still
		' dirty after the save attempt, the print event is not fired.
		If (DataService.Vendor.CheckIfSaveNeeded) Then
			EndSave(Save)
		End If

		If (DataService.Vendor.CheckIfSaveNeeded = False) Then
			' Fired on the root work item with global scope, so a subscriber anywhere can open the
			' report preview.
			WorkItem.RootWorkItem.EventTopics("VendorDemographicsSummaryPrint").Fire(Me, New EventArgs, WorkItem.RootWorkItem, PublicationScope.Global)
		End If

	End Sub

	''' <summary>
	''' Adds the Ctrl+M "Vendor Demographics Summary" item to the root Printout drop-down and
	''' records it under "edf". Hashtable.Add throws on a duplicate key, so RemovePrintoutMenus must
	''' run before this is called again.
	''' </summary>
	Public Sub AddPrintoutMenuDemographicsSummary()
		Dim edfMenu As New ToolStripMenuItem
		With edfMenu
			.Name = "edf"
			.ShortcutKeys = Keys.Control Or Keys.M
			.Text = "Vendor Demographics Summary"
		End With

		WorkItem.RootWorkItem.UIExtensionSites("Pout_DropDown").Add(edfMenu)


		AddHandler edfMenu.Click, AddressOf Printclick

		_printoutMenus.Add("edf", edfMenu)
	End Sub

	Private Sub RemovePrintoutMenus()
		RemoveItems(Of ToolStripMenuItem)(_printoutMenus, "Pout_DropDown")
	End Sub

	''' <summary>
	''' Removes only the entries of the given item type, and only when the root work item has that
	''' extension site. The table is cleared in every case, so a second call does nothing.
	''' </summary>
	Private Sub RemoveItems(Of itemType As ToolStripItem)(ByVal items As Hashtable, ByVal uiSiteName As String)
		For Each value As Object In items.Values
			If TypeOf (value) Is itemType Then
				Dim item As itemType = CType(value, itemType)
				If WorkItem.RootWorkItem.UIExtensionSites.Contains(uiSiteName) Then
					WorkItem.RootWorkItem.UIExtensionSites(uiSiteName).Remove(item)
				End If
			End If
		Next
		items.Clear()
	End Sub


#End Region

End Class
