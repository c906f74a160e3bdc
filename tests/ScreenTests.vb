Imports Microsoft.Practices.EnterpriseLibrary.Validation
Imports TALMEBEX.Infrastructure.Interface

''' <summary>The chrome, commands and save/close protocol of a VMPresenter screen.</summary>
Public Class ScreenTests

    Private Const Vendor1 As String = "0e000000-0000-4000-8000-000000000101"

    ''' <summary>
    ''' A vendor is loaded before the screen opens so that the header has a vendor to show.
    ''' </summary>
    Private Shared Function OpenVendorScreen(shell As TestShell) As TestScreen
        shell.OpenVendorManagement()
        shell.ClickVendor(Vendor1, "nodeVendorDemographics", True)
        Return TestScreen.Open(shell)
    End Function

    Private Shared Function Texts(items As IEnumerable(Of ToolStripItem)) As String()
        Return items.Select(Function(i) i.Text).ToArray()
    End Function

    <Fact>
    Public Sub AScreenAddsItsChromeByAccessRefreshesItOnVendorChangedAndRemovesItOnClose()
        Using shell As New TestShell()
            OpenVendorScreen(shell)
            ' Opening a screen shows the Edit and Printout menus, enables the three File items,
            ' and puts four enabled command buttons ahead of the header items.
            Assert.True(shell.Window.EditMenu.Visible)
            Assert.True(shell.Window.PrintoutMenu.Visible)
            Assert.Equal({"Change Clinic", "Document Scan", "New Vendor"}, Texts(shell.FileItems()))
            Assert.True(shell.FileItems().All(Function(i) i.Enabled))
            Assert.Equal({"Save", "SearchVendor", "NewVendor", "Switch Data"}, shell.ToolbarItems().Take(4).Select(Function(i) i.Name))
            Assert.True(shell.ToolbarItems().Take(4).All(Function(i) i.Enabled))
            ' The header alternates labels and values. The ampersand in the store name is doubled
            ' so the toolbar shows it literally instead of as a mnemonic.
            Assert.Equal({"Vendor:", "00101  Corner Market && Deli", "Status:", "Authorized", "As of:", "03/01/2026", "PG:", "3", "HR"},
                         Texts(shell.ToolbarItems().Skip(4)))

            ' Changing the status in the data and calling NotifyVendorChanged rebuilds the header
            ' in place.
            shell.Server.Data.<cVendor>.First().@StatusLongDc = "Suspended"
            shell.DataModule.NotifyVendorChanged()
            Assert.Contains("Suspended", Texts(shell.ToolbarItems()))

            ' Within the same unit of work the header stays; leaving it takes everything away.
            Assert.True(shell.Choose("nodeSales"))
            ' Moving to Sales removes the screen's four buttons but keeps the nine header items.
            ' Opening another screen adds its four back, for 13.
            Assert.Equal(9, shell.ToolbarItems().Count())
            TestScreen.Open(shell)
            Assert.Equal(13, shell.ToolbarItems().Count())
            ' Leaving the unit of work for search removes every toolbar item, the extra File items
            ' and both menus, and closes the screen.
            Assert.True(shell.Choose("nodeVendorSearch"))
            Assert.Empty(shell.ToolbarItems())
            Assert.Equal({"Change Clinic"}, Texts(shell.FileItems()))
            Assert.False(shell.Window.EditMenu.Visible)
            Assert.False(shell.Window.PrintoutMenu.Visible)
            Assert.Null(shell.Window.MainWorkspace.ActiveSmartPart)
        End Using
    End Sub

    <Fact>
    Public Sub DocumentScanIsEnabledOnlyForTheClinicsOwnAgency()
        Using shell As New TestShell()
            shell.OpenVendorManagement()
            ' Vendor2's agency differs from the clinic's, so Document Scan is disabled while New
            ' Vendor stays enabled.
            shell.ClickVendor("0e000000-0000-4000-8000-000000000202", "nodeVendorDemographics", True)
            TestScreen.Open(shell)
            Assert.False(shell.FileItems().Single(Function(i) i.Text = "Document Scan").Enabled)
            Assert.True(shell.FileItems().Single(Function(i) i.Text = "New Vendor").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub TheScreensButtonsAndMenusRunTheirCommands()
        Using shell As New TestShell()
            OpenVendorScreen(shell)
            shell.FileItems().Single(Function(i) i.Text = "Document Scan").PerformClick()
            Assert.Equal("ShowVMDocumentScan", shell.Screens.Received.Last())

            ' From a loaded vendor, Switch Data loads its RSR record and opens the RSR screen.
            ' StartDate is set, and EndDate is the last millisecond of today.
            shell.ToolbarItems().Single(Function(i) i.Name = "Switch Data").PerformClick()
            Assert.Equal(101, shell.DataModule.VendorRSR.FFVendorID)
            Assert.Equal("NodeAutoReconFiles", shell.Screens.Received.Last())
            Assert.Equal(#1/1/2026#, shell.Root.State("StartDate"))
            Assert.Equal(Date.Today.ToString("yyyy-MM-dd") & " 23:59:59.999", CDate(shell.Root.State("EndDate")).ToString("yyyy-MM-dd HH:mm:ss.fff"))

            ' A fresh screen is opened before each click so that its buttons and menu items are
            ' present again.
            TestScreen.Open(shell)
            ' From the RSR record, Switch Data reloads the vendor and returns to Demographics.
            shell.ToolbarItems().Single(Function(i) i.Name = "Switch Data").PerformClick()
            Assert.Equal("Corner Market & Deli", shell.DataModule.Vendor.StoreName)
            Assert.Equal("nodeVendorDemographics", shell.Screens.Received.Last())

            TestScreen.Open(shell)
            shell.ToolbarItems().Single(Function(i) i.Name = "SearchVendor").PerformClick()
            Assert.Equal("nodeVendorSearch", shell.Screens.Received.Last())

            TestScreen.Open(shell)
            ' New Vendor in the File menu acts like the tree's nodeVendorNew: an unsaved vendor is
            ' created and Demographics is published.
            shell.FileItems().Single(Function(i) i.Text = "New Vendor").PerformClick()
            Assert.True(shell.DataModule.Vendor.isNew)
            Assert.Equal("nodeVendorDemographics", shell.Screens.Received.Last())
        End Using
    End Sub

    <Fact>
    Public Sub LeavingAChangedVendorAsksToSaveAndFollowsTheAnswer()
        Using shell As New TestShell()
            Dim screen = OpenVendorScreen(shell)
            ' Leaving with a dirty vendor asks Yes/No/Cancel. Cancel refuses the move and leaves
            ' the same screen active.
            shell.DataModule.Vendor.StoreName = "Renamed"
            shell.DataModule.Vendor.CheckIfSaveNeeded = True
            Using answers As New UserAnswers("Cancel")
                Assert.False(shell.Choose("nodeVendorSearch"))
                Assert.Equal({"Save Confirmation: Do you want to save your changes? [Yes/No/Cancel]"}, answers.Seen)
            End Using
            Assert.Same(screen, shell.Window.MainWorkspace.ActiveSmartPart)

            ' No leaves without saving, so the stored name is unchanged.
            Using answers As New UserAnswers("No")
                Assert.True(shell.Choose("nodeVendorSearch"))
            End Using
            Assert.Null(shell.Window.MainWorkspace.ActiveSmartPart)
            Assert.Equal("Corner Market & Deli", shell.Server.Data.<cVendor>.First().@StoreName)

            shell.ClickVendor(Vendor1, "nodeVendorDemographics", True)
            TestScreen.Open(shell)
            shell.DataModule.Vendor.StoreName = "Renamed"
            shell.DataModule.Vendor.CheckIfSaveNeeded = True
            ' Yes saves before leaving, so the stored name becomes "Renamed".
            Using answers As New UserAnswers("Yes")
                Assert.True(shell.Choose("nodeVendorSearch"))
            End Using
            Assert.Equal("Renamed", shell.Server.Data.<cVendor>.First().@StoreName)

            ' With the RSR record loaded beside the vendor, the vendor's changes still count.
            shell.ClickVendor(Vendor1, "nodeVendorDemographics", True)
            TestScreen.Open(shell)
            shell.DataModule.GetVendorRSR(New Guid(Vendor1), #1/1/2026#, Date.Today.AddDays(1))
            shell.DataModule.Vendor.CheckIfSaveNeeded = True
            Using answers As New UserAnswers("Cancel")
                Assert.False(shell.Choose("nodeVendorSearch"))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ValidationErrorsStopTheSaveAndWithinTheUnitOfWorkOnlyOkOrCancelIsOffered()
        Using shell As New TestShell()
            Dim presenter = OpenVendorScreen(shell).Presenter
            Dim results As New ValidationResults()
            ' A blocking Name result is shown first, and then the vendor is marked dirty.
            results.AddResult(New WICValidationResult("9100", "Name"))
            presenter.ShowResults(results)
            shell.DataModule.Vendor.CheckIfSaveNeeded = True

            ' Saving would fail validation, so only an information box with the message is shown,
            ' and the move is refused.
            Using answers As New UserAnswers("OK")
                Assert.False(shell.Choose("nodeSales"))
                Assert.Equal({"Information: Name is required." & Environment.NewLine & " [OK]"}, answers.Seen)
            End Using
            ' With the next unit of work set to the screen's own unit, AskIfShouldSaveChanges
            ' offers only OK/Cancel and returns the user's Cancel.
            shell.Root.State("NextFunctionalArea") = "VM"
            shell.Root.State("NextUnitOfWork") = "Vendors"
            Using answers As New UserAnswers("Cancel")
                Assert.Equal(DialogResult.Cancel, presenter.AskIfShouldSaveChanges())
                Assert.Equal({"Save Confirmation: Do you want to save your changes? [OK/Cancel]"}, answers.Seen)
            End Using
        End Using
    End Sub

End Class
