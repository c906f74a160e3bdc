Imports TALMEBEX.Infrastructure.Interface

''' <summary>Pruning, node selection, New Vendor, the vendor topics and Change Clinic.</summary>
Public Class NavigationTests

    ''' <summary>
    ''' The vendor IDs are kept as strings because ClickVendor turns them into a Guid itself.
    ''' </summary>
    Private Const Vendor1 As String = "0e000000-0000-4000-8000-000000000101"
    Private Const Vendor2 As String = "0e000000-0000-4000-8000-000000000202"
    Private Shared ReadOnly Agency1 As New Guid("1a000000-0000-4000-8000-000000000001")

    ''' <summary>
    ''' Each row gives four system parameters, then two space-separated lists of node keys: the
    ''' nodes that must be gone after opening and the nodes that must remain. The padded " ebt " and
    ''' " yes " values expect the parameters to be trimmed and compared without case. Row three also
    ''' leaves the host empty.
    ''' </summary>
    <Theory>
    <InlineData("EBT", "No", "No", "CDP", "nodeReissueFItoVendor nodeFoodBenefits nodeSurveyResults nodeDailyActivity", "NodeAutoReconFiles NodeAdjustments NodeClaimErrors")>
    <InlineData(" ebt ", "Yes", "Yes", "CDP", "nodeFoodBenefits nodeSurveyResults NodeAutoReconFiles NodeClaimErrors NodeAdjustments", "nodeDailyActivity nodeRSR")>
    <InlineData("FI", " yes ", "No", "", "NodeAdjustments NodeAutoReconFiles nodeDailyActivity NodeClaimErrors nodeRSR", "nodeReissueFItoVendor nodeSurveyResults")>
    Public Sub OpenPrunesTheTreeByDeliveryOnlineEbtHostAndReissue(delivery As String, reissue As String, online As String, host As String, removed As String, kept As String)
        ' The parameters are written through prepare, so the data has changed before the ShellForm
        ' is built.
        Using shell As New TestShell(Sub(server)
                                         TestShell.SetParameter(server, "System.FoodBenefitDeliveryMethod", delivery)
                                         TestShell.SetParameter(server, "Vendor.UseReissuetoVendor", reissue)
                                         TestShell.SetParameter(server, "EBT.Online", online)
                                         TestShell.SetParameter(server, "EBT.DeliveryHost", host)
                                     End Sub)
            shell.OpenVendorManagement()
            ' Node searches every level of the tree by key, so a pruned node at any depth gives
            ' Nothing, and two nodes with the same key would make SingleOrDefault throw.
            For Each name In removed.Split(" "c)
                Assert.True(shell.Node(name) Is Nothing, name & " should be pruned")
            Next
            For Each name In kept.Split(" "c)
                Assert.True(shell.Node(name) IsNot Nothing, name & " should stay")
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ChoosingANodePublishesItsScreenAfterTheUnitNameIsSetAndKeepsTheState()
        Using shell As New TestShell()
            shell.OpenVendorManagement()
            ' A vendor is loaded first because vendor nodes refuse selection while none is loaded,
            ' as the next test shows.
            shell.ClickVendor(Vendor1, "nodeVendorDemographics", True)
            Assert.True(shell.Choose("nodeSales"))
            Assert.Equal("nodeSales", shell.Screens.Received.Last())
            ' ScreenTopics reads the data module's UnitName inside its handler. "Sales" here
            ' therefore proves the unit name was set before the topic was published, not after.
            Assert.Equal("Sales", shell.Screens.UnitName)
            Assert.Equal({"nodeSales", "Sales"}, {shell.Screens.Args.NodeClickInfo.NodeName, shell.Screens.Args.NodeClickInfo.UnitName})
            ' A successful selection also writes the next unit of work and the functional area
            ' into the root state. It keeps the chosen node under treePrevScreenVendorNode.
            Assert.Equal("Vendors", shell.Root.State("NextUnitOfWork"))
            Assert.Equal("VM", shell.Root.State("NextFunctionalArea"))
            Assert.Same(shell.Node("nodeSales"), shell.Root.State("treePrevScreenVendorNode"))
        End Using
    End Sub

    <Fact>
    Public Sub SectionDisabledNoAccessVetoedAndBusyMovesAreRefused()
        Using shell As New TestShell()
            shell.OpenVendorManagement()
            ' With no vendor loaded, even a vendor node is refused.
            Assert.False(shell.Choose("nodeSales"))
            shell.ClickVendor(Vendor1, "nodeVendorDemographics", True)
            ' With a vendor loaded, nodeDetails and nodeRisks are still refused. The clinic's
            ' access to Risks is False, as PresenterServicesTests also asserts.
            Assert.False(shell.Choose("nodeDetails"))
            Assert.False(shell.Choose("nodeRisks"))

            ' The subscriber sets the CloseYourView flag to False, which vetoes the move. The next
            ' assert shows NextUnitOfWork was never written.
            shell.Screens.RefuseToClose = True
            Assert.False(shell.Choose("nodeSales"))
            Assert.Null(shell.Root.State("NextUnitOfWork"))
            shell.Screens.RefuseToClose = False

            ' BeforeProcess calls are counted. Two starts need two AfterProcess ends, so after
            ' only one end the tree still refuses.
            shell.Fire("BeforeProcess", EventArgs.Empty)
            shell.Fire("BeforeProcess", EventArgs.Empty)
            shell.Fire("AfterProcess", EventArgs.Empty)
            Assert.False(shell.Choose("nodeSales"))
            shell.Fire("AfterProcess", EventArgs.Empty)
            Assert.True(shell.Choose("nodeSales"))
            ' Exactly one nodeSales topic reached the screens, so none of the refused attempts
            ' published anything.
            Assert.Equal(1, shell.Screens.Received.Where(Function(topic) topic = "nodeSales").Count())
        End Using
    End Sub

    <Fact>
    Public Sub NewVendorCreatesAVendorAndOpensDemographicsWhileVendorNodesStayDisabled()
        Using shell As New TestShell()
            shell.OpenVendorManagement()
            ' New Vendor creates an unsaved vendor and publishes the Demographics topic. The args
            ' still carry nodeVendorNew, so the screen can tell a new vendor from a loaded one.
            Assert.True(shell.Choose("nodeVendorNew"))
            Assert.True(shell.DataModule.Vendor.isNew)
            Assert.Equal("nodeVendorDemographics", shell.Screens.Received.Last())
            Assert.Equal("nodeVendorNew", shell.Screens.Args.NodeClickInfo.NodeName)
            ' A new, unsaved vendor does not enable the other vendor nodes.
            Assert.False(shell.Choose("nodeSales"))
        End Using
    End Sub

    <Fact>
    Public Sub VendorClickLoadsTheVendorOrItsRSRRecordThenNavigatesOrFallsBackToSearch()
        Using shell As New TestShell()
            shell.OpenVendorManagement()
            ' With vendorData True the vendor itself is loaded and its node is selected.
            shell.ClickVendor(Vendor1, "nodeVendorDemographics", True)
            Assert.Equal("Corner Market & Deli", shell.DataModule.Vendor.StoreName)
            Assert.Equal("nodeVendorDemographics", shell.Tree().SelectedNode.Name)
            ' simulateNodeClick carries a single node name and moves the tree's selection to that
            ' node.
            shell.Fire("simulateNodeClick", New EventArgs(Of String)("nodeSales"))
            Assert.Equal("nodeSales", shell.Tree().SelectedNode.Name)

            ' The date range goes into the root state before the RSR load.
            shell.Root.State("StartDate") = #1/1/2026#
            shell.Root.State("EndDate") = #12/31/2026#
            ' With vendorData False the RSR record is loaded instead and Vendor becomes Nothing.
            ' The node is kept under treePrevScreenRSRNode rather than the vendor key.
            shell.ClickVendor(Vendor1, "NodeAutoReconFiles", False)
            Assert.Null(shell.DataModule.Vendor)
            Assert.Equal(101, shell.DataModule.VendorRSR.FFVendorID)
            Assert.Equal("NodeAutoReconFiles", shell.Screens.Received.Last())
            Assert.Same(shell.Node("NodeAutoReconFiles"), shell.Root.State("treePrevScreenRSRNode"))

            ' A random ID matches no vendor, so nothing is loaded and the selection falls back to
            ' the search node.
            shell.ClickVendor(Guid.NewGuid().ToString(), "nodeVendorDemographics", True)
            Assert.Null(shell.DataModule.VendorRSR)
            Assert.Equal("nodeVendorSearch", shell.Tree().SelectedNode.Name)
        End Using
    End Sub

    <Fact>
    Public Sub RSRPermissionAndVendorChangedFollowTheAgencyAccessOfTheClinic()
        Using shell As New TestShell()
            shell.OpenVendorManagement()
            ' The request carries an agency and an empty string. The handler writes the node to
            ' open into Second, here NodeAutoReconFiles.
            Dim request As New EventArgs(Of Guid, String)(Agency1, String.Empty)
            shell.Fire("RequestRSRPermission", request)
            Assert.Equal("NodeAutoReconFiles", request.Second)

            ' Collections follows the loaded vendor's agency: it is refused for Vendor2, then
            ' allowed for Vendor1 once ClearVendorDataset has dropped the first vendor.
            shell.ClickVendor(Vendor2, "nodeVendorDemographics", True)
            Assert.False(shell.Choose("nodeCollections"))
            shell.DataModule.ClearVendorDataset()
            shell.ClickVendor(Vendor1, "nodeVendorDemographics", True)
            Assert.True(shell.Choose("nodeCollections"))
        End Using
    End Sub

    <Fact>
    Public Sub ChangeClinicClosesTheTreeWhereAccessIsGoneAndTheNextOpenBuildsItAgain()
        Using shell As New TestShell()
            ' The first tree is kept so the test can prove that reopening builds a new one.
            Dim first = shell.OpenVendorManagement()
            ' The first click moves to a clinic without Vendor Management. The entry becomes
            ' disabled, the navigation view leaves the workspace and its tree is disposed.
            shell.Window.ChangeClinicItem.PerformClick()
            Assert.False(shell.Entry().Enabled)
            Assert.Null(shell.Tree())
            Assert.True(first.IsDisposed)

            ' A second click returns to a clinic with access. The entry comes back, and opening
            ' builds a fresh tree with search selected.
            shell.Window.ChangeClinicItem.PerformClick()
            Assert.True(shell.Entry().Enabled)
            Dim second = shell.OpenVendorManagement()
            Assert.NotSame(first, second)
            Assert.Equal("nodeVendorSearch", second.SelectedNode.Name)
        End Using
    End Sub

    <Fact>
    Public Sub ChangeClinicWithAccessRequeriesSecurityAndRefreshesTheTree()
        ' Clinic index 1 is given the VM area here, so the change keeps access and the open tree
        ' is refreshed in place instead of closed.
        Using shell As New TestShell(Sub(server) server.Data.<Clinic>(1).@Areas = "VM")
            shell.OpenVendorManagement()
            shell.Window.ChangeClinicItem.PerformClick()
            Assert.True(shell.Entry().Enabled)
            ' Two nodeVendorSearch topics arrive: one from the first open and one from the refresh
            ' after the clinic change.
            Assert.Equal(2, shell.Screens.Received.Where(Function(topic) topic = "nodeVendorSearch").Count())
            ' The second clinic may not update Demographics, so it may not add a vendor.
            Assert.False(shell.Choose("nodeVendorNew"))
        End Using
    End Sub

End Class
