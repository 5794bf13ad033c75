Namespace AlnoRen
''' <summary>A table of the document kept in a Collection keyed by name (line types, blocks, attribute definitions) with the
''' lookups ObjLib and DxfLib call on it: by number or name, a name test, and Add with the item first.</summary>
Public Class CollectionTable
    Implements IEnumerable
    Private ReadOnly col As Collection
    Public Sub New(ByVal items As Collection)
        col = items
    End Sub
    Default Public ReadOnly Property Item(ByVal key As Object) As Object
        Get
            Return col(key)
        End Get
    End Property
    Public Function Contains(ByVal name As String) As Boolean
        Return col.Contains(name)
    End Function
    Public Sub Add(ByVal value As Object, ByVal name As String)
        col.Add(value, name)
    End Sub
    Public ReadOnly Property Count As Integer
        Get
            Return col.Count
        End Get
    End Property
    Public Sub Clear()
        col.Clear()
    End Sub
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return col.GetEnumerator()
    End Function
    ' The other names callers use for the same lookups.
    Public Function GetLayerWithName(ByVal name As String) As Object
        Return Item(name)
    End Function
    Public Function find1(ByVal name As String) As Object
        Return Item(name)
    End Function
    Public Function GetByName(ByVal name As String) As Object
        Return Item(name)
    End Function
    Public Function ContainsKey(ByVal name As String) As Boolean
        Return Contains(name)
    End Function
    Public Function exists(ByVal name As String) As Boolean
        Return Contains(name)
    End Function
    Public Function CheckName(ByVal name As String) As Boolean
        Return Contains(name)
    End Function
    Public Sub AddToUsableList(ByVal value As Object, ByVal name As String)
        Add(value, name)
    End Sub
    ''' <summary>Empties the table before a file's entries are added (DXF reader: the line types, which it then fills with its defaults and the file's).</summary>
    Public Sub AddLayer()
        col.Clear()
    End Sub
End Class
End Namespace
