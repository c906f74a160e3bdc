Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.VMViewModule.Constants
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports Microsoft.Practices.CompositeUI
Public Class ModuleController
    Inherits WorkItemController

    Public Overrides Sub Run()

        AddViews()

    End Sub

    Private Sub AddViews()

        Dim ourView As VMView
        ourView = ShowViewInWorkspace(Of VMView)(WorkspaceNames.LeftWorkspace)
        WorkItem.SmartParts.Remove(ourView)

    End Sub

    ''' <summary>
    ''' Runs on the UI thread because it creates and prints a control; each request builds a
    ''' fresh summary, and removes and disposes it once printing returns or fails.
    ''' </summary>
    <EventSubscription(EventTopicNames.VendorDemographicsSummaryPrint, Thread:=ThreadOption.UserInterface)>
    Public Sub VendorDemographicsSummaryPrint(sender As Object, e As EventArgs)

        Dim view As IVMDemographicsSummary
        view = WorkItem.SmartParts.AddNew(Of VMDemographicsSummary)()
        Try
            view.OnPrintClick()
        Finally
            WorkItem.SmartParts.Remove(view)
            CType(view, IDisposable).Dispose()
        End Try

    End Sub

End Class
