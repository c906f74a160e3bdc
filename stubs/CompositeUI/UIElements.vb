' Stand-in for the Composite UI Application Block's UI extension sites: the host registers a
' toolbar's or a menu's item collection under a name, and modules add their items to it.
Namespace Microsoft.Practices.CompositeUI.UIElements

    Public Class UIExtensionSite
        Private ReadOnly _items As ToolStripItemCollection

        Friend Sub New(items As ToolStripItemCollection)
            _items = items
        End Sub

        ''' <summary>The item is placed at once, so its Owner is set when Add returns.</summary>
        Public Function Add(Of TElement)(element As TElement) As TElement
            _items.Add(CType(CObj(element), ToolStripItem))
            Return element
        End Function

        Public Sub Remove(element As Object)
            _items.Remove(CType(element, ToolStripItem))
        End Sub
    End Class

    ''' <summary>Named sites; a child work item sees those of its parents.</summary>
    Public Class UIExtensionSiteCollection
        Private ReadOnly _owner As WorkItem
        Private ReadOnly _sites As New Dictionary(Of String, UIExtensionSite)

        Friend Sub New(owner As WorkItem)
            _owner = owner
        End Sub

        Public Sub RegisterSite(name As String, items As ToolStripItemCollection)
            _sites(name) = New UIExtensionSite(items)
        End Sub

        Public Function Contains(name As String) As Boolean
            Return _sites.ContainsKey(name) OrElse (_owner.Parent IsNot Nothing AndAlso _owner.Parent.UIExtensionSites.Contains(name))
        End Function

        Default Public ReadOnly Property Item(name As String) As UIExtensionSite
            Get
                Return Lookup(_sites, name, _owner, Function(parent) parent.UIExtensionSites(name))
            End Get
        End Property
    End Class

End Namespace
