' Holds shared module-level state for entity commands and selects grips near the cursor.
' SelectGripsNear first resets the main form's last-selected object, face, point and edge markers.
' It then compares each of the form's grips with the form's current mouse point and adds the
' indexes of near grips to the form's SelectedGlListNo. That list is cleared first unless Ctrl is
' held, so Ctrl extends an earlier grip selection.
#Region "Imports"

Imports ObjLib

#End Region

Namespace App
Partial Module EntityCommands

    Public HitId As Integer
    Public SecondaryCount As Integer
    Public TertiaryCount As Integer
    Public ViewCount As Integer
    Public LayerCount As Integer
    Public ColorIndex As Integer
    Public LineWeight As Integer
    Public PendingCount As Integer
    Public SelectedSolid As Solid3d
    Public EdgeIndex As Integer
    Private IsPickActive As Boolean
    Private CachedListId As Integer
    Private IsSnapEnabled As Boolean
    Public HitIndex As Integer
    Private ForceInclude As Boolean
    Public SelectionRect As RectangleF
    Public PickedEntities As New Collection
    Public HitHandles As New List(Of IntPtr)
    Public SelectedEdges As New List(Of SelectEdgeStr)
    Public NameIndex As New Dictionary(Of String, Integer)
    Public Entities As New List(Of Entity)
    Public EntitiesToDraw As New Collection
    Private FaceCount As Integer = 0
    Private PointCount As Integer = 0
    Private MaxPoints As Integer = 262144
    Public Blocks As New Collection
    Public Groups As New Collection
    Public SelectedHandles As New Collection
    Public Materials As New Collection
    ''' <summary>
    ''' Holds one element, index 0, and its single Collection slot starts as Nothing.
    ''' </summary>
    Public ViewStacks(0) As Collection
    Public Cameras As New Collection
    Public Dimensions As New Collection
    Public Hatches As New Collection
    Public Texts As New Collection
    ''' <summary>
    ''' Visual Basic array bounds are upper limits, so this holds 768 bytes, indexed 0 to 767.
    ''' </summary>
    Public Palette(767) As Byte
    Public PickViewport(3) As Integer
    ''' <summary>
    ''' Holds sixteen elements, indexed 0 to 15.
    ''' </summary>
    Public TransformMatrix(15) As Double
    Public InverseMatrix(15) As Double
    Public BestDistance As Double = 0
    Public PendingCount2 As Integer = 0
    Public MatrixHistory As New List(Of Double())
    Public CircleCandidates As New Collection
    Public PickPoints As New Collection
    Public Arcs As New Collection


    ''' <summary>
    ''' Fare konumuna yakın olan grip'leri seçer, her obje için en fazla bir grip seçilir
    ''' </summary>
    ''' <param name="x1">Orijinalde MouseX değeri, kullanılmıyor</param>
    ''' <param name="Y1">Orijinalde MouseY değeri, kullanılmıyor</param>
    ''' <param name="CtrlDown">Seçim yapmak için CTRL tuşuna basıldığını belirtir</param>
    ''' <param name="MousePt">Seçilen noktanın kaynağını verir</param>
    ''' <returns>Seçili grip varsa True veya yoksa False döndürür</returns>
    Public Function SelectGripsNear(ByVal X As Double, ByVal Y As Double, ByVal x1 As Integer, ByVal Y1 As Integer, ByVal CtrlDown As Boolean, ByRef MousePt As Vector, ByRef No As Integer) As Boolean

        CachedListId = 0
        RibbonSetup.MainForm.SonSeciliObj = Nothing
        RibbonSetup.MainForm.OnlineSeciliFace = -1
        RibbonSetup.MainForm.OnlineSeciliPtNo = -1
        RibbonSetup.MainForm.OnlineSeciliKenarNo1 = -1
        RibbonSetup.MainForm.OnlineSeciliKenarNo2 = -1


        If CtrlDown = False Then RibbonSetup.MainForm.SelectedGlListNo.Clear()

        Dim tpl As New ArrayList

        For i = 0 To RibbonSetup.MainForm.SecimGrips.Count - 1
            ' A grip counts as near when norm2 of its offset from the form's newMousePt is below
            ' RibbonSetup.CursorX. The X and Y arguments play no part in this test.
            If (RibbonSetup.MainForm.newMousePt - CType(RibbonSetup.MainForm.SecimGrips(i).p, Vector)).norm2 < RibbonSetup.CursorX Then

                ' This runs for every near grip, so after the loop MousePt holds the last near
                ' grip in list order, even one that is skipped below.
                MousePt = RibbonSetup.MainForm.SecimGrips(i).p

                ' tpl holds the entity references taken in this call, so only the first near grip
                ' of each entity is added. For example, if grips 2 and 5 of one entity are both
                ' near, only index 2 is added.
                If RibbonSetup.MainForm.SelectedGlListNo.Contains(i) = False And tpl.Contains(RibbonSetup.MainForm.SecimGrips(i).entRef) = False Then
                    RibbonSetup.MainForm.SelectedGlListNo.Add(i)
                    tpl.Add(RibbonSetup.MainForm.SecimGrips(i).entRef)
                End If

            End If
        Next
        tpl = Nothing

        ' This counts the whole list, so with CtrlDown True an earlier selection returns True even
        ' when no grip is near.
        If RibbonSetup.MainForm.SelectedGlListNo.Count > 0 Then
            Return True
        Else

            Return False
        End If

    End Function

End Module
End Namespace
