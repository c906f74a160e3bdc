' Stand-in for the Composite UI Application Block (CAB) and its ObjectBuilder: a small working
' replacement written for this repository from the module's own calls. A WorkItem holds services,
' state, items, smart parts, child work items, workspaces and UI extension sites; building an
' object in it injects its dependencies and wires its events and commands.
Imports System.Runtime.ExceptionServices
Imports Microsoft.Practices.ObjectBuilder

Namespace Microsoft.Practices.CompositeUI

    Public Class WorkItem
        Private _parent As WorkItem
        Private ReadOnly _commands As New Commands.CommandCollection()
        Private ReadOnly _eventTopics As New EventBroker.EventTopicCollection()

        Public Sub New()
            Items = New ManagedObjectCollection(Of Object)(Me)
            SmartParts = New ManagedObjectCollection(Of Object)(Me)
            WorkItems = New ManagedObjectCollection(Of WorkItem)(Me)
            Services = New ServiceCollection(Me)
            Workspaces = New WorkspaceCollection(Me)
            UIExtensionSites = New UIElements.UIExtensionSiteCollection(Me)
            State = New State()
        End Sub

        Public ReadOnly Property Items As ManagedObjectCollection(Of Object)
        Public ReadOnly Property SmartParts As ManagedObjectCollection(Of Object)
        Public ReadOnly Property WorkItems As ManagedObjectCollection(Of WorkItem)
        Public ReadOnly Property Services As ServiceCollection
        Public ReadOnly Property Workspaces As WorkspaceCollection
        Public ReadOnly Property UIExtensionSites As UIElements.UIExtensionSiteCollection
        Public ReadOnly Property State As State

        Public ReadOnly Property Parent As WorkItem
            Get
                Return _parent
            End Get
        End Property

        Public ReadOnly Property RootWorkItem As WorkItem
            Get
                Return If(_parent Is Nothing, Me, _parent.RootWorkItem)
            End Get
        End Property

        ''' <summary>Commands are shared by the whole work item tree.</summary>
        Public ReadOnly Property Commands As Commands.CommandCollection
            Get
                Return RootWorkItem._commands
            End Get
        End Property

        ''' <summary>Event topics are shared by the whole work item tree.</summary>
        Public ReadOnly Property EventTopics As EventBroker.EventTopicCollection
            Get
                Return RootWorkItem._eventTopics
            End Get
        End Property

        ''' <summary>Runs once a child work item is built and attached to its parent.</summary>
        Protected Overridable Sub OnBuiltUp()
        End Sub

#Region "Builder"

        ''' <summary>
        ''' Creates an object through its InjectionConstructor, or its parameterless one.
        ''' </summary>
        Friend Function Construct(type As Type) As Object
            Dim constructor = type.GetConstructors().FirstOrDefault(Function(c) c.IsDefined(GetType(InjectionConstructorAttribute), False))
            If constructor Is Nothing Then Return Activator.CreateInstance(type)
            Return Invoke(constructor, Nothing, constructor.GetParameters().Select(Function(p) Resolve(p.ParameterType)).ToArray())
        End Function

        ''' <summary>A WorkItem dependency gets this work item; any other type comes from the services.</summary>
        Private Function Resolve(type As Type) As Object
            If type.IsInstanceOfType(Me) Then Return Me
            Return Services.Get(type)
        End Function

        ''' <summary>
        ''' Fills ServiceDependency properties, builds CreateNew properties, and wires events,
        ''' subscriptions and command handlers of an object that joins this work item.
        ''' </summary>
        Friend Sub BuildUp(item As Object)
            Dim child = TryCast(item, WorkItem)
            If child IsNot Nothing AndAlso child IsNot Me Then child._parent = Me
            For Each p In item.GetType().GetProperties(BindingFlags.Public Or BindingFlags.Instance)
                If Attribute.IsDefined(p, GetType(ServiceDependencyAttribute)) Then
                    p.SetValue(item, Resolve(p.PropertyType), Nothing)
                ElseIf Attribute.IsDefined(p, GetType(CreateNewAttribute)) Then
                    Dim created = Construct(p.PropertyType)
                    Items.Add(created)
                    p.SetValue(item, created, Nothing)
                End If
            Next
            EventTopics.Wire(item, Me)
            Commands.Wire(item)
            If child IsNot Nothing AndAlso child IsNot Me Then child.OnBuiltUp()
        End Sub

        Friend Sub TearDown(item As Object)
            EventTopics.Unwire(item)
            Commands.Unwire(item)
        End Sub

        ''' <summary>Calls a method or constructor and lets its own exception through unwrapped.</summary>
        Friend Shared Function Invoke(method As MethodBase, target As Object, args As Object()) As Object
            Try
                Return If(TypeOf method Is ConstructorInfo, DirectCast(method, ConstructorInfo).Invoke(args), method.Invoke(target, args))
            Catch ex As TargetInvocationException
                ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
                Throw
            End Try
        End Function

