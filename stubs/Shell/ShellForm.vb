' Stand-in for the program's shell, which is not in this repository: the main window with its
' menus, toolbar, status strip, message list and workspaces; the services that the modules ask
' for; and the modules of its profile catalog. It does the host's part and no more.
Imports System.Configuration
Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.CompositeUI.Commands
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports Microsoft.Practices.CompositeUI.Services
Imports Microsoft.Practices.CompositeUI.WinForms
Imports SCSFContrib.CompositeUI.WinForms.Workspaces
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.Constants
Imports TALMEBEX.Infrastructure.Library.Services
Imports TALMEBEX.Infrastructure.Library.UI
Imports TALMEBEX.SecurityController.Interface.Services
Imports TALMEBEX.LoginController.Interface.Services
Imports TALMEBEX.SystemParameterController.Interface.Services
Imports TALMEBEX.ErrorMessageController.Interface.Services
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities
Imports TALMEBEX.CodeController.Interface.Services
Imports TALMEBEX.FoodRuleController.Interface.Services
Imports TALMEBEX.LAClinicCountiesController.Interface.Services
Imports TALMEBEX.PeerGroupController.Interface.Services
Imports TALMEBEX.VendorManagementController.Interface.Services
Imports TALMEBEX.CacheConfigController.Interface.Services
Imports TALMEBEX.UIOutPutController.Interface.Services
Imports TALMEBEX.VendorManagement.DataModule.Interface.Services

