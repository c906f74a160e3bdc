' Turns selections in the navigation tree into globally published CAB event-broker topics, so the
' screen for each node is loaded by whichever subscribers listen for that topic. Through
' ISecurityService it answers the view's permission questions, and it relays several broker events
' back to the view. LoadModules, OnSimulateNodeClick and OnVendorOrRSRClick share one
' NodeClickEventArgs instance in _loadEventArgs, and LoadModules always clears it when it
' finishes. Root WorkItem state carries the next functional area and unit of work. A unit-of-work
' name is stored only if OnViewReady registered it before SetNextUnitOfWorkInRootWorkItem was
' called.
#Region "Imports"

Imports Microsoft.Practices.CompositeUI.SmartParts
Imports Microsoft.Practices.CompositeUI.Services
Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports TALMEBEX.Infrastructure.Interface.Infrastructure
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.VendorManagement.DataModule.Interface.Services
Imports TALMEBEX.VendorManagement.DataModule.Interface.BusinessEntities
Imports TALMEBEX.SecurityController.Interface
Imports TALMEBEX.SecurityController.Interface.Services
Imports SecurityEntities = TALMEBEX.SecurityController.Interface.BusinessEntities

Imports TALMEBEX.ErrorMessageControllers.Interface.BusinessEntities
Imports TALMEBEX.UIOutPutController.Interface.Services
Imports TALMEBEX.SystemParameterController.Interface.Services

#End Region

''' <summary>
''' The View and WorkItem members used throughout come from the Presenter(Of INavigationView) base
''' class.
''' </summary>
Public Class NavigationViewPresenter
    Inherits Presenter(Of INavigationView)

