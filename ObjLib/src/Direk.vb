' Holds pole data on top of a Line entity. The full constructor copies the type name, DirekBoyu,
' the other numeric settings and the linked polygon number into fields. It then sets the start and
' end points, tags the entity as EntityType.IlkDirek, runs regen and passes itself to
' Global.A.H.a. Every override except GetList has an empty body, so moving, mirroring, rotating,
' drawing, printing or grip edits leave a pole unchanged. Only DirekTipi and PolygonNo are exposed
' as properties, and their attributes shape how a property grid lists them.
Imports System.ComponentModel

Public Class Direk
    Inherits Line

#Region "Değişkenler"
    Private _DirekTipi As String
    Private _TemelDerinligi As Double
    Private _TraversTipi As Integer
    Private _TraversFarki As Double
    Private _BagliPoligon As Integer
    ''' <summary>
    ''' Set only from the ID argument of the full constructor; the parameterless constructor leaves
    ''' it at 0.
    ''' </summary>
    Public mID As Integer
    Public DirekBoyu As Double
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Leaves every field at its default of Nothing or 0, does not set the entity type, and does
    ''' not pass the object to Global.A.H.a.
    ''' </summary>
    Public Sub New()


    End Sub
    Public Sub New(ByVal ID As Integer, startPt As Vector, endpt As Vector, ByVal DirekTipi As String, ByVal DirekBoyu As Double, ByVal TemelDerinligi As Double, ByVal TraversTipi As Integer, ByVal TraversFarki As Double, ByVal BagliPoligon As Integer)
        _DirekTipi = DirekTipi
        Me.DirekBoyu = DirekBoyu
        _TemelDerinligi = TemelDerinligi
        _TraversTipi = TraversTipi
        _TraversFarki = TraversFarki
        _BagliPoligon = BagliPoligon

        mID = ID
        ' The points are assigned after the pole fields and before regen, so regen and
        ' Global.A.H.a see a fully populated object; regen has an empty body in this class.
        Me.StartPt = startPt
        Me.EndPt = endpt
        Me.Type = EntityType.IlkDirek
        regen()

        Global.A.H.a(Me)
    End Sub
#End Region


#Region "Özellikler"


    ''' <summary>
    ''' DefaultValue only tells a property grid which value counts as unchanged and what Reset
    ''' restores; it does not initialize _DirekTipi, which stays Nothing until something sets it.
    ''' </summary>
    <DisplayName("Direk Tipi"), Category("Direk Özellikleri"), DefaultValue("1.0"), [ReadOnly](False)> Public Property DirekTipi() As String
        Get
            Return _DirekTipi
        End Get
        Set(ByVal value As String)
            _DirekTipi = value
        End Set
    End Property


    ''' <summary>
    ''' [ReadOnly](True) blocks editing in a property grid only; code can still assign through the
    ''' setter.
    ''' </summary>
    <DisplayName("Poligon No"), Category("General"), DefaultValue("1.0"), [ReadOnly](True)>
    Public Property PolygonNo() As Integer
        Get
            Return _BagliPoligon
        End Get
        Set(value As Integer)
            _BagliPoligon = value
        End Set
    End Property


#End Region

#Region "Public Methods"

    ''' <summary>
    ''' These overrides never call MyBase, so none of the Line base class code for moving, mirroring
    ''' or rotating runs for a pole.
    ''' </summary>
    Public Overrides Sub Move(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
    End Sub
    Public Overrides Sub MoveEnd(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
    End Sub
    Public Overrides Sub Mirror(ByVal p1 As ObjLib.Vector, ByVal p2 As ObjLib.Vector)

    End Sub
    Public Overrides Sub MirrorEnd(ByVal p1 As ObjLib.Vector, ByVal p2 As ObjLib.Vector)
    End Sub
    Public Overrides Sub Rotate(ByVal p1 As ObjLib.Vector, ByVal EksenPt2 As ObjLib.Vector, ByVal Aci As Double)

    End Sub
    Public Overrides Sub RotateEnd(ByVal p1 As ObjLib.Vector, ByVal EksenPt2 As ObjLib.Vector, ByVal Aci As Double)
    End Sub
    Public Overrides Sub ScaleEnd(ByVal p1 As Vector, ByVal sFactor As Vector)

    End Sub


    Public Overrides Sub Draw()
    End Sub
    Public Overrides Sub Clone(ByRef Obj As ObjLib.Entity)

    End Sub
    Public Overrides Sub GetProperties(ByRef Prop As System.Collections.ArrayList)

    End Sub
    Public Overrides Sub SetProperties(ByVal Prop As System.Collections.ArrayList)

    End Sub
    Public Overrides Sub Print(ByVal Gr As System.Drawing.Graphics, ByVal pen1 As System.Drawing.Pen, ByVal Panpt As ObjLib.Vector, ByVal scale1 As ObjLib.Vector)

    End Sub
    Public Overrides Sub LineWeightUpdate()

    End Sub
    Public Overrides Sub BBoxupdate()

    End Sub
    Public Overrides Sub EkrandaCizim(ByVal PolyPoints() As ObjLib.PolylineVertex, ByVal newMousePt As ObjLib.Vector)

    End Sub

    Public Overrides Sub regen()
    End Sub
    Public Overrides Sub drawalt()

    End Sub

    Public Overrides Sub MoveGrip(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)
    End Sub

    Public Overrides Sub MoveGripEnd(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)
    End Sub

    ''' <summary>
    ''' Returns the shared constant ada.adp.BF, the same value Enhsablon.GetList returns, and not
    ''' anything built from this pole's fields.
    ''' </summary>
    Public Overrides Function GetList() As String
        Return ada.adp.BF
    End Function


#End Region


End Class
