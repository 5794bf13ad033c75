' Wraps the main form's active page so callers can add lines, polylines, images and circles by
' coordinates. Each Add method takes a fresh ID from GetGlID and resolves the layer from the
' active page by the name held in CurrentLayer. Each also passes the same color value 256, the
' same line type entry and a weight of -1. CurrentLayer only accepts names the active page already
' has. RedrawAll runs the refresh on its own, so callers can add several shapes and redraw once.
Imports App
Imports App.Resources

Namespace AlnoRen

Public Class LayerDocument
    ''' <summary>
    ''' Captured once in the constructor; CurrentLayer and the Add methods read the active page's
    ''' collection again on each call instead of using this field.
    ''' </summary>
    Public Layers As Object
    Dim _currentlayer As String
    Public Sub New()
        Layers = RibbonSetup.MainForm.activePage.LayerCollection
        ' The default name is stored without the ContainsKey check that the setter applies.
        _currentlayer = StringTable.GetDefaultLayerName()
    End Sub
    Public Property CurrentLayer As String
        Get
            Return _currentlayer
        End Get
        Set(value As String)
            ' On an unknown name a message box is shown and the previous layer name stays in
            ' place.
            If RibbonSetup.MainForm.activePage.LayerCollection.ContainsKey(value) Then
                _currentlayer = value
            Else
                MsgBox(ObjLib.GeometryHelpers.GetStr(StringTable.GetString856()))
            End If

        End Set
    End Property
    Public Sub AddLine(StartPt As ObjLib.Vector, EndPt As ObjLib.Vector)
        Dim id As Integer = ObjLib.GeometryHelpers.GetGlID()
        Dim newLine As New ObjLib.Line(New ObjLib.Vector(StartPt.X, StartPt.Y, StartPt.Z), New ObjLib.Vector(EndPt.X, EndPt.Y, EndPt.Z), 1, id, RibbonSetup.MainForm.activePage.LayerCollection(_currentlayer), New ObjLib.AciColor(256), RibbonSetup.MainForm.LineTypesCollection(StringTable.GetString855()), -1)
    End Sub
    Public Sub AddPolyLine(Points() As ObjLib.Vector, closed As Boolean)
        ' An empty Points array gives an upper bound of -1, so PV is empty and the loop below is
        ' skipped.
        Dim PV(Points.Length - 1) As ObjLib.PolylineVertex
        Dim id As Integer
        For p = 0 To Points.Length - 1
            PV(p).Location = New ObjLib.Vector(Points(p).X, Points(p).Y, Points(p).Z)
            ' Bulge 0 keeps every segment of the polyline straight.
            PV(p).Bulge = 0
        Next
        id = ObjLib.GeometryHelpers.GetGlID()
        Dim newPolyLine As New ObjLib.PolyLineObj(3, id, PV, closed, RibbonSetup.MainForm.activePage.LayerCollection(_currentlayer), New ObjLib.AciColor(256), False, RibbonSetup.MainForm.LineTypesCollection(StringTable.GetString855()), -1)
    End Sub
    Public Sub AddImage(Points() As ObjLib.Vector, FilenameOnly As String, ST As System.IO.Stream)

        Dim tt As New ObjLib.InstalledImageStructure
        tt.imageName = FilenameOnly
        ' Images are cached by file name. The stream is decoded, flipped and uploaded only the
        ' first time a name appears; later calls with the same name leave ST unread and reuse the
        ' stored texture.
        If Not RibbonSetup.MainForm.InstalledImages.Contains(tt.imageName) Then
            Dim bpFalan As New Bitmap(ST)

            ' Rotate180FlipX amounts to a vertical flip, reversing row order before the bitmap
            ' goes to the texture upload.
            bpFalan.RotateFlip(RotateFlipType.Rotate180FlipX)
            tt.image = bpFalan
            tt.ID = ObjLib.GeometryHelpers.GetTextureID()
            RibbonSetup.MainForm.InstalledImages.Add(tt, tt.imageName)
            ClipboardActions.UploadBitmapTexture(bpFalan, tt.ID)
            bpFalan = Nothing
            tt = New ObjLib.InstalledImageStructure

        End If

        '' VektörDizisine çevir
        Dim VKTDizi(Points.Length - 1) As ObjLib.Vector
        For p = 0 To Points.Length - 1
            VKTDizi(p) = New ObjLib.Vector(Points(p).X, Points(p).Y, Points(p).Z)
        Next

        ' Texture corners pair with Points by index, so Points(0) shows the image corner at (0,0)
        ' and Points(2) the corner at (1,1). The point list should name four corners in that order
        ' around the quad.
        Dim texCoordsVektör(3) As ObjLib.Vector
        texCoordsVektör(0) = New ObjLib.Vector(0.0#, 0.0, 0.0)
        texCoordsVektör(1) = New ObjLib.Vector(1.0, 0.0, 0.0)
        texCoordsVektör(2) = New ObjLib.Vector(1.0, 1.0, 0.0)
        texCoordsVektör(3) = New ObjLib.Vector(0.0, 1.0, 0.0)

        Dim id As Integer = ObjLib.GeometryHelpers.GetGlID()
        Dim newImage As New ObjLib.Images(CType(id, Long), New ObjLib.Vector(0, 0, 0), VKTDizi, texCoordsVektör, RibbonSetup.MainForm.activePage.LayerCollection(_currentlayer), 1, FilenameOnly, New ObjLib.AciColor(256), RibbonSetup.MainForm.LineTypesCollection(StringTable.GetString855()), -1)

    End Sub
    Public Sub AddCircle(Center As ObjLib.Vector, Radius As Double)
        Dim id As Integer = ObjLib.GeometryHelpers.GetGlID()
        Dim newCircle As New ObjLib.Circle(4, id, New ObjLib.Vector(Center.X, Center.Y, Center.Z), Radius, RibbonSetup.MainForm.activePage.LayerCollection(_currentlayer), New ObjLib.AciColor(256), RibbonSetup.MainForm.LineTypesCollection(StringTable.GetString855()), -1)
    End Sub
    ''' <summary>
    ''' This is the same three-step refresh that CreateSHPcurve runs at its end.
    ''' </summary>
    Public Sub RedrawAll()
        RibbonSetup.MainForm.CizimListUpdate(0)
        RibbonSetup.MainForm.glControlPaint()
        RibbonSetup.MainForm.savebackgroundimage()
    End Sub
End Class
End Namespace
