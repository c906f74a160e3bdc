' Module loader that gets the root work item by injection. On Load it runs the base loading first,
' then adds a controlled work item under the root and runs its ModuleController straight away.
Imports TALMEBEX.VMViewModule.Constants
Imports TALMEBEX.Infrastructure.Interface
Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.ObjectBuilder

Public Class ModuleInitializer
    Inherits ModuleInit

    Private _rootWorkItem As WorkItem

    <InjectionConstructor>
    Public Sub New(<ServiceDependency>
                   rootWorkItem As WorkItem)
        _rootWorkItem = rootWorkItem
    End Sub

    Overrides Sub Load()

        MyBase.Load()

        ' Add (and run) the items
        _rootWorkItem.WorkItems.
        AddNew(Of ControlledWorkItem(Of ModuleController)).
        Controller.
        Run()

    End Sub


End Class
