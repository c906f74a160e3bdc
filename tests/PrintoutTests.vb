Imports System.IO
Imports TALMEBEX.Shell

''' <summary>The Vendor Demographics Summary printout.</summary>
Public Class PrintoutTests

    Private Const Vendor1 As String = "0e000000-0000-4000-8000-000000000101"
    Private Const Vendor2 As String = "0e000000-0000-4000-8000-000000000202"

    ''' <summary>
    ''' The report file is deleted after the vendor loads and before the screen opens, so Report
    ''' reads only what the printout wrote.
    ''' </summary>
    Private Shared Function OpenVendorScreen(shell As TestShell, vendor As String) As TestScreen
        shell.OpenVendorManagement()
        shell.ClickVendor(vendor, "nodeVendorDemographics", True)
        File.Delete(ReportWriter.ReportFile)
        Return TestScreen.Open(shell)
    End Function

    ''' <summary>
    ''' Each line is one field. If no printout wrote the file, this read throws.
    ''' </summary>
    Private Shared Function Report() As String()
        Return File.ReadAllLines(ReportWriter.ReportFile)
    End Function

    <Fact>
    Public Sub ThePrintoutMenuPrintsTheSummaryOfTheLoadedVendor()
        Using shell As New TestShell()
            OpenVendorScreen(shell, Vendor1)
            ' Once a screen is open, the Printout menu is visible and has exactly one item, bound
            ' to Ctrl+M.
            Assert.True(shell.Window.PrintoutMenu.Visible)
            Dim item = shell.Window.PrintoutMenu.DropDownItems.Cast(Of ToolStripItem)().Single()
            Assert.Equal("Vendor Demographics Summary", item.Text)
            Assert.Equal(Keys.Control Or Keys.M, DirectCast(item, ToolStripMenuItem).ShortcutKeys)
            ' The expected lines are a header followed by fields sorted by name. Address parts are
            ' joined by ", ", and an empty second address line still leaves its separator. Contact
            ' parts are joined by " | ".
            item.PerformClick()

            ' The last physical address and the first primary contact are printed.
            Assert.Equal({"Report 1",
                          "County=Scott",
                          "Location=Downtown",
                          "MailingAddress=PO Box 12, , Riverside, MN, 55001",
                          "OperationInfo=FS-4471 | Y",
                          "PGInfo=2400 | 3",
                          "PhysicalAddress=12 Main St, Suite 2, Riverside, MN, 55002",
                          "SalesInfo=$12,345.60",
                          "Status=A",
                          "VendorContact=Dana Reyes | Manager | 555-0100 | 555-0101 | dana@example.com",
                          "VendorID=" & Vendor1,
                          "VendorName=Corner Market & Deli"}, Report())
        End Using
    End Sub

    <Fact>
    Public Sub AVendorWithoutSalesContactsOrPhysicalAddressPrintsThemEmpty()
        ' Every child of the second vendor except its status is removed before the shell starts,
        ' so sales, contacts and the physical address are all absent.
        Using shell As New TestShell(Sub(server) server.Data.<cVendor>(1).Elements().Where(Function(e) e.Name <> "cVendorStatus").Remove())
            OpenVendorScreen(shell, Vendor2)
            shell.Window.PrintoutMenu.DropDownItems(0).PerformClick()
            Assert.Contains("SalesInfo=", Report())
            ' A missing contact still prints all four separators, with empty fields between them.
            Assert.Contains("VendorContact= |  |  |  | ", Report())
            Assert.Contains("PhysicalAddress=", Report())
        End Using
    End Sub

    <Fact>
    Public Sub AReportErrorIsShownToTheUser()
        Using shell As New TestShell()
            OpenVendorScreen(shell, Vendor1)
            ' A directory with the report file's path makes the write fail. The error then appears
            ' in one message box prefixed "Report error: ". Finally removes the directory so later
            ' tests can write the file.
            Directory.CreateDirectory(ReportWriter.ReportFile)
            Try
                Using answers As New UserAnswers("OK")
                    shell.Window.PrintoutMenu.DropDownItems(0).PerformClick()
                    Assert.StartsWith("Report error: ", answers.Seen.Single())
                End Using
            Finally
                Directory.Delete(ReportWriter.ReportFile)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub TheEdfCommandSavesADirtyVendorBeforePrinting()
        Using shell As New TestShell()
            OpenVendorScreen(shell, Vendor1)
            ' The vendor is renamed in memory and marked dirty. The edf command saves it before
            ' printing, so the stored data, the report and the cleared flag all reflect the save.
            shell.DataModule.Vendor.StoreName = "Corner Market"
            shell.DataModule.Vendor.CheckIfSaveNeeded = True
            shell.Root.Commands("edf").Execute()
            Assert.False(shell.DataModule.Vendor.CheckIfSaveNeeded)
            Assert.Equal("Corner Market", shell.Server.Data.<cVendor>.First().@StoreName)
            Assert.Contains("VendorName=Corner Market", Report())
        End Using
    End Sub

End Class
