Imports Microsoft.Practices.CompositeUI

Namespace Infrastructure.Interface

    ''' <summary>Runs a module's work item: Run shows its views.</summary>
    Public MustInherit Class WorkItemController

        <ServiceDependency()>
        Public Property WorkItem As WorkItem

        Public MustOverride Sub Run()

        ''' <summary>Builds the view as a smart part of this work item and shows it in the named workspace.</summary>
        Protected Function ShowViewInWorkspace(Of TView)(workspaceName As String) As TView
            Dim view As TView = WorkItem.SmartParts.AddNew(Of TView)()
            WorkItem.Workspaces(workspaceName).Show(view)
            Return view
        End Function

    End Class

    ''' <summary>A work item that builds its controller in itself as soon as it joins its parent.</summary>
    Public Class ControlledWorkItem(Of TController As WorkItemController)
        Inherits WorkItem

        Public ReadOnly Property Controller As TController

        Protected Overrides Sub OnBuiltUp()
            _Controller = Items.AddNew(Of TController)()
        End Sub

    End Class

End Namespace
