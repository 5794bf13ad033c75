Imports System.Runtime.InteropServices

''' <summary>
''' Labels of planning entities (lines, poles): a TextObj with TypeAlt EntTypes.EtiketDirek on the owner's layer,
''' tied to the owner by mmID and by Uniqid, the number in the owner's UniqueIdTag attribute (0 without one).
''' </summary>
Friend Module Etiketler
    ''' <summary>The tag of the planning id attribute (the App's StringTable.GetString868).</summary>
    Friend Const UniqueIdTag As String = "UNIQUEID"
    Private sonId As Long

    ''' <summary>A new id, one higher than the last one given in this session.</summary>
    Friend Function YeniId() As Long
        sonId += 1
        Return sonId
    End Function

    Friend Function UniqIdOf(ByVal owner As Entity) As Long
        If owner.Attributes Is Nothing OrElse Not owner.Attributes.ContainsKey(UniqueIdTag) Then Return 0
        Return CLng(Val(owner.Attributes(UniqueIdTag).DefaultValue))
    End Function

    ''' <summary>The label texts of the owner on its layer.</summary>
    Friend Function Bul(ByVal owner As Entity, ByVal mmID As Long) As List(Of TextObj)
        Dim res As New List(Of TextObj)
        If owner._Layer Is Nothing Then Return res
        For Each p As IntPtr In owner._Layer.CollectionEntities
            Dim t As TextObj = TryCast(GCHandle.FromIntPtr(p).Target, TextObj)
            If t IsNot Nothing AndAlso t.TypeAlt = EntTypes.EtiketDirek AndAlso t.mmID = mmID Then res.Add(t)
        Next
        Return res
    End Function

    ''' <summary>Adds a label with text at pt for the owner (in the draft text's style and height) unless it has one.</summary>
    Friend Sub Ekle(ByVal owner As Entity, ByVal mmID As Long, ByVal text As String, ByVal pt As Vector)
        If owner._Layer Is Nothing OrElse Bul(owner, mmID).Count > 0 Then Exit Sub
        Dim taslak As Object = ActiveDoc1.TaslakText
        Dim t As New TextObj(pt, EntTypes.ent_Text, GetGlID(), owner._Layer, New AciColor(256), owner.MyLineType, LineWeight.ByLayer, taslak.TextStyle, CSng(taslak.FontSize), If(text, ""), New Vector(0, 0, 0), False)
        t.TypeAlt = EntTypes.EtiketDirek
        t.mmID = mmID
        t.Uniqid = UniqIdOf(owner)
        t.BBoxupdate()
        t.regen()
        Global.A.H.a(t)
    End Sub

    ''' <summary>Puts the owner's labels at pt with the given text, shown or hidden (cizilebilir) with the owner's label.</summary>
    Friend Sub Guncelle(ByVal owner As Entity, ByVal mmID As Long, ByVal text As String, ByVal pt As Vector, ByVal goster As Boolean)
        For Each t As TextObj In Bul(owner, mmID)
            t.textStr = If(text, "")
            t.Origin = pt
            t.Uniqid = UniqIdOf(owner)
            t.cizilebilir = If(goster, 1, -1)
            t.BBoxupdate()
            t.regen()
        Next
    End Sub
End Module
