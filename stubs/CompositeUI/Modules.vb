' Stand-in for the Composite UI Application Block's smart part contracts and module loading.
Imports System.IO
Imports Microsoft.Practices.CompositeUI.Configuration

Namespace Microsoft.Practices.CompositeUI.SmartParts

    <AttributeUsage(AttributeTargets.Class)>
    Public NotInheritable Class SmartPartAttribute
        Inherits Attribute
    End Class

    ''' <summary>Describes how a workspace presents a smart part.</summary>
    Public Interface ISmartPartInfo
    End Interface

    Public Interface ISmartPartInfoProvider
        Function GetSmartPartInfo(smartPartInfoType As Type) As ISmartPartInfo
    End Interface

    ''' <summary>
    ''' CAB's IWorkspace also has Activate, Hide, a SmartParts list and activation and closing
    ''' events, which this stub leaves out.
    ''' </summary>
    Public Interface IWorkspace
        ReadOnly Property ActiveSmartPart As Object
        Sub Show(smartPart As Object)
        ''' <summary>Does nothing for a smart part that the workspace does not show.</summary>
        Sub Close(smartPart As Object)
    End Interface

End Namespace

Namespace Microsoft.Practices.CompositeUI.Configuration

    Public Interface IModuleInfo
        ReadOnly Property AssemblyFile As String
    End Interface

    Public Class ModuleInfo
        Implements IModuleInfo

        Public Sub New(assemblyFile As String)
            Me.AssemblyFile = assemblyFile
        End Sub

        Public ReadOnly Property AssemblyFile As String Implements IModuleInfo.AssemblyFile
    End Class

End Namespace

Namespace Microsoft.Practices.CompositeUI.Services

    Public Interface IModuleEnumerator
        Function EnumerateModules() As IModuleInfo()
    End Interface

    Public Interface IModuleLoaderService
        ReadOnly Property LoadedModules As IList(Of LoadedModuleInfo)
        Sub Load(workItem As WorkItem, ParamArray modules As IModuleInfo())
    End Interface

    Public Class LoadedModuleInfo
        Public Sub New(assembly As Assembly)
            Me.Assembly = assembly
        End Sub

        Public ReadOnly Property Assembly As Assembly
    End Class

    ''' <summary>
    ''' Loads each module's assembly from the application folder, builds its ModuleInit classes in
    ''' the given work item and calls their Load.
    ''' </summary>
    Public Class ModuleLoaderService
        Implements IModuleLoaderService

        Private ReadOnly _loaded As New List(Of LoadedModuleInfo)

        Public ReadOnly Property LoadedModules As IList(Of LoadedModuleInfo) Implements IModuleLoaderService.LoadedModules
            Get
                Return _loaded.AsReadOnly()
            End Get
        End Property

        Public Sub Load(workItem As WorkItem, ParamArray modules As IModuleInfo()) Implements IModuleLoaderService.Load
            For Each info In modules
                Dim assembly = System.Reflection.Assembly.LoadFrom(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, info.AssemblyFile))
                _loaded.Add(New LoadedModuleInfo(assembly))
                For Each type In assembly.GetTypes().Where(Function(t) GetType(ModuleInit).IsAssignableFrom(t) AndAlso Not t.IsAbstract)
                    ' Only Load is called here; CAB's loader also calls each ModuleInit's
                    ' AddServices first and orders modules by dependency.
                    DirectCast(workItem.Items.AddNew(type), ModuleInit).Load()
                Next
            Next
        End Sub
    End Class

End Namespace
