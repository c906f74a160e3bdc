' Presents the Vendor Management entry in the left Outlook bar workspace and, when that area is
' requested, loads its modules and shows its navigation view. GetAccess asks the security service
' about the "VM" area, and the result enables or disables the view's smart part and decides
' whether a clinic change refreshes or closes the navigation view. OnLoadVM creates the navigation
' view and loads modules only the first time, while each call refreshes the local cache, shows the
' view and publishes status and bring-to-front events. Module loading reads a base catalog and
' then a second catalog chosen by the food benefit delivery method parameter.
Imports TALMEBEX.Infrastructure.Library
Imports TALMEBEX.Infrastructure.Controls
Imports TALMEBEX.Infrastructure.Interface
Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports Microsoft.Practices.CompositeUI.Services
Imports TALMEBEX.VendorManagement.DataModule.Interface.Services
Imports TALMEBEX.VendorManagement.DataModule.Interface.BusinessEntities
Imports TALMEBEX.SecurityController.Interface.Services
Imports TALMEBEX.SecurityController.Interface
Imports TALMEBEX.SystemParameterController.Interface.Services
Imports TALMEBEX.SystemParameterController.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Library.Services
Imports Microsoft.Practices.CompositeUI.Configuration
Imports TALMEBEX.Infrastructure.Interface.UI
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Library.SmartParts
Imports SCSFContrib.CompositeUI.WinForms.Workspaces
Imports Microsoft.Practices.CompositeUI.SmartParts
Imports TALMEBEX.Infrastructure.Library.ServiceAgent
Imports TALMEBEX.LA.DataModule.Interface

Public Class VMViewPresenter
    Inherits TALMEBEX.Infrastructure.Interface.Presenter(Of IVMView)


#Region "Private Variable Declarations"

    ''' <summary>
    ''' Created on the first LoadVM event and set back to Nothing when a clinic change removes
    ''' access, so the next LoadVM recreates it and loads modules again.
    ''' </summary>
    Private _navigationView As NavigationView


#End Region

