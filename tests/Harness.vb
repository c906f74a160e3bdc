Imports System.IO
Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports TALMEBEX.Shell
Imports TALMEBEX.VendorManagement.DataModule.Interface.Services

''' <summary>The program as its shell joins it, on the stand-in's data, with its window shown.</summary>
Public NotInheritable Class TestShell
    Implements IDisposable

    Public ReadOnly Server As ServerData
    Public ReadOnly Window As ShellForm
    Public ReadOnly Screens As New ScreenTopics()

    ''' <param name="prepare">Changes the data before the shell starts.</param>
    Public Sub New(Optional prepare As Action(Of ServerData) = Nothing)
        ' The header labels are shared by the whole run.
        VMViewModule.Constants.Presenter.StatusBarLabels = Nothing
        Server = New ServerData(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data.xml"))
        If prepare IsNot Nothing Then prepare(Server)
        Window = New ShellForm(Server)
        Root.Items.Add(Screens)
        Window.Show()
        Application.DoEvents()
    End Sub

    Public ReadOnly Property Root As WorkItem
        Get
            Return Window.RootWorkItem
        End Get
    End Property

    Public ReadOnly Property DataModule As IVendorManagementDataModuleServices
        Get
            Return Root.Services.Get(Of IVendorManagementDataModuleServices)()
        End Get
    End Property

    Public Function Entry() As Button
        Return Window.LeftWorkspace.Controls.OfType(Of Button)().Single(Function(b) b.Text = "Vendor Management")
    End Function

    ''' <summary>Clicks the Vendor Management entry and returns the navigation tree.</summary>
    Public Function OpenVendorManagement() As TreeView
        Entry().PerformClick()
        Application.DoEvents()
        Return Tree()
    End Function

    Public Function Tree() As TreeView
        Dim navigation = TryCast(Window.LeftWorkspace.ActiveSmartPart, NavigationView)
        Return If(navigation Is Nothing, Nothing, navigation.Controls.OfType(Of TreeView)().Single())
    End Function

    Public Function Node(name As String) As TreeNode
        Return Tree().Nodes.Find(name, True).SingleOrDefault()
    End Function

    ''' <summary>Clicks the node; returns whether the tree took the selection.</summary>
    Public Function Choose(name As String) As Boolean
        Tree().SelectedNode = Node(name)
        Return Tree().SelectedNode Is Node(name)
    End Function

    ''' <summary>Publishes a topic as another module does.</summary>
    Public Sub Fire(topic As String, e As EventArgs)
        Root.EventTopics(topic).Fire(Me, e, Root, PublicationScope.Global)
    End Sub

    ''' <summary>Loads a vendor as the search screen does: its ID in the state, then VendorClick.</summary>
    Public Sub ClickVendor(id As String, nodeName As String, vendorData As Boolean)
        Root.State("VendorID") = New Guid(id)
        Fire("VendorClick", New NodeClickEventArgs(nodeName, Nothing, vendorData))
    End Sub

    Public Shared Sub SetParameter(server As ServerData, name As String, value As String)
        server.Data.<SystemParameter>.Single(Function(p) p.@Name = name).@CharacterValue = value
    End Sub

    Public Function FileItems() As IEnumerable(Of ToolStripItem)
        Return Window.FileMenu.DropDownItems.Cast(Of ToolStripItem)()
    End Function

    Public Function ToolbarItems() As IEnumerable(Of ToolStripItem)
        Return Window.Toolbar.Items.Cast(Of ToolStripItem)()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Window.Dispose()
    End Sub
End Class

''' <summary>
''' Stands in for the screens of the other modules: records the screen topics that reach them,
''' with the unit name the data module held then, and may refuse to be left.
''' </summary>
Public Class ScreenTopics
    Public ReadOnly Received As New List(Of String)
    Public Args As NodeClickEventArgs
    Public UnitName As String
    Public RefuseToClose As Boolean

    <ServiceDependency()>
    Public Property DataService As IVendorManagementDataModuleServices

    Private Sub Record(topic As String, e As EventArgs)
        Received.Add(topic)
        Args = DirectCast(e, NodeClickEventArgs)
        UnitName = DataService.UnitName
    End Sub

    <EventSubscription("nodeVendorSearch")>
    Public Sub OnSearch(sender As Object, e As EventArgs)
        Record("nodeVendorSearch", e)
    End Sub

    <EventSubscription("nodeVendorDemographics")>
    Public Sub OnDemographics(sender As Object, e As EventArgs)
        Record("nodeVendorDemographics", e)
    End Sub

    <EventSubscription("nodeSales")>
    Public Sub OnSales(sender As Object, e As EventArgs)
        Record("nodeSales", e)
    End Sub

    <EventSubscription("NodeAutoReconFiles")>
    Public Sub OnAutoReconFiles(sender As Object, e As EventArgs)
        Record("NodeAutoReconFiles", e)
    End Sub

    <EventSubscription("ShowVMDocumentScan")>
    Public Sub OnDocumentScan(sender As Object, e As EventArgs)
        Received.Add("ShowVMDocumentScan")
    End Sub

    <EventSubscription("CloseYourView")>
    Public Sub OnCloseYourView(sender As Object, e As TALMEBEX.Infrastructure.Interface.EventArgs(Of Boolean))
        If RefuseToClose Then e.Data = False
    End Sub
End Class
