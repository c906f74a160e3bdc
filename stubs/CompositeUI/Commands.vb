' Stand-in for the Composite UI Application Block's commands: named commands shared by a work
' item tree, run by their CommandHandler methods and shown through the menu items bound to them.
Namespace Microsoft.Practices.CompositeUI.Commands

    Public Enum CommandStatus
        Enabled
        Disabled
    End Enum

    <AttributeUsage(AttributeTargets.Method, AllowMultiple:=True)>
    Public NotInheritable Class CommandHandlerAttribute
        Inherits Attribute

        Public Sub New(commandName As String)
            Me.CommandName = commandName
        End Sub

        Public ReadOnly Property CommandName As String
    End Class

    Public Class Command
        Private ReadOnly _handlers As New List(Of KeyValuePair(Of Object, MethodInfo))
        Private ReadOnly _invokers As New List(Of ToolStripItem)
        Private _status As CommandStatus = CommandStatus.Enabled

        ''' <summary>Bound items are enabled only while the command is.</summary>
        Public Property Status As CommandStatus
            Get
                Return _status
            End Get
            Set(value As CommandStatus)
                _status = value
                _invokers.ForEach(AddressOf ShowStatus)
            End Set
        End Property

        ''' <summary>Clicking the item executes the command.</summary>
        Public Sub AddInvoker(item As ToolStripItem)
            _invokers.Add(item)
            ShowStatus(item)
            AddHandler item.Click, Sub(sender, e) Execute()
        End Sub

        ''' <summary>Runs every handler, in the order they were wired, while the command is enabled.</summary>
        Public Sub Execute()
            If _status <> CommandStatus.Enabled Then Return
            For Each handler In _handlers.ToArray()
                WorkItem.Invoke(handler.Value, handler.Key, {Me, EventArgs.Empty})
            Next
        End Sub

        Private Sub ShowStatus(item As ToolStripItem)
            item.Enabled = _status = CommandStatus.Enabled
        End Sub

        Friend Sub AddHandlerOf(target As Object, method As MethodInfo)
            _handlers.Add(New KeyValuePair(Of Object, MethodInfo)(target, method))
        End Sub

        Friend Sub RemoveHandlers(target As Object)
            _handlers.RemoveAll(Function(h) h.Key Is target)
        End Sub
    End Class

    Public Class CommandCollection
        Private ReadOnly _commands As New Dictionary(Of String, Command)

        ''' <summary>Gets the command of that name, creating it on first use.</summary>
        Default Public ReadOnly Property Item(name As String) As Command
            Get
                Return GetOrAdd(_commands, name)
            End Get
        End Property

        ''' <summary>Only public CommandHandler methods are bound.</summary>
        Friend Sub Wire(item As Object)
            For Each method In item.GetType().GetMethods(BindingFlags.Public Or BindingFlags.Instance)
                For Each attribute As CommandHandlerAttribute In method.GetCustomAttributes(GetType(CommandHandlerAttribute), True)
                    Me(attribute.CommandName).AddHandlerOf(item, method)
                Next
            Next
        End Sub

        Friend Sub Unwire(item As Object)
            For Each command In _commands.Values
                command.RemoveHandlers(item)
            Next
        End Sub
    End Class

End Namespace
