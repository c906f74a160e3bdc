''' <summary>
''' Plain data for one node click: the node and unit names plus an optional value and the name of
''' that value.
''' </summary>
Public Class NodeClickInfo
    Public Property NodeName As String
    Public Property UnitName As String
    Public Property Value As Object
    Public Property ValueName As String
End Class
