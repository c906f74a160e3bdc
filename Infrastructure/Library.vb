Imports Microsoft.Practices.CompositeUI.SmartParts

Namespace Infrastructure.Library.Services

    Public Interface IModuleInfoStore
        ''' <summary>Points the module enumerator at another catalog file.</summary>
        Sub SetCatalogPath(path As String)
    End Interface

End Namespace

Namespace Infrastructure.Library.UI

    ''' <summary>Shows each smart part in a modal window of its own; a form is shown as it is.</summary>
    Public Class WindowWorkspace
        Implements IWorkspace

        Private ReadOnly _windows As New List(Of KeyValuePair(Of Object, Form))

        Public ReadOnly Property ActiveSmartPart As Object Implements IWorkspace.ActiveSmartPart
            Get
                Return _windows.LastOrDefault().Key
            End Get
        End Property

        ''' <summary>Returns when the window is closed.</summary>
        Public Sub Show(smartPart As Object) Implements IWorkspace.Show
            Dim window = TryCast(smartPart, Form)
            If window Is Nothing Then
                window = New Form()
                DirectCast(smartPart, System.Windows.Forms.Control).Dock = DockStyle.Fill
                window.Controls.Add(DirectCast(smartPart, System.Windows.Forms.Control))
            End If
            Dim entry = New KeyValuePair(Of Object, Form)(smartPart, window)
            _windows.Add(entry)
            Try
                window.ShowDialog()
            Finally
                _windows.Remove(entry)
            End Try
        End Sub

        Public Sub Close(smartPart As Object) Implements IWorkspace.Close
            For Each entry In _windows.Where(Function(w) w.Key Is smartPart).ToArray()
                entry.Value.Close()
            Next
        End Sub
    End Class

End Namespace
