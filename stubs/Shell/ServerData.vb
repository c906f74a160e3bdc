' Stand-in for the program's back-end server: one data file, the clinic this session is logged in
' to, and the turning of the file's rows into the program's entities. A row is named after its
' entity class, its attributes fill the properties of the same name, and its child rows fill the
' list property named after them with "List" appended.

''' <summary>The server behind the service stand-ins.</summary>
Public Class ServerData
    Private ReadOnly _path As String
    Private _clinic As Integer

    Public Sub New(path As String)
        _path = path
        Data = XElement.Load(path)
        Cache = Data
    End Sub

    ''' <summary>The server's data; saving a record changes it.</summary>
    Public ReadOnly Property Data As XElement

    ''' <summary>The local copy of the lookup data, read anew from the file by RefreshCache.</summary>
    Public Property Cache As XElement

    Public Sub RefreshCache()
        Cache = XElement.Load(_path)
    End Sub

    ''' <summary>The clinic the user is logged in to.</summary>
    Public ReadOnly Property Clinic As XElement
        Get
            Return Data.<Clinic>(_clinic)
        End Get
    End Property

    ''' <summary>Moves the login to the next clinic of the file, after the last back to the first.</summary>
    Public Sub NextClinic()
        _clinic = (_clinic + 1) Mod Data.<Clinic>.Count()
    End Sub

    ''' <summary>The value of a system parameter, or Nothing.</summary>
    Public Function Parameter(name As String) As String
        Return Data.<SystemParameter>.Where(Function(p) p.@Name = name).Select(Function(p) p.@CharacterValue).FirstOrDefault()
    End Function

    ''' <summary>The cached rows of an entity type.</summary>
    Public Function Rows(Of T)() As IEnumerable(Of XElement)
        Return Cache.Elements(GetType(T).Name)
    End Function

    ''' <summary>The entity of the cached row with that ID, or Nothing.</summary>
    Public Function Find(Of T)(id As Guid) As T
        Return Rows(Of T)().Where(Function(r) r.@ID = id.ToString()).Select(Function(r) Fill(Of T)(r)).FirstOrDefault()
    End Function

    ''' <summary>Entities of the rows, active ones only if asked, after one blank item if asked.</summary>
    Public Function List(Of T As New)(rows As IEnumerable(Of XElement), withBlank As Boolean, activeOnly As Boolean) As ClientList(Of T)
        Dim result As New ClientList(Of T)
        If withBlank Then result.Add(New T)
        result.AddRange(rows.Where(Function(r) Not activeOnly OrElse r.@Active <> "false").Select(Function(r) Fill(Of T)(r)))
        Return result
    End Function

    Public Shared Function Fill(Of T)(row As XElement) As T
        Return CType(Fill(GetType(T), row), T)
    End Function

    Public Shared Function Fill(type As Type, row As XElement) As Object
        Dim item = Activator.CreateInstance(type)
        For Each attribute In row.Attributes()
            Dim p = type.GetProperty(attribute.Name.LocalName)
            If p Is Nothing Then Continue For
            Dim target = If(Nullable.GetUnderlyingType(p.PropertyType), p.PropertyType)
            p.SetValue(item, If(target Is GetType(Guid), New Guid(attribute.Value), Convert.ChangeType(attribute.Value, target, CultureInfo.InvariantCulture)), Nothing)
        Next
        For Each group In row.Elements().GroupBy(Function(e) e.Name.LocalName)
            Dim p = type.GetProperty(group.Key & "List")
            If p Is Nothing Then Continue For
            Dim list = DirectCast(Activator.CreateInstance(p.PropertyType), IList)
            For Each child In group
                list.Add(Fill(p.PropertyType.GetGenericArguments()(0), child))
            Next
            p.SetValue(item, list, Nothing)
        Next
        Return item
    End Function

    ''' <summary>Writes the entity's plain values into its row of the server data, or into a new row.</summary>
    Public Sub Save(entity As Object, row As XElement)
        If row Is Nothing Then
            row = New XElement(entity.GetType().Name)
            Data.Add(row)
        End If
        For Each p In entity.GetType().GetProperties().Where(Function(x) x.PropertyType.IsValueType OrElse x.PropertyType Is GetType(String))
            Dim value = p.GetValue(entity, Nothing)
            row.SetAttributeValue(p.Name, If(value Is Nothing, Nothing, String.Format(CultureInfo.InvariantCulture, "{0}", value)))
        Next
    End Sub

End Class
