' Drives the tree menu that moves the user between screens. The menu is pruned on load according
' to the presenter's delivery settings. Nodes are then flagged no-access from their tags, and
' disabled from the current vendor or RSR record. BeforeSelect gates every selection on those
' flags, on a busy counter and on the presenter's CanMoveFromView. AfterSelect highlights the
' node, loads its modules and records the last vendor or RSR node in root work item state.
' SetNavigation performs the setup in order (security, then vendor context, then the start page)
' with the selection gate detached for the initial click.
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports Microsoft.Practices.CompositeUI.SmartParts
Imports TALMEBEX.Infrastructure.Control

<SmartPart()> _
Partial Public Class NavigationView
    Inherits System.Windows.Forms.UserControl
    Implements INavigationView

    ''' <summary>
    ''' Holds the per-node no-access and disabled flags that OnBeforeSelectNode reads to refuse a
    ''' selection.
    ''' </summary>
    Private _wicExtender As New WICExtender()
    Private _loadScreen As Boolean = False
    Private _presenter As NavigationViewPresenter = Nothing
    ''' <summary>
    ''' Set only when BeforeSelect lets a move through and cleared at the end of AfterSelect; while
    ''' it is set, any other BeforeSelect falls to Case Else and is cancelled.
    ''' </summary>
    Private _selectingNode As TreeNode
    Private _processIsOn As Boolean
    ''' <summary>
    ''' Nested ProcessIsOn calls each add or remove one, so the tree stays locked until every "on"
    ''' has a matching "off".
    ''' </summary>
    Private _processOnCount As Integer = 0     ' used when multiple image displays cancel out when done

    ''' <summary>
    ''' Injected by ObjectBuilder; the setter hands the view back to the presenter, and most members
    ''' here dereference _presenter without a check, so it must be set before load.
    ''' </summary>
    <Microsoft.Practices.ObjectBuilder.CreateNew()> _
    Public WriteOnly Property Presenter() As NavigationViewPresenter
        Set(ByVal value As NavigationViewPresenter)
            _presenter = value
            _presenter.View = Me
        End Set

    End Property

    ''' <summary>
    ''' Depth-first, pre-order search comparing trimmed text with case-sensitive Equals; the first
    ''' match wins and Nothing is returned when no node matches, e.g. "Search " matches a node whose
    ''' text is "Search".
    ''' </summary>
    Private Function GetNode(ByVal nodes As TreeNodeCollection, ByVal nodeText As String) As TreeNode
        Dim foundNode As TreeNode = Nothing

        For Each childNode As TreeNode In nodes
            If childNode.Text.Trim().Equals(nodeText.Trim()) Then
                foundNode = childNode
                Exit For
            End If
            ' Descends only when this node did not match, and stops as soon as a subtree returns a
            ' node.
            If childNode.Nodes.Count > 0 Then
                foundNode = GetNode(childNode.Nodes, nodeText)
                If Not foundNode Is Nothing Then
                    Exit For
                End If
            End If
        Next

        Return foundNode
    End Function

    ''' <summary>
    ''' Child nodes are mapped by their parent's name, root nodes by their own name; any other node
    ''' yields an empty string, e.g. a child of nodeOwners gives "Owners".
    ''' </summary>
    Private Function GetUnitOfWork(ByRef node As TreeNode) As String
        Dim unitOfWork As String = String.Empty
        If Not node.Parent Is Nothing Then
            Select Case node.Parent.Name
                Case "nodeChains"
                    unitOfWork = "Chains"
                Case "nodeOwners"
                    unitOfWork = "Owners"
                Case "nodeWholesalers"
                    unitOfWork = "Wholesalers"
                Case "nodeApplication", "nodeDetails", "nodeSummaries", "nodeVendorOversight", _
                     "nodeInvestigations", "nodeStatus"
                    unitOfWork = "Vendors"
                Case "nodeProcessSurvey"
                    unitOfWork = "Process Survey"
                Case "nodeRSR"
                    unitOfWork = "RSR"
            End Select
        Else
            Select Case node.Name
                Case "nodeVendorTraining", "nodeApplication", "nodeDetails", "nodeSummaries", "nodeVendorOversight"
                    unitOfWork = "Vendors"
                Case "nodeRSR"
                    unitOfWork = "RSR"
            End Select
        End If
        Return unitOfWork
    End Function

    Public Function GetTreeViewNodes() As TreeNodeCollection
        Return tvwVMMenu.Nodes
    End Function

    Public Sub InitializeSecurity()
        ' Each root's flag is rolled up from its descendants by SetAccessToNode.
        For Each node As TreeNode In tvwVMMenu.Nodes
            SetAccessToNode(node)
        Next

        'disable add vendor node if there is no access to add vendor(New Vendor and Demographics)
        Dim newVendorNode As TreeNode = GetNode(tvwVMMenu.Nodes, "New Vendor")
        ' Stays False when there is no presenter, so New Vendor is then marked no-access.
        Dim hasAccesstoVendor As Boolean = False
        If Not newVendorNode Is Nothing Then
            If Not _presenter Is Nothing Then
                hasAccesstoVendor = _presenter.GetUpdateAccessToUnit("Demographics")
            End If
            _wicExtender.SetNoAccess(newVendorNode, Not hasAccesstoVendor)
        End If

        'No need to disable or enabled search and active vendor node, search screen will disable them.
        Dim searchNode As TreeNode = GetNode(tvwVMMenu.Nodes, "Search")
        ' Overrides whatever the tag roll-up set, leaving these two nodes always accessible here.
        _wicExtender.SetNoAccess(searchNode, False)
        Dim activeVendorListNode As TreeNode = GetNode(tvwVMMenu.Nodes, "Active Vendor List")
        _wicExtender.SetNoAccess(activeVendorListNode, False)

    End Sub


    Private Sub OnAfterSelectNode(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwVMMenu.AfterSelect
        Dim tagInfo As String = String.Empty
        ' Untagged nodes pass an empty string to LoadModules.
        If Not e.Node.Tag Is Nothing Then
            tagInfo = e.Node.Tag.ToString()
        End If
        ' Only one node is highlighted at a time, so the whole tree is reset to white first.
        ClearBackColor()
        e.Node.BackColor = Color.LightGray
        _presenter.LoadModules(e.Node.Name, tagInfo)

        If Not tvwVMMenu Is Nothing AndAlso Not tvwVMMenu.SelectedNode Is Nothing Then
            Dim contextName As String = String.Empty
            contextName = GetUnitOfWork(tvwVMMenu.SelectedNode)
            ' Later screens can return to the last vendor or RSR screen through these root state
            ' keys; other units of work store nothing.
            If contextName.Equals("Vendors") Then
                _presenter.WorkItem.RootWorkItem.State("treePrevScreenVendorNode") = tvwVMMenu.SelectedNode
            ElseIf contextName.Equals("RSR") Then
                _presenter.WorkItem.RootWorkItem.State("treePrevScreenRSRNode") = tvwVMMenu.SelectedNode
            End If
        End If
        ' Reopens the gate in OnBeforeSelectNode for the next selection.
        _selectingNode = Nothing

    End Sub

    ''' <summary>
    ''' Recursively whitens the node and its entire subtree.
    ''' </summary>
    Private Sub ClearBackColor(ByVal node As TreeNode)
        node.BackColor = Color.White
        For Each n As TreeNode In node.Nodes

            n.BackColor = Color.White
            ClearBackColor(n)
        Next
    End Sub

    Private Sub ClearBackColor()
        For Each n As TreeNode In Me.tvwVMMenu.Nodes

            ClearBackColor(n)
        Next
    End Sub

    Private Sub OnBeforeSelectNode(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvwVMMenu.BeforeSelect
        _loadScreen = False
        ' Select Case True takes the first true case, so group headers are refused before access
        ' is checked, and only the third case can let a selection through.
        Select Case True
            Case e.Node.Name = "nodeDetails", e.Node.Name = "nodeApplication", e.Node.Name = "nodeVendorOversight", e.Node.Name = "nodeFoodBenefits", _
                e.Node.Name = "nodeVendorAssociations", e.Node.Name = "nodePriceSurveys", e.Node.Name = "nodeProcessSurvey", _
                e.Node.Name = "nodeOwners", e.Node.Name = "nodeChains", _
                e.Node.Name = "nodeWholesalers", e.Node.Name = "nodeInvestigations", _
                e.Node.Name = "nodeSummaries", e.Node.Name = "nodeStatus", e.Node.Name = "nodeRSR"
                'Vendors node is a root node, cannot selected.
                e.Cancel = True
            Case _wicExtender.GetNoAccess(e.Node) OrElse _wicExtender.GetDisabled(e.Node)
                'Node is disabled, cancel it
                e.Cancel = True
            Case _selectingNode Is Nothing AndAlso Not _processIsOn
                ' The next unit of work is recorded before CanMoveFromView is asked.
                _presenter.SetNextUnitOfWorkInRootWorkItem(GetUnitOfWork(e.Node))
                e.Cancel = Not _presenter.CanMoveFromView
                ' A refused move removes the NextUnitOfWork entry so no pending unit is left in
                ' root state.
                If Not e.Cancel Then
                    _selectingNode = e.Node
                Else
                    'Nav to the same screen, Remove next unit of work entry in the Root Work Item state
                    _presenter.WorkItem.RootWorkItem.State.Remove("NextUnitOfWork")
                End If
            ' Reached when a selection is already in progress or a process is on.
            Case Else
                e.Cancel = True
        End Select

    End Sub


    ''' <summary>
    ''' Prunes menu nodes by the presenter's reissue and EBT settings, then signals the presenter
    ''' before the base Load event fires.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        ' Do the processing on the existing load
        If Not _presenter.IsUseReissuetoVendor Then
            ' remove the unneeded node if local or UCB
            Dim rivNode As TreeNode = tvwVMMenu.Nodes.Find("nodeReissueFItoVendor", True)(0)
            If Not rivNode Is Nothing Then
                rivNode.Remove()
            End If
        End If

        ' With EBT delivery, food benefit and survey result nodes go; online EBT also drops
        ' auto-recon and claim error nodes (and adjustments when the host is "CDP"), while
        ' non-online EBT drops daily activity.
        If _presenter.IsEbtFoodDelivery Then
            ' remove node if using EBT
            Dim fbNode As TreeNode = tvwVMMenu.Nodes.Find("nodeFoodBenefits", True)(0)
            If Not fbNode Is Nothing Then
                fbNode.Remove()
            End If
            fbNode = tvwVMMenu.Nodes.Find("nodeSurveyResults", True)(0)
            If Not fbNode Is Nothing Then
                fbNode.Remove()
            End If
            ' A Nothing result is treated like False and takes the Else branch.
            Dim onlineEbt As Boolean? = _presenter.IsOnlineEBT()
            If onlineEbt.HasValue AndAlso onlineEbt.Value Then 'online EBT won't have RSR so Food Benefit Reports need to take these node off
                fbNode = tvwVMMenu.Nodes.Find("NodeAutoReconFiles", True)(0)
                If Not fbNode Is Nothing Then
                    fbNode.Remove()
                End If
                fbNode = tvwVMMenu.Nodes.Find("NodeClaimErrors", True)(0)
                If Not fbNode Is Nothing Then
                    fbNode.Remove()
                End If
                Dim host As String = _presenter.EBTDeliveryHost()
                If Not String.IsNullOrWhiteSpace(host) AndAlso host = "CDP" Then
                    fbNode = tvwVMMenu.Nodes.Find("NodeAdjustments", True)(0)
                    If Not fbNode Is Nothing Then
                        fbNode.Remove() 'CDP EBT vendor must use MIS Vendor Maint and will not have Adjustments
                    End If
                End If

            Else
                fbNode = tvwVMMenu.Nodes.Find("nodeDailyActivity", True)(0)
                If Not fbNode Is Nothing Then
                    fbNode.Remove()
                End If
            End If
        Else 'FB only uses RSR for local and UCB
            ' Without EBT delivery, adjustments, auto-recon, daily activity, claim errors and the
            ' whole RSR branch are removed.
            Dim fBDetailReportnode As TreeNode = Nothing
            fBDetailReportnode = tvwVMMenu.Nodes.Find("NodeAdjustments", True)(0)
            If Not fBDetailReportnode Is Nothing Then
                fBDetailReportnode.Remove()
            End If
            fBDetailReportnode = tvwVMMenu.Nodes.Find("NodeAutoReconFiles", True)(0)
            If Not fBDetailReportnode Is Nothing Then
                fBDetailReportnode.Remove()
            End If
            fBDetailReportnode = tvwVMMenu.Nodes.Find("nodeDailyActivity", True)(0)
            If Not fBDetailReportnode Is Nothing Then
                fBDetailReportnode.Remove()
            End If
            fBDetailReportnode = tvwVMMenu.Nodes.Find("NodeClaimErrors", True)(0)
            If Not fBDetailReportnode Is Nothing Then
                fBDetailReportnode.Remove()
            End If
            'remove RSR and RSR reports for online
            fBDetailReportnode = tvwVMMenu.Nodes.Find("nodeRSR", True)(0)
            If Not fBDetailReportnode Is Nothing Then
                fBDetailReportnode.Remove()
            End If
        End If

        ' finish off the view ready
        _presenter.OnViewReady()
        ' Called after OnViewReady, so Load event subscribers see the pruned tree.
        MyBase.OnLoad(e)
    End Sub

    ''' <summary>
    ''' Setting SelectedNode raises BeforeSelect and AfterSelect, so a simulated click is gated and
    ''' loads modules exactly like a user click.
    ''' </summary>
    Public Sub OnSimulateNodeClick(ByVal nodeName As String) Implements INavigationView.OnSimulateNodeClick
        Dim node As TreeNode = tvwVMMenu.Nodes.Find(nodeName, True)(0)
        If Not node Is Nothing Then
            tvwVMMenu.SelectedNode = node
            tvwVMMenu.Focus()
        End If
    End Sub

    Public Sub OnVendorChanged() Implements INavigationView.OnVendorChanged
        PrepareNodesByVendor(tvwVMMenu.Nodes)
    End Sub

    ''' <summary>
    ''' RSR nodes are disabled when no RSR record is loaded; Vendors nodes are disabled when there
    ''' is no vendor or it is new. Otherwise, tagged nodes are enabled only if the tag grants access
    ''' for that record's LA_ID. Untagged nodes keep their previous state, and other units of work
    ''' are untouched.
    ''' </summary>
    Private Sub PrepareNodeByVendor(ByVal node As TreeNode)
        Dim vendorIsNew As Boolean = False
        Dim HasAccess As Boolean = False
        Dim unitOfWork As String = GetUnitOfWork(node)
        Select Case unitOfWork
            Case "RSR"
                If (_presenter.DataService.VendorRSR Is Nothing) Then
                    _wicExtender.SetDisabled(node, True)
                    Exit Sub
                End If
                If Not node.Tag Is Nothing Then
                    HasAccess = _presenter.GetAccessToUnit(CStr(node.Tag), _presenter.DataService.VendorRSR.LA_ID)
                    _wicExtender.SetDisabled(node, Not HasAccess)
                End If
            Case "Vendors"
                If Not _presenter.DataService.Vendor Is Nothing Then
                    vendorIsNew = _presenter.DataService.Vendor.isNew
                    If Not node.Tag Is Nothing Then
                        HasAccess = _presenter.GetAccessToUnit(CStr(node.Tag), _presenter.DataService.Vendor.LA_ID)
                    End If
                End If
                If _presenter.DataService.Vendor Is Nothing OrElse vendorIsNew Then
                    _wicExtender.SetDisabled(node, True)
                Else
                    If Not node.Tag Is Nothing Then
                        _wicExtender.SetDisabled(node, Not HasAccess)
                    End If
                End If
        End Select
    End Sub
    Private Sub PrepareNodesByVendor()
        PrepareNodesByVendor(tvwVMMenu.Nodes)
    End Sub
    ''' <summary>
    ''' Children are prepared before their parent, recursing through the whole tree.
    ''' </summary>
    Private Sub PrepareNodesByVendor(ByVal nodes As TreeNodeCollection)
        For Each node As TreeNode In nodes
            PrepareNodesByVendor(node.Nodes)
            PrepareNodeByVendor(node)
        Next
    End Sub

    ''' <summary>
    ''' A leaf has access when its tag grants it; a parent has access when any child does. For
    ''' example, children with no access and with access leave the parent accessible.
    ''' </summary>
    Private Function SetAccessToNode(ByVal node As TreeNode) As Boolean
        Dim haveAccess As Boolean
        If node.GetNodeCount(True) > 0 Then
            For Each childNode As TreeNode In node.Nodes
                ' Or rather than OrElse, so every child is still visited and gets its own flag
                ' even after access is found.
                haveAccess = haveAccess Or SetAccessToNode(childNode)
            Next
        ElseIf Not node.Tag Is Nothing AndAlso Not _presenter Is Nothing Then
            haveAccess = _presenter.GetAccessToUnit(node.Tag.ToString())
        End If
        _wicExtender.SetNoAccess(node, Not haveAccess)
        Return haveAccess
    End Function
    ''' <summary>
    ''' Security must run before vendor context, because OnBeforeSelectNode checks both flags.
    ''' </summary>
    Public Sub SetNavigation() Implements INavigationView.SetNavigation

        ' deselect any selected node
        tvwVMMenu.SelectedNode = Nothing

        ' prep security for the nodes
        InitializeSecurity()

        ' prep context for the nodes
        OnVendorChanged()

        ' Detached so the start-page click skips the gate (CanMoveFromView and the busy check),
        ' while AfterSelect still loads the module.
        RemoveHandler tvwVMMenu.BeforeSelect, AddressOf OnBeforeSelectNode

        ' simulate node click search vendor (the start page)
        OnSimulateNodeClick("nodeVendorSearch")


        ' New Way due to screen updates when a NA or DA message is showing
        AddHandler tvwVMMenu.BeforeSelect, AddressOf OnBeforeSelectNode
    End Sub


    Public Sub ResetSecurity() Implements INavigationView.ResetSecurity

        _presenter.ResetSecurity()
    End Sub


    Public Sub UnSelectSearchNode() Implements INavigationView.UnSelectSearchNode
        tvwVMMenu.SelectedNode = Nothing


    End Sub

#Region " Process On/Off "
    ' monitors process is on and off
    ' used to disable the treeview
    Public Sub ProcessIsOn(ByVal yes As Boolean) Implements INavigationView.ProcessIsOn
        ' For example, on, on, off leaves the count at 1, so the tree stays locked.
        If yes Then
            _processOnCount += 1
        Else
            _processOnCount -= 1
        End If
        _processIsOn = Not _processOnCount = 0
    End Sub
#End Region

    ''' <summary>
    ''' Returns the name of the first RSR child, in tree order, whose tag grants access for laId, or
    ''' an empty string when none does.
    ''' </summary>
    Public Function GetRSRPermission(ByVal laId As System.Guid) As String Implements INavigationView.GetRSRPermission
        Dim permission As String = String.Empty
        Dim rsrNode As TreeNode = tvwVMMenu.Nodes.Find("nodeRSR", True)(0)
        For Each node As TreeNode In rsrNode.Nodes
            If _presenter.GetAccess(CStr(node.Tag), laId) Then
                permission = node.Name
                Exit For
            End If
        Next
        Return permission
    End Function

    ''' <summary>
    ''' Loads the vendor or RSR data only if the current view can be left. If neither record is
    ''' present afterwards, it falls back to the vendor search page. The simulated click still goes
    ''' through BeforeSelect.
    ''' </summary>
    Public Sub VendorOrRSRClick(ByVal nodeName As String, ByVal vendorData As Boolean) Implements INavigationView.VendorOrRSRClick
        Dim node As TreeNode = tvwVMMenu.Nodes.Find(nodeName, True)(0)
        If Not node Is Nothing AndAlso _presenter.CanMoveFromView() Then
            _presenter.GetVendorOrRSRData(vendorData)
            If _presenter.DataService.VendorRSR Is Nothing AndAlso _
               _presenter.DataService.Vendor Is Nothing Then
                nodeName = "nodeVendorSearch"
            End If
            OnSimulateNodeClick(nodeName)
        End If

    End Sub

End Class