#Region "Private Vars"
    ''' <summary>
    ''' Backing field for DataService, which CAB fills through the ServiceDependency setter; members
    ''' that read _dataService directly depend on that injection having run.
    ''' </summary>
    Private _dataService As IVendorManagementDataModuleServices

    ''' <summary>
    ''' Holds the node-click arguments between the broker subscriptions that set it and LoadModules,
    ''' which reuses it if set and resets it to Nothing in its Finally block.
    ''' </summary>
    Private _loadEventArgs As NodeClickEventArgs
    ''' <summary>
    ''' Names accepted by SetNextUnitOfWorkInRootWorkItem; stays Nothing until
    ''' RegisterUnitOfWorkName first runs, and can hold duplicates because Add does not check for
    ''' them.
    ''' </summary>
    Dim _unitOfWorkNames As List(Of String)

#End Region

#Region "Interface Methods and Properties"

#Region "Events"

#Region "CanMoveFromView"
    ''' <summary>
    ''' Published globally, so any open view subscribed to "CloseYourView" can veto leaving the
    ''' current view.
    ''' </summary>
    <EventPublication("CloseYourView", PublicationScope.Global)> _
    Public Event CloseYourView As System.EventHandler(Of TALMEBEX.Infrastructure.Interface.EventArgs(Of Boolean))

    ''' <summary>
    ''' Starts the shared flag at True and lets every subscriber overwrite args.Data, so the last
    ''' writer wins; with no subscribers the result stays True.
    ''' </summary>
    Public Function CanMoveFromView() As Boolean
        Dim args = New TALMEBEX.Infrastructure.Interface.EventArgs(Of Boolean)(True)
        RaiseEvent CloseYourView(Me, args)
        Return args.Data
    End Function
#End Region

    ''' <summary>
    ''' Each topic string here matches the node name that LoadModules tests in its Select Case, so
    ''' adding a node needs both a published event and a matching Case.
    ''' </summary>
    <EventPublication("nodeApplicationDetails", PublicationScope.Global)> _
        Public Event LoadApplicationDetails As EventHandler(Of EventArgs)

    <EventPublication("nodeApplicationLimitingCriteria", PublicationScope.Global)> _
        Public Event LoadApplicationLimitingCriteria As EventHandler(Of EventArgs)

    <EventPublication("nodeApplicationMilestones", PublicationScope.Global)> _
        Public Event LoadApplicationMilestones As EventHandler(Of EventArgs)

    <EventPublication("nodeApplicationSelectionCriteria", PublicationScope.Global)> _
        Public Event LoadApplicationSelectionCriteria As EventHandler(Of EventArgs)

    <EventPublication("nodeChainContacts", PublicationScope.Global)> _
        Public Event LoadChainContacts As EventHandler(Of EventArgs)

    <EventPublication("nodeChainInformation", PublicationScope.Global)> _
        Public Event LoadChainInformation As EventHandler(Of EventArgs)

    <EventPublication("nodeChainLists", PublicationScope.Global)> _
        Public Event LoadChainVendorList As EventHandler(Of EventArgs)

    <EventPublication("nodeComplianceActivity", PublicationScope.Global)> _
        Public Event LoadComplianceActivity As EventHandler(Of EventArgs)

    <EventPublication("nodeEducationalBuy", PublicationScope.Global)> _
    Public Event LoadEducationalBuy As EventHandler(Of EventArgs)

    <EventPublication("nodeEventsSummary", PublicationScope.Global)> _
        Public Event LoadEventsSummary As EventHandler(Of EventArgs)

    <EventPublication("nodeFIDetail", PublicationScope.Global)> _
        Public Event LoadFIDetail As EventHandler(Of EventArgs)

    <EventPublication("nodeInvestigationDetails", PublicationScope.Global)> _
        Public Event LoadInvestigationDetails As EventHandler(Of EventArgs)

    <EventPublication("nodeAppealLog", PublicationScope.Global)> _
    Public Event LoadInvestigationAppealLog As EventHandler(Of EventArgs)

    <EventPublication("nodeInventoryAudit", PublicationScope.Global)> _
        Public Event LoadInventoryAudit As EventHandler(Of EventArgs)

    <EventPublication("nodeFeedback", PublicationScope.Global)> _
Public Event LoadOversightFeedback As EventHandler(Of EventArgs)

    <EventPublication("nodeOwnerContacts", PublicationScope.Global)> _
        Public Event LoadOwnerContacts As EventHandler(Of EventArgs)

    <EventPublication("nodeOwnerLists", PublicationScope.Global)> _
        Public Event LoadOwnerChildLists As EventHandler(Of EventArgs)

    <EventPublication("nodeOwnerInformation", PublicationScope.Global)> _
    Public Event LoadOwnerInformation As EventHandler(Of EventArgs)

    <EventPublication("nodePeerGroup", PublicationScope.Global)> _
Public Event LoadPeerGroup As EventHandler(Of EventArgs)

    <EventPublication("nodeRecordSurvey", PublicationScope.Global)> _
    Public Event LoadRecordSurvey As EventHandler(Of EventArgs)

    <EventPublication("nodeReissueFItoVendor", PublicationScope.Global)> _
    Public Event LoadReissueFItoVendor As EventHandler(Of EventArgs)

    <EventPublication("nodeRisks", PublicationScope.Global)> _
Public Event LoadRisks As EventHandler(Of EventArgs)

    <EventPublication("nodeRoutineMonitoring", PublicationScope.Global)> _
    Public Event LoadRoutineMonitoring As EventHandler(Of EventArgs)

    <EventPublication("nodeSetupSurvey", PublicationScope.Global)> _
    Public Event LoadSetupSurvey As EventHandler(Of EventArgs)

    <EventPublication("nodeSurveyList", PublicationScope.Global)> _
        Public Event LoadSurveyList As EventHandler(Of EventArgs)

    <EventPublication("nodeSurveyResults", PublicationScope.Global)> _
        Public Event LoadSurveyResults As EventHandler(Of EventArgs)

    <EventPublication("nodeVendorDateAlerts", PublicationScope.Global)> _
       Public Event LoadVendorDateAlerts As EventHandler(Of EventArgs)

    <EventPublication("nodeCollections", PublicationScope.Global)> _
        Public Event LoadVendorCollections As EventHandler(Of EventArgs)

    <EventPublication("nodeVendorDemographics", PublicationScope.Global)> _
        Public Event LoadVendorDemographics As EventHandler(Of EventArgs)

    <EventPublication("nodeVendorGroupTraining", PublicationScope.Global)> _
        Public Event LoadVendorGroupTraining As EventHandler(Of EventArgs)

    <EventPublication("nodeVendorLog", PublicationScope.Global)> _
    Public Event LoadVendorLog As EventHandler(Of EventArgs)

    <EventPublication("nodeOperations", PublicationScope.Global)> _
   Public Event LoadVendorOperations As EventHandler(Of EventArgs)

    <EventPublication("nodeSales", PublicationScope.Global)> _
   Public Event LoadVendorSales As EventHandler(Of EventArgs)

    <EventPublication("nodeVendorSearch", PublicationScope.Global)> _
        Public Event LoadVendorSearch As EventHandler(Of EventArgs)

    <EventPublication("nodeVendorList", PublicationScope.Global)> _
       Public Event LoadVendorList As EventHandler(Of EventArgs)

    <EventPublication("nodeStatusDetails", PublicationScope.Global)> _
   Public Event LoadVendorStatus As EventHandler(Of EventArgs)

    <EventPublication("nodeStatusAppealLog", PublicationScope.Global)> _
Public Event LoadVendorStatusAppealLog As EventHandler(Of EventArgs)

    <EventPublication("nodeVendorsWholesalers", PublicationScope.Global)> _
    Public Event LoadVendorWholesalers As EventHandler(Of EventArgs)

    <EventPublication("nodeViolationSummary", PublicationScope.Global)> _
Public Event LoadViolationSummary As EventHandler(Of EventArgs)

    <EventPublication("nodeVendorTraining", PublicationScope.Global)> _
   Public Event LoadVendorTraining As EventHandler(Of EventArgs)

    <EventPublication("nodeWholesalerContacts", PublicationScope.Global)> _
        Public Event LoadWholesalerContacts As EventHandler(Of EventArgs)

    <EventPublication("nodeWholesalerInformation", PublicationScope.Global)> _
        Public Event LoadWholesalerInformation As EventHandler(Of EventArgs)

    <EventPublication("nodeWholesalerLists", PublicationScope.Global)> _
        Public Event LoadWholesalerVendorList As EventHandler(Of EventArgs)

    ''' <summary>
    ''' These four topics and their node names begin with an upper-case "N", and LoadModules must
    ''' match that exact casing, because the default binary Option Compare makes Select Case string
    ''' tests case-sensitive.
    ''' </summary>
    <EventPublication("NodeAdjustments", PublicationScope.Global)> _
    Public Event LoadAdjustments As EventHandler(Of EventArgs)

    <EventPublication("NodeAutoReconFiles", PublicationScope.Global)> _
    Public Event LoadAutoReconFiles As EventHandler(Of EventArgs)

    <EventPublication("NodeClaimErrors", PublicationScope.Global)> _
    Public Event LoadClaimErrors As EventHandler(Of EventArgs)

    <EventPublication("NodeNoticeOfChange", PublicationScope.Global)> _
    Public Event LoadNoticeOfChange As EventHandler(Of EventArgs)
