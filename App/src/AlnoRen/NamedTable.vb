Namespace AlnoRen
''' <summary>A table of the document (dimension or text styles, a Dictionary keyed by name) with the lookups ObjLib and DxfLib call:
''' names match regardless of case, as in a Collection; Add takes the item first; For Each gives the items.</summary>
Public Class NamedTable(Of T)
    Implements IEnumerable
    Private ReadOnly d As Dictionary(Of String, T)
    Public Sub New(ByVal dict As Dictionary(Of String, T))
        d = dict
    End Sub
    Private Function Key(ByVal name As String) As String
        If d.ContainsKey(name) Then Return name
        For Each k As String In d.Keys
            If String.Equals(k, name, StringComparison.OrdinalIgnoreCase) Then Return k
        Next
        Return name
    End Function
    Public Function Exists(ByVal name As String) As Boolean
        Return d.ContainsKey(Key(name))
    End Function
    Default Public ReadOnly Property Item(ByVal name As String) As T
        Get
            Return d(Key(name))
        End Get
    End Property
    Public Sub Add(ByVal value As T, ByVal name As String)
        d.Add(name, value)
    End Sub
    Public ReadOnly Property Count As Integer
        Get
            Return d.Count
        End Get
    End Property
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return d.Values.GetEnumerator()
    End Function
    Public Sub DeleteStyle(ByVal name As String)
        d.Remove(Key(name))
    End Sub
    ''' <summary>Empties the table before a file's styles are added (SaveFileClass1.open_dimstyles).</summary>
    Public Sub SetuptheDimStyles()
        d.Clear()
    End Sub
    ' The other names callers use for the same lookups.
    Public Function Contains(ByVal name As String) As Boolean
        Return Exists(name)
    End Function
    Public Function ContainsKey(ByVal name As String) As Boolean
        Return Exists(name)
    End Function
    Public Function Haskey(ByVal name As String) As Boolean
        Return Exists(name)
    End Function
    Public Function Exist(ByVal name As String) As Boolean
        Return Exists(name)
    End Function
    Public Function GetStyle(ByVal name As String) As T
        Return Item(name)
    End Function
    Public Function getDimStyle(ByVal name As String) As T
        Return Item(name)
    End Function
    Public Function Find(ByVal name As String) As T
        Return Item(name)
    End Function
End Class
End Namespace