#End Region

    End Class

    ''' <summary>Objects that belong to a work item; adding builds them up, removing unwires them.</summary>
    Public Class ManagedObjectCollection(Of T)
        Implements IEnumerable(Of T)

        Private ReadOnly _owner As WorkItem
        Private ReadOnly _items As New List(Of T)

        Friend Sub New(owner As WorkItem)
            _owner = owner
        End Sub

        Public Function AddNew(Of TItem As T)() As TItem
            Return CType(AddNew(GetType(TItem)), TItem)
        End Function

        Public Function AddNew(type As Type) As T
            Dim item As T = CType(_owner.Construct(type), T)
            Add(item)
            Return item
        End Function

        Public Sub Add(item As T)
            _items.Add(item)
            _owner.BuildUp(item)
        End Sub

        Public Sub Remove(item As T)
            If _items.Remove(item) Then _owner.TearDown(item)
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
            Return _items.ToList().GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>Services by type; lookups go on to the parent work items.</summary>
    Public Class ServiceCollection
        Private ReadOnly _owner As WorkItem
        Private ReadOnly _services As New Dictionary(Of Type, Object)

        Friend Sub New(owner As WorkItem)
            _owner = owner
        End Sub

        Public Sub Add(Of TService)(service As TService)
            _services(GetType(TService)) = service
        End Sub

        Public Function [Get](Of TService)() As TService
            Return CType([Get](GetType(TService)), TService)
        End Function

        ''' <summary>With ensureExists, a missing service throws instead of giving Nothing.</summary>
        Public Function [Get](Of TService)(ensureExists As Boolean) As TService
            Dim service As TService = [Get](Of TService)()
            If ensureExists AndAlso service Is Nothing Then
                Throw New ServiceMissingException("No service of type " & GetType(TService).FullName & " is registered.")
            End If
            Return service
        End Function

        Public Function [Get](serviceType As Type) As Object
            Dim service As Object = Nothing
            If _services.TryGetValue(serviceType, service) Then Return service
            Return If(_owner.Parent Is Nothing, Nothing, _owner.Parent.Services.Get(serviceType))
        End Function
    End Class

    Public Class ServiceMissingException
        Inherits Exception

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    ''' <summary>Named workspaces; a child work item sees those of its parents.</summary>
    Public Class WorkspaceCollection
        Implements IEnumerable(Of SmartParts.IWorkspace)

        Private ReadOnly _owner As WorkItem
        Private ReadOnly _workspaces As New Dictionary(Of String, SmartParts.IWorkspace)

        Friend Sub New(owner As WorkItem)
            _owner = owner
        End Sub

        Public Sub Add(workspace As SmartParts.IWorkspace, name As String)
            _workspaces(name) = workspace
            _owner.BuildUp(workspace)
        End Sub

        Default Public ReadOnly Property Item(name As String) As SmartParts.IWorkspace
            Get
                Return Lookup(_workspaces, name, _owner, Function(parent) parent.Workspaces(name))
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of SmartParts.IWorkspace) Implements IEnumerable(Of SmartParts.IWorkspace).GetEnumerator
            Dim all As IEnumerable(Of SmartParts.IWorkspace) = _workspaces.Values.ToList()
            If _owner.Parent IsNot Nothing Then all = all.Concat(_owner.Parent.Workspaces)
            Return all.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>Values by key; keys are compared without case.</summary>
    Public Class State
        Private ReadOnly _values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Default Public Property Item(key As String) As Object
            Get
                Dim value As Object = Nothing
                _values.TryGetValue(key, value)
                Return value
            End Get
            Set(value As Object)
                _values(key) = value
            End Set
        End Property

        Public Sub Remove(key As String)
            _values.Remove(key)
        End Sub
    End Class

    Friend Module Registry
        ''' <summary>The item of that name, created on first use.</summary>
        Friend Function GetOrAdd(Of T As New)(items As Dictionary(Of String, T), name As String) As T
            Dim item As T = Nothing
            If Not items.TryGetValue(name, item) Then
                item = New T()
                items.Add(name, item)
            End If
            Return item
        End Function

        ''' <summary>The item of that name in this work item, else the one its parent finds.</summary>
        Friend Function Lookup(Of T)(items As Dictionary(Of String, T), name As String, owner As WorkItem, inParent As Func(Of WorkItem, T)) As T
            Dim item As T = Nothing
            If items.TryGetValue(name, item) Then Return item
            If owner.Parent Is Nothing Then Throw New KeyNotFoundException("Nothing is registered as " & name & ".")
            Return inParent(owner.Parent)
        End Function
    End Module

    ''' <summary>Base of the classes that a module loader builds and loads.</summary>
    Public Class ModuleInit
        Public Overridable Sub Load()
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Property Or AttributeTargets.Parameter)>
    Public NotInheritable Class ServiceDependencyAttribute
        Inherits Attribute
    End Class

End Namespace

Namespace Microsoft.Practices.ObjectBuilder

    ''' <summary>The property gets a new object of its type, built in the same work item.</summary>
    <AttributeUsage(AttributeTargets.Property)>
    Public NotInheritable Class CreateNewAttribute
        Inherits Attribute
    End Class

    <AttributeUsage(AttributeTargets.Constructor)>
    Public NotInheritable Class InjectionConstructorAttribute
        Inherits Attribute
    End Class

End Namespace