#End Region

#Region "Properties"
    ''' <summary>
    ''' CAB injects IVendorManagementDataModuleServices when the presenter is built; LoadModules
    ''' also sets DataService.UnitName before it raises any node event.
    ''' </summary>
    <ServiceDependency()> _
        Public Property DataService() As IVendorManagementDataModuleServices
        Get
            Return _dataService
        End Get
        Set(ByVal value As IVendorManagementDataModuleServices)
            _dataService = value
        End Set
    End Property
#End Region

#Region "Methods"
    ' Reset the security permissions assigned to current user and requery
    ' the permission again.  
    Public Sub ResetSecurity()
        ' Hands the reset to the shared security service, so later permission queries through
        ' GetAccess and GetAccessToUnit see the freshly requeried rights.
        WorkItem.Services.Get(Of ISecurityService)().ResetSecurity()
    End Sub

    ''' <summary>
    ''' Unlike the GetAccessToUnit overloads, this passes the caller's name as the first argument of
    ''' the two-argument GetUnitPermission instead of fixing the module code "VM"; a missing
    ''' permission gives False.
    ''' </summary>
    Public Function GetAccess(ByVal name As String, ByVal laId As Guid) As Boolean
        Dim retVal = WorkItem.Services.Get(Of ISecurityService).GetUnitPermission(name, laId)
        Return retVal IsNot Nothing AndAlso retVal.CanAccess
    End Function

    ''' <summary>
    ''' Checks CanEnable on the caller's "VM" permission; rtnVal defaults to False, so an unknown
    ''' unit name is treated as not enabled.
    ''' </summary>
    Public Function GetAccessToUnit(ByVal name As String) As Boolean
        Dim rtnVal As Boolean

        ' Get the permission for this code in the VM Module for the given unit of work
        Dim permission As SecurityEntities.Permission = _
            WorkItem.Services.Get(Of ISecurityService)().GetMyPermission("VM", name)

        If permission IsNot Nothing Then
            rtnVal = permission.CanEnable
        End If
        Return rtnVal
    End Function

    ''' <summary>
    ''' Scopes the lookup by laId and checks CanAccess instead of CanEnable, so the same unit can be
    ''' allowed for one laId and refused for another.
    ''' </summary>
    Public Function GetAccessToUnit(ByVal name As String, ByVal laId As Guid) As Boolean
        Dim rtnVal As Boolean

        ' Get the permission for this code in the VM Module for the given unit of work
        Dim permission = WorkItem.Services.Get(Of ISecurityService)().GetUnitPermission("VM", name, laId)

        If permission IsNot Nothing Then
            rtnVal = permission.CanAccess
        End If
        Return rtnVal
    End Function

    ''' <summary>
    ''' Same lookup as the one-argument GetAccessToUnit, but it reports CanUpdate, so a unit can be
    ''' enabled for viewing while updates are refused.
    ''' </summary>
    Public Function GetUpdateAccessToUnit(ByVal name As String) As Boolean
        Dim rtnVal As Boolean

        ' Get the permission for this code in the VM Module for the given unit of work
        Dim permission As SecurityEntities.Permission = _
            WorkItem.Services.Get(Of ISecurityService)().GetMyPermission("VM", name)

        If permission IsNot Nothing Then
            rtnVal = permission.CanUpdate
        End If
        Return rtnVal
    End Function

    ''' <summary>
    ''' A plain pass-through to the data service, so the view asks the presenter rather than calling
    ''' the service itself.
    ''' </summary>
    Friend Function IsEbtFoodDelivery() As Boolean
        Return _dataService.IsEbtFoodDelivery()
    End Function

    ''' <summary>
    ''' The nullable result is returned unchanged, so a Nothing from the data service reaches the
    ''' caller as Nothing, not False.
    ''' </summary>
    Friend Function IsOnlineEBT() As Boolean?
        Return _dataService.IsOnlineEBT()
    End Function

    Friend Function EBTDeliveryHost() As String
        Return _dataService.EBTDeliveryHost()
    End Function

    ''' <summary>
    ''' The True argument asks CAB to throw when ISystemParameterService is not registered rather
    ''' than return Nothing.
    ''' </summary>
    Friend Function IsUseReissuetoVendor() As Boolean
        Dim systemParmService As ISystemParameterService = WorkItem.Services.Get(Of ISystemParameterService)(True)

        Dim paramName = "Vendor.UseReissuetoVendor"
        Dim sysParam = systemParmService.GetSystemParameter(paramName)

        Dim paramVal As Boolean = False
        ' The trimmed, upper-cased comparison accepts any casing and padding; for example " yes "
        ' becomes "YES" and gives True, while "Y" or "NO" leave the default False.
        If sysParam.CharacterValue.Trim.ToUpperInvariant = "YES" Then
            paramVal = True
        End If

        Return paramVal
    End Function

#End Region

#Region "Event Subscriptions"
    ''' <summary>
    ''' Stores the converted arguments in _loadEventArgs before asking the view to act on the node,
    ''' so a LoadModules call made before the field is cleared reuses these arguments, with its node
    ''' and unit names overwritten.
    ''' </summary>
    <EventSubscription("simulateNodeClick", ThreadOption.UserInterface)> _
    Public Sub OnSimulateNodeClick(ByVal sender As Object, ByVal e As EventArgs)
        _loadEventArgs = NodeClickEventArgs.Convert(e)
        View.OnSimulateNodeClick(_loadEventArgs.NodeClickInfo.NodeName)
    End Sub

    ''' <summary>
    ''' Like OnSimulateNodeClick, this keeps the converted arguments in _loadEventArgs and also
    ''' passes their Third value to the view alongside the node name.
    ''' </summary>
    <EventSubscription("VendorClick", ThreadOption.UserInterface)> _
        Public Sub OnVendorOrRSRClick(ByVal sender As Object, ByVal e As EventArgs)
        _loadEventArgs = NodeClickEventArgs.Convert(e)
        View.VendorOrRSRClick(_loadEventArgs.NodeClickInfo.NodeName, _loadEventArgs.Third)
    End Sub

    ''' <summary>
    ''' Works as a request and reply: the publisher supplies a Guid in e.First and, after raising
    ''' the event, reads the view's permission answer back from e.Second.
    ''' </summary>
    <EventSubscription("RequestRSRPermission", ThreadOption.UserInterface)> _
    Public Sub OnRSRPermissionRequested(ByVal sender As Object, ByVal e As EventArgs(Of Guid, String))
        e.Second = View.GetRSRPermission(e.First)
    End Sub

    <EventSubscription("VendorChanged", ThreadOption.UserInterface)> _
    Public Sub OnVendorChanged(ByVal sender As Object, ByVal e As EventArgs)
        View.OnVendorChanged()
    End Sub

    ''' <summary>
    ''' BeforeProcess and AfterProcess come in pairs and switch the view's busy state on and off; a
    ''' missing AfterProcess leaves the view marked busy.
    ''' </summary>
    <EventSubscription("BeforeProcess", ThreadOption.UserInterface)> _
    Public Sub OnBeforeProcess(ByVal sender As Object, ByVal e As EventArgs)
        View.ProcessIsOn(True)
    End Sub

    <EventSubscription("AfterProcess", ThreadOption.UserInterface)> _
        Public Sub OnAfterProcess(ByVal sender As Object, ByVal e As EventArgs)
        View.ProcessIsOn(False)
    End Sub

