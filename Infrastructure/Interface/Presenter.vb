Imports Microsoft.Practices.CompositeUI
Imports TALMEBEX.Infrastructure.Interface.Constants
Imports Microsoft.Practices.CompositeUI.EventBroker

Namespace Infrastructure.Interface

    ''' <summary>
    ''' Base of the presenters: holds the view and the work item it was built in, the save task on
    ''' the main toolbar, and the calls that reach the system-message area and the mouse.
    ''' </summary>
    Public MustInherit Class Presenter(Of TView)
        Implements IDisposable

        Private _view As TView
        Private _disposed As Boolean
        Protected _saveButton As ToolStripItem

        <ServiceDependency()>
        Public Property WorkItem As WorkItem

        ''' <summary>
        ''' Setting the view calls OnViewSet. A presenter whose view is a component is disposed
        ''' with it.
        ''' </summary>
        Public Property View As TView
            Get
                Return _view
            End Get
            Set(value As TView)
                _view = value
                Dim component = TryCast(value, System.ComponentModel.IComponent)
                If component IsNot Nothing Then AddHandler component.Disposed, Sub(sender, e) Dispose()
                OnViewSet()
            End Set
        End Property

        Public Overridable Sub OnViewReady()
        End Sub

        Protected Overridable Sub OnViewSet()
        End Sub

        ''' <summary>Closes the view in the workspace that shows it and takes it out of the smart parts.</summary>
        Protected Sub CloseView()
            For Each workspace In WorkItem.Workspaces
                workspace.Close(View)
            Next
            WorkItem.SmartParts.Remove(View)
        End Sub

#Region "Save task"

        ''' <summary>Puts a button on the main toolbar; clicking it runs Save, then EndSave with its result.</summary>
        Protected Sub AddSaveTask(name As String, text As String)
            _saveButton = New ToolStripButton(text) With {.Name = name}
            AddHandler _saveButton.Click, AddressOf OnSaveTask
            WorkItem.UIExtensionSites(UIExtensionSiteNames.MainToolbar).Add(_saveButton)
        End Sub

        Protected Sub RemoveSaveTask()
            If _saveButton Is Nothing Then Return
            RemoveHandler _saveButton.Click, AddressOf OnSaveTask
            WorkItem.UIExtensionSites(UIExtensionSiteNames.MainToolbar).Remove(_saveButton)
            _saveButton = Nothing
        End Sub

        ''' <summary>The button stays disabled while the save runs, until EndSave.</summary>
        Private Sub OnSaveTask(sender As Object, e As EventArgs)
            _saveButton.Enabled = False
            EndSave(Save())
        End Sub

        ''' <summary>Saves the view's data and tells whether that succeeded; the base has nothing to save.</summary>
        Protected Overridable Function Save() As Boolean
            Return True
        End Function

        Protected Overridable Sub EndSave(isDone As Boolean)
            If _saveButton IsNot Nothing Then _saveButton.Enabled = True
        End Sub

#End Region

#Region "System messages and mouse"

        ''' <summary>Asks the system-message area to show the messages for this view.</summary>
        Protected Sub ShowSystemMessage()
            Publish(EventTopicNames.ShowSystemMessage, New EventArgs(Of Object)(View))
        End Sub

        Protected Sub RemoveSystemMessage()
            Publish(EventTopicNames.RemoveSystemMessage, New EventArgs(Of Object)(View))
        End Sub

        ''' <summary>Asks the system-message area to show the messages of a business area, e.g. "VM".</summary>
        Protected Sub ShowBusinessAreaMessage(area As String)
            Publish(EventTopicNames.ShowBusinessAreaMessage, New EventArgs(Of String)(area))
        End Sub

        Private Sub Publish(topic As String, e As System.EventArgs)
            WorkItem.EventTopics(topic).Fire(Me, e, WorkItem, PublicationScope.Global)
        End Sub

        ''' <summary>Shows the wait cursor on every window until UnLockMouse.</summary>
        Protected Sub LockMouse()
            Application.UseWaitCursor = True
            Cursor.Current = Cursors.WaitCursor
        End Sub

        Protected Sub UnLockMouse()
            Application.UseWaitCursor = False
            Cursor.Current = Cursors.Default
        End Sub

#End Region

        ''' <summary>Runs once; the presenter leaves its work item, which unwires its events and commands.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            If _disposed Then Return
            _disposed = True
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        Protected Overridable Sub Dispose(disposing As Boolean)
            If disposing AndAlso WorkItem IsNot Nothing Then WorkItem.Items.Remove(Me)
        End Sub

    End Class

End Namespace
