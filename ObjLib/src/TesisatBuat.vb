' Places a named block from the active document's block collection at an origin and draws it with
' OpenGL under translation, scaling and rotation. The constructor sets entity type 503, looks up
' the block and allocates a single grip. BBoxupdate merges the member boxes with rotated far
' corners and then offsets the result by the origin. Drawing goes through Move(0,0,0), which
' applies the transforms and has each block member draw itself under the current matrix. Block
' members and symbol-path entries are stored as GCHandle pointers and turned back into entities
' wherever they are read.
Imports Tao.OpenGl

Public Class TesisatBuat
    Inherits BlockInsert

    Public _power As Double
    ''' <summary>
    ''' Backing field for Enerjili; when it and ColorDrawing are both False, drawing forces white
    ''' lines of width 3.
    ''' </summary>
    Public _enerjili As Boolean
    ''' <summary>
    ''' Holds GCHandle pointers stored as numbers; semby turns each back into an entity through CLng
    ''' and IntPtr.
    ''' </summary>
    Public SembolYolu As New ArrayList

    ''' <summary>
    ''' Sets no fields, so blok1 and GripPoints must be assigned before BBoxupdate or Move run,
    ''' since both read blok1 and BBoxupdate writes GripPoints(0).
    ''' </summary>
    Sub New()


    End Sub

    Sub New(ByVal Origin1 As Vector, ByVal Tp As Integer, ByVal BlockName1 As String, _
          ByVal ID As Integer, ByVal LayerName As Layers, _
          ByVal colors As AciColor, ByVal CizgiTip As CizgiTipi, ByVal lineweight1 As LineWeight)

        ' TypeAlt keeps the caller's subtype, which getSymbolName later reads.
        Type = 503
        TypeAlt = Tp
        Me.ID = ID
        _Layer = LayerName
        _Color = colors
        MyLineType = CizgiTip
        _LineTypeScale = 1
        _LineWeight = lineweight1
        Origin = Origin1

        ' Unit scale; Draw and Move use Scale only when fixscale is zero.
        Scale = New Vector(1, 1, 1)
        BlockName = BlockName1
        ' CType throws if the entry found under BlockName is not a Block.
        blok1 = CType(ActiveDoc1.BlokCollection(BlockName), Block)
        Select Case TypeAlt
            Case 0
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
            Case 6
            Case 7
        End Select

        ' One grip only, the insertion point, which BBoxupdate sets to Origin.
        ReDim GripPoints(0)

        BBGuncelle(Me)

    End Sub
    Public Overrides Sub BBoxupdate()

        Dim maxx1, maxy1, x1 As Double
        Dim x3, y3 As Double
        Dim P As Vector
        Dim P111, P222, P333 As Vector


        P = New Vector
        Dim diger As Vector
        ' Bulunacak:
        diger = New Vector
        'diger elemana baslangic degeri ataniyor
        diger.X = 100000000000
        diger.Y = 100000000000

        P.X = -100000000000
        P.Y = -100000000000
        Dim Obj As Entity

        For Each Eleman As Object In blok1.Objects
            ' Each stored item is an IntPtr from a GCHandle; FromIntPtr restores the handle and
            ' Target gives the entity.
            Dim TempHan As System.Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.FromIntPtr(CType(Eleman, IntPtr))
            Obj = CType(TempHan.Target, Entity)
            ' blok'un içindeki objemizin boundigbox u bulunur.
            If Obj.BOundingBox.X < diger.X Then
                diger.X = Obj.BOundingBox.X
            End If
            If Obj.BOundingBox.Y < diger.Y Then
                diger.Y = Obj.BOundingBox.Y
            End If
            If Obj.BOundingBox.X + Obj.BOundingBox.Width > P.X Then
                P.X = Obj.BOundingBox.X + Obj.BOundingBox.Width
            End If
            If Obj.BOundingBox.Y + Obj.BOundingBox.Height > P.Y Then
                P.Y = Obj.BOundingBox.Y + Obj.BOundingBox.Height
            End If
        Next

        ' Objenin dondurulmus kose noktalari da kutuya katiliyor.
        x1 = Angle.Z * Math.PI / 180
        maxx1 = P.X
        maxy1 = P.Y
        ' The far corners of the local box are rotated about Z in local coordinates. At 90°, the
        ' corner (2,0) becomes (0,2).
        P111 = Functions.RotatebyZ(New Vector(maxx1, 0, 0), New Vector(0, 0, 1), x1)
        P222 = Functions.RotatebyZ(New Vector(maxx1, maxy1, 0), New Vector(0, 0, 1), x1)
        P333 = Functions.RotatebyZ(New Vector(0, maxy1, 0), New Vector(0, 0, 1), x1)
        ' The member extents stay in the union beside the rotated corners. For members spanning
        ' (0,0) to (2,1) at 90°, the corners become (0,2), (-1,2) and (-1,0), giving a box from
        ' (-1,0) to (2,2).
        If diger.X > P111.X Then
            diger.X = P111.X
        End If
        If diger.Y > P111.Y Then
            diger.Y = P111.Y
        End If
        If diger.X > P222.X Then
            diger.X = P222.X
        End If
        If diger.Y > P222.Y Then
            diger.Y = P222.Y
        End If
        If diger.X > P333.X Then
            diger.X = P333.X
        End If
        If diger.Y > P333.Y Then
            diger.Y = P333.Y
        End If
        If P.X < P111.X Then
            P.X = P111.X
        End If
        If P.Y < P111.Y Then
            P.Y = P111.Y
        End If
        If P.X < P222.X Then
            P.X = P222.X
        End If
        If P.Y < P222.Y Then
            P.Y = P222.Y
        End If
        If P.X < P333.X Then
            P.X = P333.X
        End If
        If P.Y < P333.Y Then
            P.Y = P333.Y
        End If
        ' ------------

        x3 = Math.Abs(diger.X - P.X)
        y3 = Math.Abs(diger.Y - P.Y)

        ' A flat or point-sized box, e.g. width 0, is given 0.01 so later hit tests and zooms
        ' still see a size.
        If x3 < 0.001 Then x3 = 0.01
        If y3 < 0.001 Then y3 = 0.01

        ' The box is computed in local coordinates and moved into world space here, stored as
        ' Single.
        BOundingBox.X = CSng(diger.X + Origin.X)
        BOundingBox.Y = CSng(diger.Y + Origin.Y)
        BOundingBox.Width = CSng(x3) ' ölçü degil;
        BOundingBox.Height = CSng(y3)
        GripPoints(0) = Origin

        Select Case TypeAlt
            Case 0
            Case 1
            Case 2
        End Select


        BBTanimla(Me)

    End Sub
    Public Overrides Sub Draw()

        'matrix push
        Gl.glPushMatrix()
        Gl.glTranslated(Origin.X, Origin.Y, Origin.Z)

        ' Dividing by the viewport's X scale keeps on-screen size fixed while zooming: fixscale 1
        ' at ScaleFactor.X 4 gives 0.25 on all three axes.
        If fixscale <> 0 Then
            ' Bu kisim text objelerinin ekranda gorunurlugunu devam ettirmek icin
            ' Burasi onemli; cunku Pencere sekli cok uzadığı zaman X Y olanlar aynı Scale olmaz
            Gl.glScalef(CSng(fixscale / ActiveDoc1.activePage.activeViewPort.ScaleFactor.X), _
                        CSng(fixscale / ActiveDoc1.activePage.activeViewPort.ScaleFactor.X), _
                        CSng(fixscale / ActiveDoc1.activePage.activeViewPort.ScaleFactor.X))
        Else
            Gl.glScalef(Scale.X, Scale.Y, Scale.Z)
        End If
        If ColorDrawing = False AndAlso Enerjili = False Then
            Gl.glLineWidth(3)
            Gl.glColor3f(1, 1, 1)
        End If

        'rotate it
        If Angle.Z <> 0 Then
            Gl.glRotated(Angle.Z, 0, 0, 1)
        End If

        ' Pattern &HAAAA alternates on and off bits; factor 3 stretches each bit to 3 pixels. It
        ' stays on through the Move call below and is turned off after it.
        If Selected = True Then
            Gl.glEnable(Gl.GL_LINE_STIPPLE)
            Gl.glLineStipple(3, CUShort(&HAAAA))
        End If


        'matrix pop
        Gl.glPopMatrix()
        ' A zero offset leaves Origin where it is and draws the block members.
        Move(0, 0, 0)

        Gl.glDisable(Gl.GL_LINE_STIPPLE)


    End Sub
    ''' <summary>
    ''' The saved Origin is written back at the end, so the offset shows only in what is drawn and
    ''' Origin is unchanged after the call.
    ''' </summary>
    Public Overrides Sub Move(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        Dim diger As Vector
        diger = New Vector(Origin.X, Origin.Y, Origin.Z)
        Origin.X = Origin.X + dx
        Origin.Y = Origin.Y + dy
        Origin.Z = Origin.Z + dz


        'push matrix
        Gl.glPushMatrix()
        'translate
        Gl.glTranslated(Origin.X, Origin.Y, Origin.Z)

        If fixscale <> 0 Then
            ' Bu kisim text objelerinin ekranda gorunurlugunu devam ettirmek icin
            ' Burasi onemli; cunku Pencere sekli cok uzadığı zaman X Y olanlar aynı Scale olmaz
            Gl.glScalef(CSng(fixscale / ActiveDoc1.activePage.activeViewPort.ScaleFactor.X), _
                        CSng(fixscale / ActiveDoc1.activePage.activeViewPort.ScaleFactor.X), _
                        CSng(fixscale / ActiveDoc1.activePage.activeViewPort.ScaleFactor.X))
        Else
            Gl.glScalef(Scale.X, Scale.Y, Scale.Z)
        End If

        'rotate it
        Gl.glRotated(Angle.X, 1, 0, 0)
        Gl.glRotated(Angle.Y, 0, 1, 0)
        Gl.glRotated(Angle.Z, 0, 0, 1)
        If ColorDrawing = False AndAlso Enerjili = False Then
            Gl.glLineWidth(3)
            Gl.glColor3f(1, 1, 1)
        End If

        ' Each member is drawn between its own push and pop so its transforms do not reach the
        ' next member.
        For Each Eleman As Object In blok1.Objects
            Dim TempHan As System.Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.FromIntPtr(CType(Eleman, IntPtr))
            Dim Obj As Entity = CType(TempHan.Target, Entity)
            Gl.glPushMatrix()

            ' Polylines (type 3) and arcs (type 44) have _Filled cleared while they draw, so only
            ' their outline is drawn; the flag is put back afterwards.
            Select Case Obj.Type
                Case 3
                    Dim plan As PolyLineObj
                    plan = CType(Obj, PolyLineObj)
                    If plan._Filled = True Then
                        plan._Filled = False
                        plan.Move(0, 0, 0)
                        plan._Filled = True
                    Else
                        plan.Move(0, 0, 0)
                    End If
                Case 44
                    Dim plan As Arc
                    plan = CType(Obj, Arc)
                    If plan._Filled = True Then
                        plan._Filled = False
                        plan.Move(0, 0, 0)
                        plan._Filled = True
                    Else
                        plan.Move(0, 0, 0)
                    End If

                Case Else
                    Obj.Move(0, 0, 0)
            End Select

            Gl.glPopMatrix()
        Next

        'pop matrix
        Gl.glPopMatrix()
        ' Move her defasında objenin Origin'i ve Gripleri degisiyor; bu sorunu bir aflatalım;
        Origin = diger

    End Sub

    ''' <summary>
    ''' TypeAlt 0 gives an empty name and every other value gives STipiBasligi.
    ''' </summary>
    Public Function getSymbolName() As String

        Select Case TypeAlt
            Case 0
                getSymbolName = ""
            Case 1
                getSymbolName = STipiBasligi
            Case 2
                getSymbolName = STipiBasligi
            Case Else
                getSymbolName = STipiBasligi
        End Select

    End Function
    ' Overrides özelliği; bu nesneye ozel bir Clone Cagırımını zorlar;
    Public Overrides Sub Clone(ByRef Obj As Entity)

        ' MemberwiseClone copies reference fields as shared references, so the clone uses the same
        ' SembolYolu list; the grip array is rebuilt so the two objects do not share it.
        Obj = CType(MemberwiseClone(), TesisatBuat)
        Obj.GripPoints = New Vector(GripPoints.Count - 1) {}
        For Sayac As Integer = 0 To (GripPoints.Count - 1)
            Obj.GripPoints(Sayac) = GripPoints(Sayac)
        Next Sayac

    End Sub
    ''' <summary>
    ''' ReadOnly only affects the property grid; code can still set the value.
    ''' </summary>
    <System.ComponentModel.DisplayName("Enerjili")> _
  <System.ComponentModel.Category("Other")> <System.ComponentModel.DefaultValue("")> _
    <System.ComponentModel.ReadOnly(True)> Public Property Enerjili As Boolean
        Get
            Enerjili = _enerjili
        End Get
        Set(value As Boolean)
            _enerjili = value
        End Set
    End Property

    ''' <summary>
    ''' Builds STipiSembolYolu followed by the separator and each referenced entity's ID, e.g. path
    ''' "P", separator "/" and IDs 5 and 7 give "P/5/7". The setter ignores its value.
    ''' </summary>
    <System.ComponentModel.DisplayName("Sembol Yolu")> _
   <System.ComponentModel.Category("Other")> <System.ComponentModel.DefaultValue("")> _
    <System.ComponentModel.ReadOnly(True)> Public Property semby As String
        Get
            semby = STipiSembolYolu
            For i As Integer = 0 To SembolYolu.Count - 1
                Dim TempHan As System.Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.FromIntPtr(New IntPtr(CLng(SembolYolu(i))))
                Dim TempObj As Entity = CType(TempHan.Target, Entity)
                semby = semby & STipiAyiraci & CStr(TempObj.ID)
            Next
        End Get
        Set(value As String)

        End Set
    End Property

End Class