#End Region

#End Region

#Region "Methods"

    ''' <summary>
    ''' Locks the mouse and stamps the node and unit names onto the shared arguments. It then raises
    ''' the one event whose topic matches nodeName; a name that matches no Case raises nothing and
    ''' only resets the state.
    ''' </summary>
    Public Sub LoadModules(ByVal nodeName As String, ByVal unitName As String)
        Me.LockMouse()

        ' Reuses arguments left by OnSimulateNodeClick or OnVendorOrRSRClick, so their extra data
        ' such as Third reaches the subscribers; otherwise a fresh instance is built.
        If _loadEventArgs Is Nothing Then
            _loadEventArgs = New NodeClickEventArgs
        End If

        _loadEventArgs.NodeClickInfo.NodeName = nodeName
        _loadEventArgs.NodeClickInfo.UnitName = unitName

        ' Set before any event is raised, so subscribers that read the data service during their
        ' handler already see the selected unit.
        DataService.UnitName = unitName
        Try
            ' Matching is exact and case-sensitive: "nodeadjustments" would fall through, because
            ' only "NodeAdjustments" is listed.
            Select Case nodeName
                Case "nodeApplicationDetails"
                    RaiseEvent LoadApplicationDetails(Me, _loadEventArgs)
                Case "nodeApplicationLimitingCriteria"
                    RaiseEvent LoadApplicationLimitingCriteria(Me, _loadEventArgs)
                Case "nodeApplicationMilestones"
                    RaiseEvent LoadApplicationMilestones(Me, _loadEventArgs)
                Case "nodeApplicationSelectionCriteria"
                    RaiseEvent LoadApplicationSelectionCriteria(Me, _loadEventArgs)
                Case "nodeChainContacts"
                    RaiseEvent LoadChainContacts(Me, _loadEventArgs)
                Case "nodeChainInformation"
                    RaiseEvent LoadChainInformation(Me, _loadEventArgs)
                Case "nodeChainLists"
                    RaiseEvent LoadChainVendorList(Me, _loadEventArgs)
                Case "nodeComplianceActivity"
                    RaiseEvent LoadComplianceActivity(Me, _loadEventArgs)
                Case "nodeEducationalBuy"
                    RaiseEvent LoadEducationalBuy(Me, _loadEventArgs)
                Case "nodeEventsSummary"
                    RaiseEvent LoadEventsSummary(Me, _loadEventArgs)
                Case "nodeFIDetail"
                    RaiseEvent LoadFIDetail(Me, _loadEventArgs)
                Case "nodeInventoryAudit"
                    RaiseEvent LoadInventoryAudit(Me, _loadEventArgs)
                Case "nodeAppealLog"
                    RaiseEvent LoadInvestigationAppealLog(Me, _loadEventArgs)
                Case "nodeInvestigationDetails"
                    RaiseEvent LoadInvestigationDetails(Me, _loadEventArgs)
                Case "nodeFeedback"
                    RaiseEvent LoadOversightFeedback(Me, _loadEventArgs)
                Case "nodeOwnerLists"
                    RaiseEvent LoadOwnerChildLists(Me, _loadEventArgs)
                Case "nodeOwnerContacts"
                    RaiseEvent LoadOwnerContacts(Me, _loadEventArgs)
                Case "nodeOwnerInformation"
                    RaiseEvent LoadOwnerInformation(Me, _loadEventArgs)
                Case "nodePeerGroup"
                    RaiseEvent LoadPeerGroup(Me, _loadEventArgs)
                Case "nodeRecordSurvey"
                    RaiseEvent LoadRecordSurvey(Me, _loadEventArgs)
                Case "nodeReissueFItoVendor"
                    RaiseEvent LoadReissueFItoVendor(Me, _loadEventArgs)
                Case "nodeRisks"
                    RaiseEvent LoadRisks(Me, _loadEventArgs)
                Case "nodeRoutineMonitoring"
                    RaiseEvent LoadRoutineMonitoring(Me, _loadEventArgs)
                Case "nodeSetupSurvey"
                    RaiseEvent LoadSetupSurvey(Me, _loadEventArgs)
                Case "nodeSurveyList"
                    RaiseEvent LoadSurveyList(Me, _loadEventArgs)
                Case "nodeSurveyResults"
                    RaiseEvent LoadSurveyResults(Me, _loadEventArgs)
                Case "nodeVendorDateAlerts"
                    RaiseEvent LoadVendorDateAlerts(Me, _loadEventArgs)
                Case "nodeCollections"
                    RaiseEvent LoadVendorCollections(Me, _loadEventArgs)
                Case "nodeVendorDemographics"
                    RaiseEvent LoadVendorDemographics(Me, _loadEventArgs)
                Case "nodeVendorGroupTraining"
                    RaiseEvent LoadVendorGroupTraining(Me, _loadEventArgs)
                Case "nodeVendorNew"
                    ' Create the new vendor now.  Create it here in the NavigationView
                    ' Presenter because this event should be more of a response
                    ' to an OnVendorChanged event than "LoadVendorDemographic".
                    DataService.CreateNewVendor()
                    ' Because no events are firing when a new vendor is created
                    ' the Vendor WorkItem isn't getting initialized yet.
                    RaiseEvent LoadVendorDemographics(Me, _loadEventArgs)
                ' The "nodeVendorNew" branch above is the only case that changes data before
                ' raising: it creates the vendor first, then reuses the demographics event so the
                ' new record opens on that screen.
                Case "nodeVendorLog"
                    RaiseEvent LoadVendorLog(Me, _loadEventArgs)
                Case "nodeOperations"
                    RaiseEvent LoadVendorOperations(Me, _loadEventArgs)
                Case "nodeVendorSearch"
                    RaiseEvent LoadVendorSearch(Me, _loadEventArgs)
                Case "nodeVendorList"
                    RaiseEvent LoadVendorList(Me, _loadEventArgs)
                Case "nodeSales"
                    RaiseEvent LoadVendorSales(Me, _loadEventArgs)
                Case "nodeStatusDetails"
                    RaiseEvent LoadVendorStatus(Me, _loadEventArgs)
                Case "nodeStatusAppealLog"
                    RaiseEvent LoadVendorStatusAppealLog(Me, _loadEventArgs)
                Case "nodeVendorTraining"
                    RaiseEvent LoadVendorTraining(Me, _loadEventArgs)
                Case "nodeVendorsWholesalers"
                    RaiseEvent LoadVendorWholesalers(Me, _loadEventArgs)
                Case "nodeViolationSummary"
                    RaiseEvent LoadViolationSummary(Me, _loadEventArgs)
                Case "nodeWholesalerContacts"
                    RaiseEvent LoadWholesalerContacts(Me, _loadEventArgs)
                Case "nodeWholesalerInformation"
                    RaiseEvent LoadWholesalerInformation(Me, _loadEventArgs)
                Case "nodeWholesalerLists"
                    RaiseEvent LoadWholesalerVendorList(Me, _loadEventArgs)
                Case "NodeAdjustments"
                    RaiseEvent LoadAdjustments(Me, _loadEventArgs)
                ' Two node names lead to one topic, so choosing "nodeDailyActivity" loads the same
                ' screen as "NodeAutoReconFiles", with the original node name still inside the
                ' arguments.
                Case "nodeDailyActivity", "NodeAutoReconFiles"
                    RaiseEvent LoadAutoReconFiles(Me, _loadEventArgs)
                Case "NodeClaimErrors"
                    RaiseEvent LoadClaimErrors(Me, _loadEventArgs)
                Case "NodeNoticeOfChange"
                    RaiseEvent LoadNoticeOfChange(Me, _loadEventArgs)
            End Select
        Finally
            ' Clearing in Finally means stale arguments from one click can never carry over into
            ' the next LoadModules call, even when a subscriber throws; the mouse is unlocked on
            ' that path too.
            _loadEventArgs = Nothing
            Me.UnLockMouse()
        End Try
    End Sub

    ''' <summary>
    ''' Keeps only one of the two datasets loaded, using the vendor and dates held in root WorkItem
    ''' state. For example, with RSR data loaded and vendorData True, it calls ClearVendorDataset
    ''' and then, if Data is Nothing, calls GetVendor with the stored VendorID.
    ''' </summary>
    Public Sub GetVendorOrRSRData(ByVal vendorData As Boolean)
        If vendorData Then
            ' Clears first so that loading vendor data does not sit alongside RSR data that is
            ' already loaded.
            If _dataService.DataRSR IsNot Nothing Then
                _dataService.ClearVendorDataset()
            End If
            If _dataService.Data Is Nothing Then
                _dataService.GetVendor(CType(WorkItem.RootWorkItem.State("VendorID"), Guid))
            End If
        Else
            If _dataService.Data IsNot Nothing Then
                _dataService.ClearVendorDataset()
            End If
            ' The RSR load also needs "StartDate" and "EndDate" in root state, which are converted
            ' with CDate, so they must hold date-convertible values.
            If _dataService.DataRSR Is Nothing Then
                _dataService.GetVendorRSR(CType(WorkItem.RootWorkItem.State("VendorID"), Guid), CDate(WorkItem.RootWorkItem.State("StartDate")), CDate(WorkItem.RootWorkItem.State("EndDate")))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Closes through the base presenter first, then drops "NextUnitOfWork" so that a stored target
    ''' is used for at most one navigation.
    ''' </summary>
    Public Sub OnCloseView()
        MyBase.CloseView()

        ' Remove the NextUnitOfWork from the root workitems workstate, This is
        ' to ensure that it only is used once so that it is not mistakely used again
        With WorkItem.RootWorkItem.State
            .Remove("NextUnitOfWork")
        End With
    End Sub

    ''' <summary>
    ''' Runs once the view is ready. It enables the "Change Clinic" and "NewVendor" commands while
    ''' this module is active and fills the list of unit-of-work names that
    ''' SetNextUnitOfWorkInRootWorkItem will accept.
    ''' </summary>
    Public Overrides Sub OnViewReady()
        MyBase.OnViewReady()

        ' Enable the change clinic Command while in the VM module
        WorkItem.Commands.Item("Change Clinic").Status = Microsoft.Practices.CompositeUI.Commands.CommandStatus.Enabled

        WorkItem.Commands.Item("NewVendor").Status = Microsoft.Practices.CompositeUI.Commands.CommandStatus.Enabled

        'Added the following to set the next unit of work
        ' if the working unit of work is selected by another controller
        RegisterUnitOfWorkName("Owners")
        ' These six names are the only values SetNextUnitOfWorkInRootWorkItem will store unless a
        ' subclass registers more through the protected RegisterUnitOfWorkName.
        RegisterUnitOfWorkName("Chains")
        RegisterUnitOfWorkName("Wholesalers")
        RegisterUnitOfWorkName("Vendors")
        RegisterUnitOfWorkName("Process Survey")
        RegisterUnitOfWorkName("RSR")

    End Sub

    'This was added to allow multiple frames to be registered
    Protected Sub RegisterUnitOfWorkName(ByVal value As String)
        If _unitOfWorkNames Is Nothing Then
            _unitOfWorkNames = New List(Of String)
        End If
        _unitOfWorkNames.Add(value)
    End Sub

    ''' <summary>
    ''' Marks "VM" as the functional area to open next in root WorkItem state, where other
    ''' controllers can read it.
    ''' </summary>
    Private Sub SetNextFunctionalArea()
        With WorkItem.RootWorkItem
            .State("NextFunctionalArea") = "VM"
        End With
    End Sub

    ''' <summary>
    ''' Always sets the functional area, then either stores the unit of work or removes the key. For
    ''' example, "Vendors" after OnViewReady is stored, while "Reports", or any name before
    ''' OnViewReady, removes an older stored value so it is not reused.
    ''' </summary>
    Public Sub SetNextUnitOfWorkInRootWorkItem(ByVal value As String)
        SetNextFunctionalArea()
        If Not _unitOfWorkNames Is Nothing AndAlso _unitOfWorkNames.Contains(value) Then
            With WorkItem.RootWorkItem
                .State("NextUnitOfWork") = value
            End With
        Else
            'When the UnitOfWork is not found it will be ignored.
            With WorkItem.RootWorkItem
                .State.Remove("NextUnitOfWork")
            End With
        End If
    End Sub


#End Region

End Class