#Region "Events"

    <EventPublication("BringToFrontSystemMessages", PublicationScope.Global)> Public Event BringToFrontSystemMessages As EventHandler(Of EventArgs)
    ''' <summary>
    ''' Published under the global "StatusUpdate" topic with the message text as its data.
    ''' </summary>
    <EventPublication("StatusUpdate", PublicationScope.Global)> Public Event ShowStatusMessage As EventHandler(Of TALMEBEX.Infrastructure.Interface.EventArgs(Of String))

#End Region


#Region "Private Methods"


#Region "Initialize Module"

    Private Function CheckModuleLoaded(ByVal [module] As IModuleInfo) As Boolean
        Dim bFound As Boolean

        'Step through each module that has already been loaded to see if this module has been loaded.
        Dim loadedModules As IList(Of Microsoft.Practices.CompositeUI.Services.LoadedModuleInfo) = _
                       MyBase.WorkItem.Services.Get(Of Microsoft.Practices.CompositeUI.Services.IModuleLoaderService).LoadedModules

        For Each moduleInfo As Microsoft.Practices.CompositeUI.Services.LoadedModuleInfo In loadedModules
            ' Matches by file name, trimmed and compared case-insensitively under the current
            ' culture, between the loaded assembly's manifest module and the module's
            ' AssemblyFile; an empty loaded list gives False.
            bFound = moduleInfo.Assembly.ManifestModule.Name.Trim().Equals([module].AssemblyFile.Trim(), StringComparison.CurrentCultureIgnoreCase)
            'if the module has already been loaded then bFound will equal true and we will exit the loop.
            If bFound Then
                Exit For
            End If
        Next

        Return bFound
    End Function

    Public Sub DisplayStatusMessage(ByVal message As String, ByVal cursor As System.Windows.Forms.Cursor)
        RaiseEvent ShowStatusMessage(Me, New TALMEBEX.Infrastructure.Interface.EventArgs(Of String)(message))
        ' Lets pending window messages run so the status text can show before the long work that
        ' follows.
        System.Windows.Forms.Application.DoEvents()
    End Sub
    Public Function GetAccess() As Boolean
        Dim securityService As ISecurityService = MyBase.WorkItem.Services.Get(Of ISecurityService)()

        ' Asks whether the current user may reach the "VM" system area; both the view and the
        ' clinic-change handler rely on this answer.
        Return securityService.CanIAccessSystemAreas("VM")

    End Function

#End Region ' Initialize Module Methods

#End Region ' Private Methods
    Private Sub LoadModules()

        Dim catalogSvc As IModuleInfoStore = MyBase.WorkItem.Services.Get(Of IModuleInfoStore)(True)

        ' Points the process's current directory at the startup folder; the catalog names set
        ' below are bare file names.
        System.Environment.CurrentDirectory = System.Windows.Forms.Application.StartupPath

        catalogSvc.SetCatalogPath("VMCatalog.xml")

        Dim enumerator As IModuleEnumerator = MyBase.WorkItem.Services.Get(Of IModuleEnumerator)(True)

        ' Enumeration reads whatever catalog path is set at that moment, so the path must be set
        ' before each EnumerateModules call; the same enumerator is reused below.
        Dim moduleToLoad As IModuleInfo() = enumerator.EnumerateModules()

        Dim loaderSvc As IModuleLoaderService = MyBase.WorkItem.Services.Get(Of Microsoft.Practices.CompositeUI.Services.IModuleLoaderService)()

        For Each moduleInfo As IModuleInfo In moduleToLoad

            ' Modules already loaded by any earlier catalog are skipped, so repeated calls load
            ' nothing twice.
            If Not CheckModuleLoaded(moduleInfo) Then
                loaderSvc.Load(MyBase.WorkItem.RootWorkItem, moduleInfo)
            End If

        Next


        ' If Vendor Management, load either EBT or FI depending upon system preference.
        Dim systemParameter As cSystemParameter = MyBase.WorkItem.Services.Get(Of ISystemParameterService)() _
             .GetSystemParameter("System.FoodBenefitDeliveryMethod")

        ' An empty or missing value loads only the base catalog.
        If Not String.IsNullOrEmpty(systemParameter.CharacterValue) Then

            ' Trimming and upper-casing mean " ebt " also selects the EBT catalog; values other
            ' than EBT and FI load nothing more.
            If systemParameter.CharacterValue.Trim().ToUpper() = "EBT" Then
                ' FIS load
                MyBase.WorkItem.Services.Get(Of IModuleInfoStore)(True).SetCatalogPath("VMEBTCatalog.xml")

                Dim moduleToLoadFIS As IModuleInfo() = enumerator.EnumerateModules()

                For Each moduleInfo As IModuleInfo In moduleToLoadFIS

                    If Not CheckModuleLoaded(moduleInfo) Then
                        loaderSvc.Load(MyBase.WorkItem.RootWorkItem, moduleInfo)
                    End If

                Next

                Return
            ElseIf systemParameter.CharacterValue.Trim().ToUpper() = "FI" Then
                'FI load
                MyBase.WorkItem.Services.Get(Of IModuleInfoStore)(True).SetCatalogPath("VMFICatalog.xml")

                Dim moduleToLoadFI As IModuleInfo() = enumerator.EnumerateModules()

                For Each moduleInfo As IModuleInfo In moduleToLoadFI

                    If Not CheckModuleLoaded(moduleInfo) Then
                        loaderSvc.Load(MyBase.WorkItem.RootWorkItem, moduleInfo)
                    End If

                Next

            End If
        End If

    End Sub
#Region "Event Handlers"

#Region "Subscriptions"

    <EventSubscription("ClinicChanged", Thread:=ThreadOption.UserInterface)> _
    Public Sub OnClinicChanged(ByVal sender As Object, ByVal e As TALMEBEX.Infrastructure.Interface.EventArgs(Of String))
        Dim leftWorkspace As OutlookBarWorkspace = Me.WorkItem.Workspaces("LeftWorkspace")

        ' Access is re-evaluated on every clinic change, and the Outlook bar entry is enabled or
        ' disabled to match.
        Dim accessChange As Boolean = GetAccess()
        leftWorkspace.EnableSmartPart(Me.View, accessChange)


        ' Only a change tagged "VM" while a navigation view exists goes further.
        If Not e.Data Is Nothing AndAlso e.Data.Equals("VM") AndAlso Me._navigationView IsNot Nothing Then
            If accessChange Then ' Refresh

                ' With access kept, security and navigation are rebuilt for the new clinic.
                Me._navigationView.ResetSecurity()

                Me._navigationView.SetNavigation()
            Else ' Close
                e.Data = Nothing
                ' Without access the view is closed, disposed and dropped, so a later LoadVM
                ' builds a fresh one.
                leftWorkspace.Close(Me._navigationView)

                Me._navigationView.Dispose()
                Me._navigationView = Nothing
            End If
        End If

    End Sub

    Public Sub OnCloseView()

        Me.CloseView()

    End Sub

    <EventSubscription("LoadVM", Thread:=ThreadOption.UserInterface)> _
     Public Sub OnLoadVM(ByVal sender As Object, ByVal e As EventArgs)


        ' To initialize new Module we now need add the presentor to the current module Work item.

        If Me._navigationView Is Nothing Then
            ' This branch runs once per navigation view, so module loading and the status messages
            ' around it are not repeated on later requests.
            Me._navigationView = MyBase.WorkItem.SmartParts.AddNew(Of NavigationView)()

            DisplayStatusMessage("Preparing  Vendor Management...", Cursors.WaitCursor)

            Call LoadModules()

            DisplayStatusMessage("Ready", Cursors.Default)
        End If

        'refresh the cache
        Dim cacheConfigService As CacheConfigController.Interface.Services.ICacheConfigService = _
                Me.WorkItem.Services.Get(Of CacheConfigController.Interface.Services.ICacheConfigService)(True)
        DisplayStatusMessage("Checking And Refreshing Local Data...", Cursors.Default)
        ' The cache refresh runs on every request, not only the first.
        cacheConfigService.GetVMCache()
        DisplayStatusMessage("Ready", Cursors.Default)

        Me.WorkItem.Workspaces("LeftWorkspace").Show(Me._navigationView)


        Me._navigationView.SetNavigation()

        ' Removed from the work item's SmartParts after being shown; the presenter still holds it
        ' through _navigationView.
        Me.WorkItem.SmartParts.Remove(Me._navigationView)

        ' Messages for the "VM" business area are shown next, and then system messages are brought
        ' to the front.
        ShowBusinessAreaMessage("VM")

        RaiseEvent BringToFrontSystemMessages(Me, New EventArgs)

    End Sub


#End Region ' Subscriptions

#End Region ' Event Handlers

#Region "Base Class Overrides"

    ''' <summary>
    ''' Something was bound to this presenter, tell the view to update tell that happens.
    ''' </summary>
    Public Overrides Sub OnViewReady()
        MyBase.OnViewReady()
    End Sub

#End Region

End Class