Public Class ShellForm
    Inherits Form

    Public ReadOnly RootWorkItem As New WorkItem()
    Public ReadOnly FileMenu As New ToolStripMenuItem("&File")
    Public ReadOnly EditMenu As New ToolStripMenuItem("&Edit") With {.Visible = False}
    Public ReadOnly PrintoutMenu As New ToolStripMenuItem("&Printout") With {.Visible = False}
    Public ReadOnly ChangeClinicItem As New ToolStripMenuItem(CommandNames.ChangeClinic)
    Public ReadOnly Toolbar As New ToolStrip()
    Public ReadOnly StatusLabel As New ToolStripStatusLabel()
    Public ReadOnly Messages As New ListBox With {.Dock = DockStyle.Bottom, .Height = 80}
    Public ReadOnly LeftWorkspace As New OutlookBarWorkspace With {.Dock = DockStyle.Left, .Width = 230}
    Public ReadOnly MainWorkspace As New DeckWorkspace With {.Dock = DockStyle.Fill}
    Private ReadOnly _server As ServerData

    <EventPublication("LoadVM", PublicationScope.Global)>
    Public Event LoadVM As EventHandler

    <EventPublication("ClinicChanged", PublicationScope.Global)>
    Public Event ClinicChanged As EventHandler(Of EventArgs(Of String))

    <STAThread()>
    Public Shared Sub Main()
        Application.EnableVisualStyles()
        Application.Run(New ShellForm())
    End Sub

    ''' <summary>Answers from the data file that the DataFile setting names.</summary>
    Public Sub New()
        Me.New(New ServerData(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ConfigurationManager.AppSettings("DataFile"))))
    End Sub

    Public Sub New(server As ServerData)
        _server = server
        Size = New Size(1024, 700)
        FileMenu.DropDownItems.Add(ChangeClinicItem)
        Dim menu As New MenuStrip()
        menu.Items.AddRange({FileMenu, EditMenu, PrintoutMenu})
        Dim status As New StatusStrip()
        status.Items.Add(StatusLabel)
        Controls.AddRange({MainWorkspace, Messages, LeftWorkspace, Toolbar, menu, status})
        MainMenuStrip = menu
        ShowClinic()
        Register(RootWorkItem, Me, server)
    End Sub

    ''' <summary>
    ''' Joins the host and the modules: workspaces, UI extension sites and commands of the window,
    ''' the services, the host's own topics, then the modules of the profile catalog.
    ''' </summary>
    Public Shared Sub Register(root As WorkItem, shell As ShellForm, server As ServerData)
        root.Workspaces.Add(shell.LeftWorkspace, WorkspaceNames.LeftWorkspace)
        root.Workspaces.Add(shell.MainWorkspace, WorkspaceNames.MainWorkspace)
        root.Workspaces.Add(New WindowWorkspace(), WorkspaceNames.ModalWindows)
        root.UIExtensionSites.RegisterSite(UIExtensionSiteNames.MainToolbar, shell.Toolbar.Items)
        root.UIExtensionSites.RegisterSite(UIExtensionSiteNames.FileDropDown, shell.FileMenu.DropDownItems)
        root.UIExtensionSites.RegisterSite(UIExtensionSiteNames.PrintoutDropDown, shell.PrintoutMenu.DropDownItems)
        ' Change Clinic is enabled by the area that allows it.
        root.Commands(CommandNames.ChangeClinic).Status = CommandStatus.Disabled
        root.Commands(CommandNames.ChangeClinic).AddInvoker(shell.ChangeClinicItem)

        Dim session As New SessionServices(server)
        root.Services.Add(Of ISecurityService)(session)
        root.Services.Add(Of ILoginService)(session)
        Dim lookups As New LookupServices(server)
        root.Services.Add(Of ISystemParameterService)(lookups)
        root.Services.Add(Of IErrorMessageService)(lookups)
        root.Services.Add(Of ICodeService)(lookups)
        root.Services.Add(Of IFoodRuleService)(lookups)
        root.Services.Add(Of ILocalAgencyService)(lookups)
        root.Services.Add(Of IPeerGroupService)(lookups)
        root.Services.Add(Of IVendorService)(lookups)
        root.Services.Add(Of ICacheConfigService)(lookups)
        root.Services.Add(Of IUIOutputService)(New ReportWriter())
        Dim dataModule As New VendorDataModule(server)
        root.Items.Add(dataModule)
        root.Services.Add(Of IVendorManagementDataModuleServices)(dataModule)
        Dim catalog As New ModuleCatalog()
        root.Services.Add(Of IModuleInfoStore)(catalog)
        root.Services.Add(Of IModuleEnumerator)(catalog)
        Dim loader As New ModuleLoaderService()
        root.Services.Add(Of IModuleLoaderService)(loader)

        root.Items.Add(shell)
        catalog.SetCatalogPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ProfileCatalog.xml"))
        loader.Load(root, catalog.EnumerateModules())
    End Sub

    Private Sub ShowClinic()
        Text = "Vendor Management - " & _server.Clinic.@Name
    End Sub

    ''' <summary>The Outlook-bar entry of an area asks for it; this host opens Vendor Management.</summary>
    <EventSubscription("RequestVM")>
    Public Sub OnRequestVM(sender As Object, e As EventArgs)
        RaiseEvent LoadVM(Me, EventArgs.Empty)
    End Sub

    <CommandHandler(CommandNames.ChangeClinic)>
    Public Sub OnChangeClinic(sender As Object, e As EventArgs)
        _server.NextClinic()
        RootWorkItem.Services.Get(Of ISecurityService)().ResetSecurity()
        ShowClinic()
        RaiseEvent ClinicChanged(Me, New EventArgs(Of String)("VM"))
    End Sub

    <EventSubscription("StatusUpdate")>
    Public Sub OnStatusUpdate(sender As Object, e As EventArgs(Of String))
        StatusLabel.Text = e.Data
    End Sub

    ''' <summary>An empty list clears the messages.</summary>
    <EventSubscription("ShowMessages")>
    Public Sub OnShowMessages(sender As Object, e As EventArgs(Of ClientList(Of cErrorMessage)))
        Messages.Items.Clear()
        For Each message In e.Data
            Messages.Items.Add(message.PublicErrorDc)
        Next
    End Sub

    <EventSubscription("MainMenuEdit")>
    Public Sub OnMainMenuEdit(sender As Object, e As EventArgs)
        EditMenu.Visible = True
    End Sub

    <EventSubscription("EditMenuDelete")>
    Public Sub OnEditMenuDelete(sender As Object, e As EventArgs)
        EditMenu.Visible = False
    End Sub

    <EventSubscription("MainMenuPrintout")>
    Public Sub OnMainMenuPrintout(sender As Object, e As EventArgs)
        PrintoutMenu.Visible = True
    End Sub

    <EventSubscription("PrintoutMenuDelete")>
    Public Sub OnPrintoutMenuDelete(sender As Object, e As EventArgs)
        PrintoutMenu.Visible = False
    End Sub

    ''' <summary>Removes the File menu items with that text.</summary>
    <EventSubscription("FileMenuDelete")>
    Public Sub OnFileMenuDelete(sender As Object, e As EventArgs(Of String))
        For Each item In FileMenu.DropDownItems.Cast(Of ToolStripItem)().Where(Function(i) i.Text = e.Data).ToArray()
            FileMenu.DropDownItems.Remove(item)
        Next
    End Sub

End Class
