Imports Microsoft.Practices.CompositeUI
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.VMViewModule.Constants

''' <summary>The rules that node selection rests on.</summary>
Public Class NavigationRulesTests

    <Fact>
    Public Sub NodeIsScreenIgnoresCaseAndKnowsOnlyScreens()
        ' The match ignores case, so the all-lower and all-upper spellings of two screen node
        ' names both count as screens.
        Assert.True(EventTopicNames.Screens.NodeIsScreen("nodeadjustments"))
        Assert.True(EventTopicNames.Screens.NodeIsScreen("NODEVENDORSEARCH"))
        ' A topic name that is not a screen node answers False, and so does Nothing; neither case
        ' throws.
        Assert.False(EventTopicNames.Screens.NodeIsScreen(EventTopicNames.VendorClick))
        Assert.False(EventTopicNames.Screens.NodeIsScreen(Nothing))
    End Sub

    <Fact>
    Public Sub ConvertTakesEachArgumentShapeAndKeepsAnExistingNodeClickInfo()
        ' Convert accepts the generic EventArgs with one, two or three type arguments. The first
        ' value becomes the node name and the second the unit name. A third Boolean goes to Third,
        ' which stays False when the arguments have no third value.
        Dim three = NodeClickEventArgs.Convert(CType(New EventArgs(Of String, String, Boolean)("nodeSales", "Sales", True), System.EventArgs))
        Assert.Equal({"nodeSales", "Sales"}, {three.NodeClickInfo.NodeName, three.NodeClickInfo.UnitName})
        Assert.True(three.Third)
        Dim two = NodeClickEventArgs.Convert(CType(New EventArgs(Of String, String)("nodeRisks", "Risks"), System.EventArgs))
        Assert.Equal({"nodeRisks", "Risks"}, {two.NodeClickInfo.NodeName, two.NodeClickInfo.UnitName})
        Assert.False(two.Third)
        Assert.Equal("nodeVendorLog", NodeClickEventArgs.Convert(CType(New EventArgs(Of String)("nodeVendorLog"), System.EventArgs)).NodeClickInfo.NodeName)
        ' Even EventArgs.Empty yields a result whose NodeClickInfo exists, but its node name is
        ' Nothing.
        Assert.Null(NodeClickEventArgs.Convert(System.EventArgs.Empty).NodeClickInfo.NodeName)

        ' This info has no unit name. Convert returns the same NodeClickEventArgs object and keeps
        ' its info. The info's own node name "nodeOperations" wins over the constructor's
        ' "nodeSales", while the missing unit name is filled with the constructor's "Sales".
        Dim info As New NodeClickInfo With {.NodeName = "nodeOperations", .ValueName = "ID", .Value = 7}
        Dim original As New NodeClickEventArgs("nodeSales", "Sales", False, info)
        Dim converted = NodeClickEventArgs.Convert(CType(original, System.EventArgs))
        Assert.Same(original, converted)
        Assert.Same(info, converted.NodeClickInfo)
        Assert.Equal("nodeOperations", converted.NodeClickInfo.NodeName)
        Assert.Equal("Sales", converted.NodeClickInfo.UnitName)
    End Sub

    <Fact>
    Public Sub NextUnitOfWorkIsStoredOnlyForARegisteredName()
        Dim root As New WorkItem()
        ' The presenter sits in a child WorkItem, but the asserts read the root's State, so the
        ' method must reach the root WorkItem and not its own.
        Dim presenter = root.WorkItems.AddNew(Of WorkItem)().Items.AddNew(Of NavigationViewPresenter)()
        presenter.OnViewReady()

        ' A registered name is stored together with the functional area "VM".
        presenter.SetNextUnitOfWorkInRootWorkItem("Vendors")
        Assert.Equal("Vendors", root.State("NextUnitOfWork"))
        Assert.Equal("VM", root.State("NextFunctionalArea"))

        ' The name is matched with case: "vendors" is not registered, and the earlier "Vendors" is
        ' cleared to Nothing rather than left in place.
        presenter.SetNextUnitOfWorkInRootWorkItem("vendors")
        Assert.Null(root.State("NextUnitOfWork"))
    End Sub

End Class
