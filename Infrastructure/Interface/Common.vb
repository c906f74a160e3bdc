Imports System.ComponentModel
Imports Microsoft.Practices.EnterpriseLibrary.Validation

Namespace Infrastructure.Interface

    Public Interface IUnitAccess
        ReadOnly Property CanAccess As Boolean
    End Interface

    ''' <summary>A validation result whose Message is an error-message code; Parameters fill its placeholders.</summary>
    Public Class WICValidationResult
        Inherits ValidationResult

        Public Sub New(message As String, ParamArray parameters As Object())
            MyBase.New(message)
            Me.Parameters = parameters
        End Sub

        Public ReadOnly Property Parameters As Object()
    End Class

End Namespace

Namespace Infrastructure.Interface.Services

    Public Interface IEntityTranslatorService
    End Interface

End Namespace

Namespace Infrastructure.Interface.BusinessEntities

    ''' <summary>Base of the business objects that screens validate.</summary>
    Public Class cWICBusinessObject
    End Class

    ''' <summary>A list that lookups sort and search by property name.</summary>
    Public Class ClientList(Of T)
        Inherits List(Of T)

        ''' <summary>Sorts in place, stable, with items whose value is Nothing first when ascending.</summary>
        Public Sub SortList(propertyName As String, direction As ListSortDirection)
            Dim p = GetType(T).GetProperty(propertyName)
            Dim key As Func(Of T, Object) = Function(item) p.GetValue(item, Nothing)
            Dim sorted = If(direction = ListSortDirection.Ascending, Me.OrderBy(key), Me.OrderByDescending(key)).ToList()
            Clear()
            AddRange(sorted)
        End Sub

        ''' <summary>The first item whose properties equal every value of the filter, or Nothing.</summary>
        Public Function FindFirstInTheList(filter As Hashtable) As T
            Return Me.FirstOrDefault(Function(item) Matches(item, filter))
        End Function

        ''' <summary>Adds every item whose properties equal every value of the filter to target.</summary>
        Public Sub FindIntheList(filter As Hashtable, target As ClientList(Of T))
            target.AddRange(Me.Where(Function(item) Matches(item, filter)))
        End Sub

        Private Shared Function Matches(item As T, filter As Hashtable) As Boolean
            For Each entry As DictionaryEntry In filter
                If Not Object.Equals(GetType(T).GetProperty(CStr(entry.Key)).GetValue(item, Nothing), entry.Value) Then Return False
            Next
            Return True
        End Function
    End Class

End Namespace
