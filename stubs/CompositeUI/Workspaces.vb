' Stand-in for the Composite UI Application Block's Windows Forms deck workspace and for
' SCSFContrib's Outlook-bar workspace: a smart part with Outlook-bar info becomes an entry
' button, any other one fills the content area.
Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports Microsoft.Practices.CompositeUI.SmartParts
Imports Microsoft.Practices.CompositeUI.WinForms

Namespace Microsoft.Practices.CompositeUI.WinForms

    ''' <summary>Stacks its smart parts in one area; the last one shown is on top and active.</summary>
    Public Class DeckWorkspace
        Inherits Panel
        Implements IWorkspace

        Private ReadOnly _parts As New List(Of Control)

        Public ReadOnly Property ActiveSmartPart As Object Implements IWorkspace.ActiveSmartPart
            Get
                Return _parts.LastOrDefault()
            End Get
        End Property

        ''' <summary>
        ''' No SmartPartActivated event is raised here, unlike CAB's DeckWorkspace, which raises it
        ''' when a part is shown.
        ''' </summary>
        Public Overloads Sub Show(smartPart As Object) Implements IWorkspace.Show
            Dim part = DirectCast(smartPart, Control)
            _parts.Remove(part)
            _parts.Add(part)
            part.Dock = DockStyle.Fill
            If Not Controls.Contains(part) Then Controls.Add(part)
            part.BringToFront()
        End Sub

        ''' <summary>
        ''' No SmartPartClosing event is raised, so closing can't be cancelled as it can in CAB's
        ''' workspaces.
        ''' </summary>
        Public Sub Close(smartPart As Object) Implements IWorkspace.Close
            Dim part = TryCast(smartPart, Control)
            If _parts.Remove(part) Then Controls.Remove(part)
        End Sub
    End Class

End Namespace

Namespace SCSFContrib.CompositeUI.WinForms.Workspaces

    Public Class OutlookBarSmartPartInfo
        Implements ISmartPartInfo

        Public Property Title As String
        Public Property Icon As Image
        Public Property Enabled As Boolean = True
        ''' <summary>Fired first when the entry is clicked.</summary>
        Public Property PreRequestEventTopicName As String
        ''' <summary>Fired when the entry is clicked, after PreRequestEventTopicName.</summary>
        Public Property EventTopicName As String
    End Class

    Public Class OutlookBarWorkspace
        Inherits UserControl
        Implements IWorkspace

        Private ReadOnly _content As New DeckWorkspace With {.Dock = DockStyle.Fill}
        Private ReadOnly _entries As New Dictionary(Of Object, Button)

        Public Sub New()
            Controls.Add(_content)
        End Sub

        <ServiceDependency()>
        Public Property WorkItem As WorkItem

        Public ReadOnly Property ActiveSmartPart As Object Implements IWorkspace.ActiveSmartPart
            Get
                Return _content.ActiveSmartPart
            End Get
        End Property

        Public Overloads Sub Show(smartPart As Object) Implements IWorkspace.Show
            Dim provider = TryCast(smartPart, ISmartPartInfoProvider)
            Dim info = If(provider Is Nothing, Nothing, TryCast(provider.GetSmartPartInfo(GetType(OutlookBarSmartPartInfo)), OutlookBarSmartPartInfo))
            If info Is Nothing Then
                _content.Show(smartPart)
                Return
            End If
            Close(smartPart)
            Dim entry As New Button With {.Text = info.Title, .Image = info.Icon, .Enabled = info.Enabled, .Dock = DockStyle.Bottom,
                                          .Height = 32, .TextImageRelation = TextImageRelation.ImageBeforeText}
            AddHandler entry.Click, Sub(sender, e)
                                        Fire(info.PreRequestEventTopicName)
                                        Fire(info.EventTopicName)
                                    End Sub
            _entries.Add(smartPart, entry)
            Controls.Add(entry)
            _content.BringToFront()
        End Sub

        Public Sub Close(smartPart As Object) Implements IWorkspace.Close
            Dim entry As Button = Nothing
            If _entries.TryGetValue(smartPart, entry) Then
                _entries.Remove(smartPart)
                Controls.Remove(entry)
                entry.Dispose()
            Else
                _content.Close(smartPart)
            End If
        End Sub

        Public Sub EnableSmartPart(smartPart As Object, enabled As Boolean)
            _entries(smartPart).Enabled = enabled
        End Sub

        Private Sub Fire(topic As String)
            If Not String.IsNullOrEmpty(topic) Then WorkItem.EventTopics(topic).Fire(Me, EventArgs.Empty, WorkItem, PublicationScope.Global)
        End Sub
    End Class

End Namespace
