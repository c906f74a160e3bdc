Imports Microsoft.Practices.CompositeUI.Services
Imports TALMEBEX.Shell

''' <summary>The shell loads the module, and the entry opens Vendor Management.</summary>
Public Class ShellTests

    Private Const Vendor1 As String = "0e000000-0000-4000-8000-000000000101"

    <Fact>
    Public Sub LoadPutsTheEntryInTheOutlookBarEnabledByTheClinicsAccessToVM()
        Using shell As New TestShell()
            Assert.True(shell.Entry().Enabled)
            ' The loader is expected to hold exactly one module once the shell has started.
            Assert.Single(shell.Root.Services.Get(Of IModuleLoaderService)().LoadedModules)
        End Using
        ' The setup action calls NextClinic on the server before the shell loads, and for that
        ' clinic the entry is expected to be disabled.
        Using shell As New TestShell(Sub(server) server.NextClinic())
            Assert.False(shell.Entry().Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub OpenShowsTheTreeWithSearchSelectedAndEveryOpenRefreshesTheCache()
        Using shell As New TestShell()
            ' The cache reference is kept so the check below can confirm that opening replaced the
            ' cache object instead of reusing it.
            Dim firstCache = shell.Server.Cache
            Dim tree = shell.OpenVendorManagement()
            Assert.Equal("nodeVendorSearch", tree.SelectedNode.Name)
            Assert.Equal({"nodeVendorSearch"}, shell.Screens.Received)
            Assert.Equal("Ready", shell.Window.StatusLabel.Text)
            Assert.True(shell.Window.ChangeClinicItem.Enabled)
            Assert.NotSame(firstCache, shell.Server.Cache)

            Dim secondCache = shell.Server.Cache
            ' A second open returns the same tree instance, yet it still swaps the cache and
            ' delivers a second screen notification.
            Assert.Same(tree, shell.OpenVendorManagement())
            Assert.NotSame(secondCache, shell.Server.Cache)
            Assert.Equal(2, shell.Screens.Received.Count)
            ' The module's own catalog entry is already loaded and is skipped.
            Assert.Single(shell.Root.Services.Get(Of IModuleLoaderService)().LoadedModules)
        End Using
    End Sub

End Class
