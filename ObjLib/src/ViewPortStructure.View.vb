Imports Tao.OpenGl

''' <summary>Members of ViewPortStructure (GenelTanimlamlar.vb) that the App uses.</summary>
Partial Public Class ViewPortStructure
    ''' <summary>Reached late-bound by the App (MainForm.OnOpenFilesClick).</summary>
    Public Zbhstartoffset As Double
    ''' <summary>The drawing area the viewport shows, in drawing units (Form1.ScreenRectHesapla).</summary>
    Public ScreenRect As RectangleF
    ''' <summary>The offset taken off a loaded drawing's coordinates (ZoomHelper); shown added back to the cursor position.</summary>
    Public VirtualPan As Vector
    ''' <summary>Map coordinates are in force (the map's scale and pan drive the view).</summary>
    Public mapkoordinatgecerli As Boolean
    ''' <summary>A map is drawn under the drawing.</summary>
    Public MapObjVar As Boolean
    Public KoordinatStyle As CoordType
    ''' <summary>The coordinate display is switched off.</summary>
    Public KoordinatStyleOFF As Boolean
    ''' <summary>Latitude (X) and longitude (Y) of the map point last picked.</summary>
    Public coordlatlon As Vector
    Public MatTexture As Integer
    Public TexturedMode As Boolean

    ''' <summary>The drawing point under window point (x, y) at depth z (0 near, 1 far), through the current GL matrices; y counts down from the top.</summary>
    Public Function DrawingPoint(ByVal x As Double, ByVal y As Double, ByVal z As Double) As Vector
        Dim vp(3) As Integer, mv(15) As Double, pj(15) As Double, wx, wy, wz As Double
        Gl.glGetIntegerv(Gl.GL_VIEWPORT, vp)
        Gl.glGetDoublev(Gl.GL_MODELVIEW_MATRIX, mv)
        Gl.glGetDoublev(Gl.GL_PROJECTION_MATRIX, pj)
        Glu.gluUnProject(x, vp(3) - y, z, mv, pj, vp, wx, wy, wz)
        Return New Vector(wx, wy, wz)
    End Function
End Class
