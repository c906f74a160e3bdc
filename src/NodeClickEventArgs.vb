' Event arguments for a click on a navigation node, built from a node name, a unit name and a
' flag, and carrying a NodeClickInfo. The constructors chain down to the full one, which always
' supplies an info object and copies the names into it where it has none. Convert turns the shared
' generic event arguments, or any EventArgs, into this type.
Imports TALMEBEX.Infrastructure.Interface

Public Class NodeClickEventArgs
    Inherits EventArgs(Of String, String, Boolean)


    ''' <summary>
    ''' Filled in by the constructor, so it is never Nothing right after construction; only the
    ''' property setter can later set it to Nothing.
    ''' </summary>
    Private _nodeClickInfo As NodeClickInfo
    Public Sub New()
        Me.New(Nothing)
    End Sub
    Public Sub New(first As String)
        Me.New(first, Nothing)
    End Sub
    Public Sub New(first As String, second As String)
        Me.New(first, second, False)
    End Sub
    Public Sub New(first As String, second As String, third As Boolean)
        Me.New(first, second, third, Nothing)
    End Sub
    ''' <summary>
    ''' Fills the info from the first two arguments only where it is empty. Example: New
    ''' NodeClickEventArgs("nodeVendorLog", "VM") produces info with NodeName "nodeVendorLog" and
    ''' UnitName "VM", and the flag is False. If a passed info already has NodeName "x", it keeps
    ''' "x", while First is still "nodeVendorLog".
    ''' </summary>
    Public Sub New(first As String, second As String, third As Boolean, nodeClickInfo As NodeClickInfo)
        MyBase.New(first, second, third)
        _nodeClickInfo = nodeClickInfo
        If _nodeClickInfo Is Nothing Then _nodeClickInfo = New NodeClickInfo
        If String.IsNullOrEmpty(_nodeClickInfo.NodeName) Then
            _nodeClickInfo.NodeName = first
        End If
        If String.IsNullOrEmpty(_nodeClickInfo.UnitName) Then
            _nodeClickInfo.UnitName = second
        End If
    End Sub

    ''' <summary>
    ''' Copies all three values; no NodeClickInfo is passed, so the constructor builds one from
    ''' First and Second.
    ''' </summary>
    Public Shared Function Convert(e As Infrastructure.Interface.EventArgs(Of String, String, Boolean)) As NodeClickEventArgs
        With e
            Return New NodeClickEventArgs(.First, .Second, .Third)
        End With
    End Function

    Public Shared Function Convert(e As Infrastructure.Interface.EventArgs(Of String, String)) As NodeClickEventArgs
        With e
            Return New NodeClickEventArgs(.First, .Second)
        End With
    End Function

    Public Shared Function Convert(e As Infrastructure.Interface.EventArgs(Of String)) As NodeClickEventArgs
        With e
            Return New NodeClickEventArgs(.Data)
        End With
    End Function

    ''' <summary>
    ''' This type is checked first because it derives from the three-value generic arguments;
    ''' checking it later would rebuild it and lose its existing NodeClickInfo. Any other EventArgs,
    ''' and Nothing, falls through to empty arguments whose info has blank names.
    ''' </summary>
    Public Shared Function Convert(e As EventArgs) As NodeClickEventArgs
        If TypeOf e Is NodeClickEventArgs Then
            Return DirectCast(e, NodeClickEventArgs)
        ElseIf TypeOf e Is Infrastructure.Interface.EventArgs(Of String, String, Boolean) Then
            Return Convert(DirectCast(e, Infrastructure.Interface.EventArgs(Of String, String, Boolean)))
        ElseIf TypeOf e Is Infrastructure.Interface.EventArgs(Of String, String) Then
            Return Convert(DirectCast(e, Infrastructure.Interface.EventArgs(Of String, String)))
        ElseIf TypeOf e Is Infrastructure.Interface.EventArgs(Of String) Then
            Return Convert(DirectCast(e, Infrastructure.Interface.EventArgs(Of String)))
        End If

        Return New NodeClickEventArgs
    End Function

    ''' <summary>
    ''' The setter does not fill in names or guard against Nothing.
    ''' </summary>
    Public Property NodeClickInfo As NodeClickInfo
        Get
            Return _nodeClickInfo
        End Get
        Set(value As NodeClickInfo)
            _nodeClickInfo = value
        End Set
    End Property
End Class
