' Stand-in for the Composite UI Application Block's event broker: topics by name, shared by a
' whole work item tree. Handlers run synchronously, in the order they were wired, with the one
' args object that the publisher passed, so a publisher reads what subscribers wrote back.
Imports System.Threading

Namespace Microsoft.Practices.CompositeUI.EventBroker

    ''' <summary>Global: every subscriber of the work item tree receives the event.</summary>
    Public Enum PublicationScope
        ''' <summary>
        ''' CAB's enum also has WorkItem and Descendants, which narrow delivery to the publishing
        ''' work item or its subtree; this stub has only Global.
        ''' </summary>
        [Global]
    End Enum

    ''' <summary>
    ''' CAB also offers Background, which runs the handler on a thread-pool thread; this stub has
    ''' only these two options.
    ''' </summary>
    Public Enum ThreadOption
        Publisher
        UserInterface
    End Enum

    <AttributeUsage(AttributeTargets.Event, AllowMultiple:=True)>
    Public NotInheritable Class EventPublicationAttribute
        Inherits Attribute

        Public Sub New(topic As String, scope As PublicationScope)
            Me.Topic = topic
            Me.Scope = scope
        End Sub

        Public ReadOnly Property Topic As String
        Public ReadOnly Property Scope As PublicationScope
    End Class

    <AttributeUsage(AttributeTargets.Method, AllowMultiple:=True)>
    Public NotInheritable Class EventSubscriptionAttribute
        Inherits Attribute

        Public Sub New(topic As String)
            Me.Topic = topic
        End Sub

        Public Sub New(topic As String, thread As ThreadOption)
            Me.Topic = topic
            Me.Thread = thread
        End Sub

        Public ReadOnly Property Topic As String
        Public Property Thread As ThreadOption
    End Class

    Public Class EventTopic
        Private ReadOnly _subscriptions As New List(Of Subscription)
        Private ReadOnly _publications As New List(Of Publication)

        ''' <summary>
        ''' The workItem and scope arguments are ignored here, so every subscription of the topic
        ''' runs, unlike CAB, which picks the subscribers that receive the event by the publication
        ''' scope.
        ''' </summary>
        Public Sub Fire(sender As Object, e As EventArgs, workItem As WorkItem, scope As PublicationScope)
            For Each subscription In _subscriptions.ToArray()
                subscription.Invoke(sender, e)
            Next
        End Sub

        Friend Sub AddPublication(publication As Publication)
            _publications.Add(publication)
        End Sub

        Friend Sub AddSubscription(subscription As Subscription)
            _subscriptions.Add(subscription)
        End Sub

        Friend Sub Unwire(item As Object)
            _subscriptions.RemoveAll(Function(s) s.Target Is item)
            For Each publication In _publications.Where(Function(p) p.Source Is item).ToArray()
                publication.Detach()
                _publications.Remove(publication)
            Next
        End Sub
    End Class

    Public Class EventTopicCollection
        Private ReadOnly _topics As New Dictionary(Of String, EventTopic)

        ''' <summary>Gets the topic of that name, creating it on first use.</summary>
        Default Public ReadOnly Property Item(name As String) As EventTopic
            Get
                Return GetOrAdd(_topics, name)
            End Get
        End Property

        ''' <summary>Hooks the object's EventPublication events and EventSubscription methods to their topics.</summary>
        Friend Sub Wire(item As Object, workItem As WorkItem)
            For Each info In item.GetType().GetEvents(BindingFlags.Public Or BindingFlags.Instance)
                For Each attribute As EventPublicationAttribute In info.GetCustomAttributes(GetType(EventPublicationAttribute), True)
                    Me(attribute.Topic).AddPublication(New Publication(item, info, Me(attribute.Topic), workItem, attribute.Scope))
                Next
            Next
            For Each method In item.GetType().GetMethods(BindingFlags.Public Or BindingFlags.Instance)
                For Each attribute As EventSubscriptionAttribute In method.GetCustomAttributes(GetType(EventSubscriptionAttribute), True)
                    Me(attribute.Topic).AddSubscription(New Subscription(item, method, attribute.Thread))
                Next
            Next
        End Sub

        Friend Sub Unwire(item As Object)
            For Each topic In _topics.Values
                topic.Unwire(item)
            Next
        End Sub
    End Class

    ''' <summary>A published event: raising it fires its topic.</summary>
    Friend Class Publication
        Private ReadOnly _info As EventInfo
        Private ReadOnly _handler As [Delegate]
        Private ReadOnly _topic As EventTopic
        Private ReadOnly _workItem As WorkItem
        Private ReadOnly _scope As PublicationScope

        Public Sub New(source As Object, info As EventInfo, topic As EventTopic, workItem As WorkItem, scope As PublicationScope)
            Me.Source = source
            _info = info
            _topic = topic
            _workItem = workItem
            _scope = scope
            _handler = [Delegate].CreateDelegate(info.EventHandlerType, Me, GetType(Publication).GetMethod("Raise"))
            info.AddEventHandler(source, _handler)
        End Sub

        Public ReadOnly Property Source As Object

        Public Sub Raise(sender As Object, e As EventArgs)
            _topic.Fire(sender, e, _workItem, _scope)
        End Sub

        Public Sub Detach()
            _info.RemoveEventHandler(Source, _handler)
        End Sub
    End Class

    ''' <summary>
    ''' A subscribed method. A UserInterface subscription called from another thread than the one
    ''' that wired it is sent to that thread's synchronization context and waited for.
    ''' </summary>
    Friend Class Subscription
        Private ReadOnly _method As MethodInfo
        Private ReadOnly _thread As ThreadOption
        Private ReadOnly _context As SynchronizationContext = SynchronizationContext.Current
        Private ReadOnly _threadId As Integer = Thread.CurrentThread.ManagedThreadId

        Public Sub New(target As Object, method As MethodInfo, thread As ThreadOption)
            Me.Target = target
            _method = method
            _thread = thread
        End Sub

        Public ReadOnly Property Target As Object

        Public Sub Invoke(sender As Object, e As EventArgs)
            Dim handler As SendOrPostCallback = Sub(state) CompositeUI.WorkItem.Invoke(_method, Target, {sender, e})
            If _thread = ThreadOption.UserInterface AndAlso _context IsNot Nothing AndAlso
               Thread.CurrentThread.ManagedThreadId <> _threadId Then
                _context.Send(handler, Nothing)
            Else
                handler(Nothing)
            End If
        End Sub
    End Class

End Namespace
