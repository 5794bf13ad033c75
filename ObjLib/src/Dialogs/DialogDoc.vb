Imports System.Runtime.InteropServices

''' <summary>
''' What the dialogs read and change in the open drawing, reached late-bound through Class1.ActiveDoc1 (the App's
''' drawing document) and Class1.ActiveMainform1 (its main window).
''' </summary>
Partial Friend NotInheritable Class DialogDoc
    ''' <summary>The layers of the active page; LayerCollection may be a keyed Collection or a Dictionary.</summary>
    Shared Function Layers() As List(Of Layers)
        Dim l As New List(Of Layers)
        Dim col As Object = ActiveDoc1.activePage.LayerCollection
        If TypeOf col Is IDictionary Then col = DirectCast(col, IDictionary).Values
        For Each o As Object In col
            l.Add(DirectCast(o, Layers))
        Next
        Return l
    End Function
    Shared Sub AddLayer(ByVal lay As Layers)
        Dim col As Object = ActiveDoc1.activePage.LayerCollection
        If TypeOf col Is IDictionary Then col.Add(lay.Name, lay) Else col.Add(lay, lay.Name)
    End Sub
    Shared Sub RemoveLayerKey(ByVal key As String)
        ActiveDoc1.activePage.LayerCollection.Remove(key)
    End Sub
    Shared Function Ent(ByVal p As Object) As Entity
        Return TryCast(GCHandle.FromIntPtr(CType(p, IntPtr)).Target, Entity)
    End Function
    ''' <summary>Every entity on the layers of the active page.</summary>
    Shared Function Entities() As List(Of Entity)
        Dim l As New List(Of Entity)
        For Each lay As Layers In Layers()
            For Each p As IntPtr In lay.CollectionEntities
                Dim e As Entity = Ent(p)
                If e IsNot Nothing Then l.Add(e)
            Next
        Next
        Return l
    End Function
    ''' <summary>The entities of the active page's selection (SecilenCizgiler holds their handles).</summary>
    Shared Function Selected() As List(Of Entity)
        Dim l As New List(Of Entity)
        For Each p As Object In ActiveDoc1.activePage.SecilenCizgiler
            Dim e As Entity = Ent(p)
            If e IsNot Nothing Then l.Add(e)
        Next
        Return l
    End Function
    ''' <summary>Names of the document's blocks that a user inserts (arrow and anonymous blocks start with _ or *).</summary>
    Shared Function BlockNames() As List(Of String)
        Dim l As New List(Of String)
        For Each b As Block In ActiveDoc1.BlokCollection
            If b.Name <> "" AndAlso Not b.Name.StartsWith("_") AndAlso Not b.Name.StartsWith("*") Then l.Add(b.Name)
        Next
        Return l
    End Function
    Shared Sub MakeCurrent()
        ActiveDoc1.ActiveGlControl.MakeCurrent()
    End Sub
    ''' <summary>Rebuilds the drawing lists and repaints the view, as the App does after a change.</summary>
    Shared Sub Repaint()
        ActiveDoc1.CizimListUpdate(0)
        ActiveDoc1.glControlPaint()
        ActiveDoc1.savebackgroundimage()
    End Sub
    ''' <summary>Hands a command word to the document's command line (Form1.KomutaGonder).</summary>
    Shared Sub Command(ByVal word As String)
        ActiveDoc1.KomutaGonder(word)
    End Sub
    Shared Sub Prompt(ByVal text As String)
        ActiveDoc1.CommandTextUpdateGonder("", Keys.None, text)
    End Sub
    ''' <summary>The number in a box in the current culture; the old value when the box holds none.</summary>
    Shared Function Num(ByVal text As String, ByVal old As Double) As Double
        Dim d As Double
        If Double.TryParse(text, d) Then Return d
        Return old
    End Function
    ''' <summary>The language table's text for key when it has one; the designer's English text stays otherwise.</summary>
    Shared Sub Lang(ByVal c As Object, ByVal key As String)
        Dim s As String = GetStr(key)
        If Not String.IsNullOrEmpty(s) Then c.Text = s
    End Sub
End Class

Partial Friend NotInheritable Class DialogDoc
    ''' <summary>Command words of the App's command line (App.Resources.StringTable) that the dialogs send.</summary>
    Friend Const InsertWord As String = "INSERT", PlaceBlockWord As String = "PLACEBLOCK", BlockEditWord As String = "BEDIT"
    Friend Const BlockCloseWord As String = "BCLOSE", AttDefWord As String = "ATTDEF", ImageAttachWord As String = "IMAGEATTACH"
End Class

Partial Friend NotInheritable Class DialogDoc
    ''' <summary>The App's array step that takes the next pick as the polar centre (StringTable.CachedString564).</summary>
    Friend Const ArrayCenterState As String = "stateArrayDone"
End Class
