' Models an overhead conductor span as a drawable entity. The constructor loads the conductor's
' physical constants by name, then regen turns them into a parabola coefficient that drawalt
' renders with OpenGL around Origin. regen passes the region's reference load, temperature and
' modulus from Get_Param into Get_Tn and Tn, which solve a cubic for tension at a target
' temperature and load. It then applies the sag formula p·a²/(8T) once for bare weight and once
' with ice. The helpers for load per metre, sag, span from clearance and per-region temperature
' all read the same cable fields.
Imports Tao.OpenGl

Public Class Enhsablon
    Inherits Entity

#Region "Değişkenler"
    ''' <summary>
    ''' Translation applied before drawing; Move shifts it only for the preview, while MoveEnd keeps
    ''' the shift.
    ''' </summary>
    Public Origin As Vector
    ''' <summary>
    ''' After regen this holds the ice-load parameters from its second Get_Param call.
    ''' </summary>
    Public MyParam As Tn_Param
    Public Name As String
    Public D As Double 'iletken çapı (mm)
    Public S As Double 'iletken kesiti (mm2)
    Public P0 As Double 'iletken birim ağırlığı (dan/m)
    Public NK As Integer 'kopma yükü (dan)
    Public k As Double 'ısıl uzama katsayısı (1/°C)
    Public IEi As Double 'initial =baslangic Modülü
    Public IEs As Double 'stabil esneklik modülü
    Public Wi As Double '1 m lik iletkenin buz ağırlığı ((dan / m)/m) (diger rüzgar iletken duvarları tarafından taşınacağından buz ağ. için alınır.)
    Public tmax As Double 'kopma gerilmesi Tmax = NK / S
    Public ZM As Integer 'tasima katsayısıer
    ''' <summary>
    ''' Five entries, one per 0-based region (bolgeno − 1), which Get_Pn modes 4 and 5 add to P0.
    ''' Each value KabloYukle stores equals the Get_Pn2 factor times √D, for example 0.2·√7.14 ≈
    ''' 0.5344.
    ''' </summary>
    Public Pbuz(4) As Double  '0,5,10,15,20 mm buz uygulamasinda kablolarin buz nedeniyle maruz kalacağı ilave kuvvetlerdir. (Dan/m) (1,2,3,4 bölgeleri için)
    ''' <summary>
    ''' Read by Get_Pn modes 1 to 3 at index mode − 1. Each stored value equals √(P0² + (f·Wi)²)
    ''' with f = 1, 0.7 and 0.42 as in Get_Pn2, for example √(0.108² + 0.377²) ≈ 0.392.
    ''' </summary>
    Public Pruz(2) As Double '42, 70, 100 km/saat rüzgar hızında kabloların rüzgardan aldığı yatay kuvvetlerdir. (Dan/m)
    ''' <summary>
    ''' Coefficient c of y = c·t² in drawing units, computed by regen from the ice-loaded sag;
    ''' drawalt and BBoxupdate both read it, and MinParabol is built the same way from the
    ''' bare-weight sag.
    ''' </summary>
    Public MaxParabol As Double
    Public MinParabol As Double
    ''' <summary>
    ''' Applied by regen after span and sag are multiplied by 1000; the constructor overwrites both
    ''' defaults.
    ''' </summary>
    Public YatayOlcek As Double = 0.0005
    Public DikeyOlcek As Double = 0.0025
    ''' <summary>
    ''' One-based region; regen subtracts 1 to match the 0-based Bolge constants and Pbuz indexes,
    ''' and a_ort is the span that regen feeds to Get_Tn and to the sag formula.
    ''' </summary>
    Public bolgeno As Integer
    Public a_ort As Double

#End Region

#Region "Constructors"
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Order matters: style fields first, then the scales, region and span that regen reads, then
    ''' KabloYukle to fill the cable constants, then regen, and only then Global.A.H.a. The line
    ''' type scale comes from Class1.ActiveDoc1.activePage, so an active page must exist.
    ''' </summary>
    Public Sub New(ByVal ID As Integer, Origin As Vector, LayerName As Layers, ByVal colors As AciColor, lineweight1 As LineWeight, ByVal iletkenadi As String, ByVal Bolgeno1 As Integer, ByVal a_ort1 As Double, ByVal yatayolcek1 As Double, ByVal dikeyolcek1 As Double)

        Me.Type = EntityType.catenary
        Me.ID = ID
        Me._Layer = LayerName
        Me._Color = colors
        Me._LineTypeScale = Class1.ActiveDoc1.activePage.ActiveLineTypeScale
        Me._LineWeight = lineweight1
        YatayOlcek = yatayolcek1
        DikeyOlcek = dikeyolcek1
        bolgeno = Bolgeno1
        a_ort = a_ort1
        Me.Origin = Origin
        Me.KabloYukle(iletkenadi, Me)
        regen()
        Global.A.H.a(Me)
    End Sub
#End Region

#Region "Öncelikli metodlar"

    ''' <summary>
    ''' Preview only: Origin is shifted, drawn and shifted back, so repeated calls during a drag
    ''' never accumulate; dz is ignored here and in MoveEnd.
    ''' </summary>
    Public Overrides Sub Move(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        Origin.X += dx
        Origin.Y += dy
        drawalt()
        Origin.X -= dx
        Origin.Y -= dy
    End Sub

    ''' <summary>
    ''' Commits the offset that Move only previewed.
    ''' </summary>
    Public Overrides Sub MoveEnd(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        Origin.X += dx
        Origin.Y += dy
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
        drawalt()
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

    ''' <summary>
    ''' A negative MaxParabol makes h negative, so the box starts h below Origin.Y and Height takes
    ''' |h|; the width matches drawalt's t range.
    ''' </summary>
    Public Overrides Sub BBoxupdate()
        ' Box around the drawn curve: x from -300 to 300 and y from 0 to MaxParabol·300² about Origin.
        Dim h As Double = MaxParabol * 300 ^ 2
        BOundingBox.X = Origin.X - 300
        BOundingBox.Y = Origin.Y + Math.Min(0, h)
        BOundingBox.Width = 600
        BOundingBox.Height = Math.Abs(h)
    End Sub

    Public Overrides Sub EkrandaCizim(ByVal PolyPoints() As ObjLib.PolylineVertex, ByVal newMousePt As ObjLib.Vector)

    End Sub

    Public Overrides Sub regen()
        ' For bolgeno 1 to 5 this reaches Get_Param cases 0 to 4; any other value leaves P1, T1
        ' and Pn at zero. Pn_Mode 0 means bare weight and E_Mode 0 the stable modulus.
        MyParam = Get_Param(Me, bolgeno - 1, 0, 0) 'bolge 1-4 arasi, 0=bos param, 1= initial E
        ' Tension at -15 under bare weight, after which MinU = P0·a_ort²/(8·a) is the sag.
        Dim a As Double = Get_Tn(Me, MyParam, -15, a_ort)
        Dim P1 As Double = MyParam.Pn
        Dim MinU As Double = P1 * a_ort ^ 2 / (8 * a)

        ' The same steps with Pn_Mode 4, ice added to bare weight, at -5, giving MaxU.
        MyParam = Get_Param(Me, bolgeno - 1, 4, 0)
        a = Get_Tn(Me, MyParam, -5, a_ort)
        Dim P2 As Double = MyParam.Pn
        Dim MaxU As Double = P2 * a_ort ^ 2 / (8 * a)
        ' Half the span in drawing units is a_ort·1000/2·YatayOlcek, and the coefficient makes the
        ' curve drop by the scaled sag at that distance. Example: a_ort 100 and YatayOlcek 0.0005
        ' give 25; MaxU 2 and DikeyOlcek 0.0025 give 5, so MaxParabol = 5/625 = 0.008.
        MaxParabol = MaxU * DikeyOlcek * 1000 / ((a_ort * 1000 / 2 * YatayOlcek) ^ 2)
        MinParabol = MinU * DikeyOlcek * 1000 / ((a_ort * 1000 / 2 * YatayOlcek) ^ 2)
    End Sub

    Public Overrides Sub drawalt()
        ' Push and pop keep the Origin translation out of later drawing; the strip has 601
        ' vertices for t from -300 to 300, each at height MaxParabol·t², passed as single
        ' precision.
        Gl.glPushMatrix()
        Gl.glTranslated(Origin.X, Origin.Y, Origin.Z)

        Gl.glBegin(Gl.GL_LINE_STRIP)
        Dim t As Integer = -300

        While t <= 300
            Dim a As Double = MaxParabol * (t ^ 2)
            Gl.glVertex3f(t, a, 0)
            t += 1

        End While

        Gl.glEnd()
        Gl.glPopMatrix()
    End Sub

    Public Overrides Sub MoveGrip(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)

    End Sub

    Public Overrides Sub MoveGripEnd(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)
    End Sub

    Public Overrides Function GetList() As String
        Return ada.adp.BF
    End Function


#End Region


#Region "Private Methodlar"

    ''' <summary>
    ''' Fills the conductor constants by matching iletkenAdi against the ada.adp name constants; the
    ''' constructor passes Me, so the entity fills itself. A name matching no case leaves every
    ''' constant and array entry at zero, and regen then works with those zeros.
    ''' </summary>
    Private Sub KabloYukle(ByVal iletkenAdi As String, ByRef kablo As Enhsablon)
        Dim a2 As Enhsablon = kablo
        Select Case iletkenAdi
            Case ada.adp.aBU
                a2.Name = ada.adp.aBU
                a2.D = 7.14 'iletken çapı (mm)
                a2.S = 31.14 'iletken kesiti (mm2)
                a2.IEi = 6500 'initial =baslangic Modülü
                a2.IEs = 8000 'stabil esneklik modülü
                a2.k = 0.0000192 'ısıl uzama katsayısı (1/°C)
                a2.NK = 1023 'kopma yükü (dan)
                a2.P0 = 0.108 'iletken birim ağırlığı (dan/m)
                a2.tmax = 342.54 'kopma gerilmesi Tmax = NK / S
                a2.ZM = 11 'tasima katsayısıer
                a2.Wi = 0.377 'buz ağırlığı ((dan / m)/m) 'guncellenen yercekimi ivmesine gore
                a2.Pbuz(0) = 0
                a2.Pbuz(1) = 0.5344
                a2.Pbuz(2) = 0.8016
                a2.Pbuz(3) = 1.3360
                a2.Pbuz(4) = 3.2065


                a2.Pruz(0) = 0.392
                a2.Pruz(1) = 0.285
                a2.Pruz(2) = 0.192

            Case ada.adp.aBu_2
                a2.Name = ada.adp.aBu_2
                a2.D = 10.11 'iletken çapı (mm)
                a2.S = 62.38 'iletken kesiti (mm2)
                a2.IEi = 6500 'initial =baslangic Modülü
                a2.IEs = 8000 'stabil esneklik modülü
                a2.k = 0.0000191 'ısıl uzama katsayısı (1/°C)
                a2.NK = 1940 'kopma yükü (dan)
                a2.P0 = 0.2159 'iletken birim ağırlığı (dan/m)

                a2.tmax = 686.18 'kopma gerilmesi Tmax = NK / S
                a2.ZM = 11 'tasima katsayısıer
                a2.Wi = 0.643 'buz ağırlığı ((dan / m)/m) 'guncellenen yercekimi ivmesine gore
                a2.Pbuz(0) = 0
                a2.Pbuz(1) = 0.6359
                a2.Pbuz(2) = 0.9539
                a2.Pbuz(3) = 1.5898
                a2.Pbuz(4) = 3.8155

                a2.Pruz(0) = 0.67832
                a2.Pruz(1) = 0.4992
                a2.Pruz(2) = 0.3458

            Case ada.adp.aBV
                a2.Name = ada.adp.aBV
                a2.D = 12.75 'iletken çapı (mm)
                a2.S = 99.23 'iletken kesiti (mm2)
                a2.IEi = 6500 'initial =baslangic Modülü
                a2.IEs = 8000 'stabil esneklik modülü
                a2.k = 0.0000191 'ısıl uzama katsayısı (1/°C)
                a2.NK = 3030 'kopma yükü (dan)
                a2.P0 = 0.3429 'iletken birim ağırlığı (dan/m)

                a2.tmax = 1091.53 'kopma gerilmesi Tmax = NK / S
                a2.ZM = 11 'tasima katsayısıer
                a2.Wi = 0.7433 'buz ağırlığı ((dan / m)/m) 'guncellenen yercekimi ivmesine gore
                a2.Pbuz(0) = 0
                a2.Pbuz(1) = 0.7141
                a2.Pbuz(2) = 1.0712
                a2.Pbuz(3) = 1.7853
                a2.Pbuz(4) = 4.2848


                a2.Pruz(0) = 0.8186
                a2.Pruz(1) = 0.6232
                a2.Pruz(2) = 0.4637

            Case ada.adp.aBv_2
                a2.Name = ada.adp.aBv_2
                a2.D = 16.28 'iletken çapı (mm)
                a2.S = 157.2 'iletken kesiti (mm2)
                a2.IEi = 6200 'initial =baslangic Modülü
                a2.IEs = 8000 'stabil esneklik modülü
                a2.k = 0.0000189 'ısıl uzama katsayısı (1/°C)
                a2.NK = 5100 'kopma yükü (dan)
                a2.P0 = 0.5454 'iletken birim ağırlığı (dan/m)

                a2.tmax = 1729.2 'kopma gerilmesi Tmax = NK / S
                a2.ZM = 11 'tasima katsayısıer
                a2.Wi = 0.8628 'buz ağırlığı ((dan / m)/m) 'guncellenen yercekimi ivmesine gore
                a2.Pbuz(0) = 0
                a2.Pbuz(1) = 0.8070
                a2.Pbuz(2) = 1.2105
                a2.Pbuz(3) = 2.0174
                a2.Pbuz(4) = 4.8418

                a2.Pruz(0) = 1.021
                a2.Pruz(1) = 0.8138
                a2.Pruz(2) = 0.6548

            Case ada.adp.aBW_2
                a2.Name = ada.adp.aBW_2
                a2.D = 21.8 'iletken çapı (mm)
                a2.S = 281.1 'iletken kesiti (mm2)
                a2.IEi = 6200 'initial =baslangic Modülü
                a2.IEs = 8000 'stabil esneklik modülü
                a2.k = 0.0000189 'ısıl uzama katsayısı (1/°C)
                a2.NK = 8820 'kopma yükü (dan)
                a2.P0 = 0.9749 'iletken birim ağırlığı (dan/m)

                a2.tmax = 2248.8 'kopma gerilmesi Tmax = NK / S
                a2.ZM = 8 'tasima katsayısı
                a2.Wi = 1.1554 'buz ağırlığı ((dan / m)/m) 'guncellenen yercekimi ivmesine gore
                a2.Pbuz(0) = 0
                a2.Pbuz(1) = 0.9338
                a2.Pbuz(2) = 1.4007
                a2.Pbuz(3) = 2.3345
                a2.Pbuz(4) = 5.6029

                a2.Pruz(0) = 1.5117
                a2.Pruz(1) = 1.2667
                a2.Pruz(2) = 1.0889

        End Select
        ' a2 is a second reference to the same object, so clearing it does not touch kablo or the
        ' values just written.
        a2 = Nothing
    End Sub
    Public Structure MyTravers
        Public FirstP() As Double
        Public SecondP() As Double
        Public ThirtP() As Double
        Public Name As String
        Public isC As Boolean
        Public T_Schema As Integer
        Public iz_len As Double
    End Structure
    ''' <summary>
    ''' Inputs for Tn: T1 and P1 are the temperature and load paired with tmax, Pn is the load of
    ''' the target state and E the modulus.
    ''' </summary>
    Public Structure Tn_Param
        Public T1 As Integer
        Public Pn As Double
        Public P1 As Double
        Public E As Double
    End Structure
    ''' <summary>
    ''' Temperature and Get_Pn load mode returned by Get_Sehim.
    ''' </summary>
    Public Structure Sh_Param
        Public T1 As Integer
        Public Mode As Integer
    End Structure
    Sub Pn_buz(ByVal Mycable As Enhsablon, ByVal Location As Integer, ByVal Buz As Integer)

    End Sub
    Public Structure Alfaalfai
        Dim alfa42 As Double
        Dim alfai42 As Double
        Dim alfa70 As Double
        Dim alfai70 As Double

    End Structure
    ''' <summary>
    ''' Load modes understood by Get_Pn and Get_Pn2, in the same order as their Select Case
    ''' branches.
    ''' </summary>
    Public Const Buz0Ruzgar0 As Integer = 0
    Public Const Ruzgar100 As Integer = 1
    Public Const Ruzgar70 As Integer = 2
    Public Const Ruzgar42 As Integer = 3
    Public Const Buz100 As Integer = 4
    Public Const Buz200 As Integer = 5

    ''' <summary>
    ''' Zero-based region indexes, matching Get_Param's Location cases and the Pbuz array.
    ''' </summary>
    Public Const Bolge1 As Integer = 0
    Public Const Bolge2 As Integer = 1
    Public Const Bolge3 As Integer = 2
    Public Const Bolge4 As Integer = 3
    Public Const Bolge5 As Integer = 4

    ''' <summary>
    ''' Cable indexes with the same values as Get_Sehim's Kablo cases 0 to 4.
    ''' </summary>
    Public Const awg3 As Integer = 0
    Public Const raven As Integer = 1
    Public Const pigeon As Integer = 2
    Public Const partridge As Integer = 3
    Public Const hawk As Integer = 4

    ''' <summary>
    ''' Reads the stored tables. Wind modes 1 to 3 return Pruz alone, which already includes P0
    ''' through the √(P0² + …) it was built from. Ice modes add Pbuz(Location) once or twice to P0.
    ''' An unlisted mode returns 0, and Location is read only by modes 4 and 5.
    ''' </summary>
    Public Function Get_Pn(ByVal Mycable As Enhsablon, ByVal Location As Integer, ByVal Pn_Mode As Integer) As Double
        Select Case Pn_Mode
            Case 0
                Get_Pn = Mycable.P0
            Case 1
                Get_Pn = Mycable.Pruz(0)
            Case 2
                Get_Pn = Mycable.Pruz(1)
            Case 3
                Get_Pn = Mycable.Pruz(2)
            Case 4 '0,9 buz
                Get_Pn = Mycable.Pbuz(Location) + Mycable.P0
            Case 5 '2*0.9 buz
                Get_Pn = Mycable.Pbuz(Location) * 2 + Mycable.P0
        End Select
        Return Get_Pn
    End Function

    ''' <summary>
    ''' Computes the same loads from P0, Wi and D instead of the tables, and every mode but 0 is
    ''' rounded through Format with ada.adp.aBw. The local Pbuz array hides the field of the same
    ''' name. Example for aBU, Location 1, mode 4: 0.108 + 0.2·√7.14 ≈ 0.6424, matching P0 + Pbuz(1)
    ''' in Get_Pn.
    ''' </summary>
    Public Function Get_Pn2(ByVal Mycable As Enhsablon, ByVal Location As Integer, ByVal Pn_Mode As Integer) As Double
        Dim Pbuz() As Double = {0, 0.2, 0.3, 0.5, 1.2}
        Select Case Pn_Mode
            Case 0
                Get_Pn2 = Mycable.P0
            Case 1
                'sqrt(p^2+compbuz^2)
                'bwarada compbuz=wi olarak kabul edilecek.
                Get_Pn2 = Format(Math.Sqrt(Mycable.P0 ^ 2 + Mycable.Wi ^ 2), ada.adp.aBw)
                ' Arbuz: ortalama buz = 0.25 hata = 3.8 
            Case 2
                Get_Pn2 = Format(Math.Sqrt(Mycable.P0 ^ 2 + (0.7 * Mycable.Wi) ^ 2), ada.adp.aBw)
                ' Arbuz: ortalama buz = 0.25 hata = 3.8 / rüzgar 70
            Case 3
                Get_Pn2 = Format(Math.Sqrt(Mycable.P0 ^ 2 + (0.42 * Mycable.Wi) ^ 2), ada.adp.aBw)
                ' Arbuz: ortalama buz = 0.25 hata = 3.8 / rüzgar 40
            Case 4
                Get_Pn2 = Format(Mycable.P0 + Pbuz(Location) * Math.Sqrt(Mycable.D), ada.adp.aBw)
            Case 5
                Get_Pn2 = Format(Mycable.P0 + 2 * Pbuz(Location) * Math.Sqrt(Mycable.D), ada.adp.aBw)
        End Select
        Return Get_Pn2
    End Function

    ''' <summary>
    ''' Location 0 pairs the wind load Pruz(0) with 5, and locations 1 to 4 pair the single ice load
    ''' with -5; these become P1 and T1, while Pn follows Pn_Mode. Other locations leave T1, P1 and
    ''' Pn at zero. E_Mode 1 picks IEi, and any other value picks IEs.
    ''' </summary>
    Public Function Get_Param(ByVal Mycable As Enhsablon, ByVal Location As Integer, ByVal Pn_Mode As Integer, ByVal E_Mode As Integer) As Tn_Param

        Select Case Location
            Case 0 '20 derece
                Get_Param.P1 = Get_Pn(Mycable, Location, 1)
                Get_Param.T1 = 5
                Get_Param.Pn = Get_Pn(Mycable, Location, Pn_Mode) 'buz ve ruzgar

            Case 1 'bolge 2
                Get_Param.P1 = Get_Pn(Mycable, Location, 4)
                Get_Param.T1 = -5
                Get_Param.Pn = Get_Pn(Mycable, Location, Pn_Mode) 'buz ve ruzgar
            Case 2 'bolge 3
                Get_Param.P1 = Get_Pn(Mycable, Location, 4)
                Get_Param.T1 = -5
                Get_Param.Pn = Get_Pn(Mycable, Location, Pn_Mode) 'buz ve ruzgar
            Case 3 'bolge 4
                Get_Param.P1 = Get_Pn(Mycable, Location, 4)
                Get_Param.T1 = -5
                Get_Param.Pn = Get_Pn(Mycable, Location, Pn_Mode) 'buz ve ruzgar
            Case 4 'bolge 5
                Get_Param.P1 = Get_Pn(Mycable, Location, 4)
                Get_Param.T1 = -5
                Get_Param.Pn = Get_Pn(Mycable, Location, Pn_Mode) 'buz ve ruzgar
        End Select

        If E_Mode = 1 Then
            Get_Param.E = Mycable.IEi
        Else
            Get_Param.E = Mycable.IEs
        End If

    End Function

    ''' <summary>
    ''' Chooses the temperature and load mode for a sag check from a cable index and a 0-based
    ''' region; an unlisted cable or region returns T1 0 and Mode 0. Cables 0 and 1 get Get_Param's
    ''' reference state, and the bare-weight temperatures match t_max.
    ''' </summary>
    Public Function Get_Sehim(ByVal Kablo As Integer, ByVal Bolge As Integer) As Sh_Param
        Select Case Kablo
            Case 0, 1
                Select Case Bolge
                    Case Bolge1
                        Get_Sehim.T1 = 5
                        Get_Sehim.Mode = 1

                    Case Bolge2, Bolge3, Bolge4, Bolge5
                        Get_Sehim.T1 = -5
                        Get_Sehim.Mode = 4

                End Select

            Case 2, 3
                Select Case Bolge
                    Case Bolge1
                        Get_Sehim.T1 = 50
                        Get_Sehim.Mode = 0

                    Case Bolge2
                        Get_Sehim.T1 = 45
                        Get_Sehim.Mode = 0

                    Case Bolge3, Bolge4, Bolge5
                        Get_Sehim.T1 = -5
                        Get_Sehim.Mode = 4

                End Select
            Case 4
                Select Case Bolge
                    Case Bolge1
                        Get_Sehim.T1 = 50
                        Get_Sehim.Mode = 0
                    Case Bolge2
                        Get_Sehim.T1 = 45
                        Get_Sehim.Mode = 0


                    Case Bolge3, Bolge4, Bolge5
                        Get_Sehim.T1 = 40
                        Get_Sehim.Mode = 0


                End Select
        End Select
    End Function
    ''' <summary>
    ''' Unpacks the cable and parameter fields into Tn's positional arguments, with t as the target
    ''' temperature and a as the span; Tn's String result is converted to Double here.
    ''' </summary>
    Public Function Get_Tn(ByVal TCable As Enhsablon, ByVal TParam As Tn_Param, ByVal t As Integer, ByVal a As Double) As Double
        Get_Tn = Tn(TCable.tmax, TParam.T1, TParam.P1, t, TParam.Pn, a, TParam.E, TCable.S, TCable.k)
        Return Get_Tn
    End Function
    ''' <summary>
    ''' Sag Pn·ar²/(8·Tn), rounded through Format with ada.adp.aBX_3; for Pn 0.108, ar 100 and Tn
    ''' 300 the value is 1080/2400 = 0.45.
    ''' </summary>
    Public Function Fn(ByVal Tn As Double, ByVal Pn As Double, ByVal ar As Double) As Double
        Fn = Format(Pn * ar ^ 2 / 8 / Tn, ada.adp.aBX_3)
    End Function
    ''' <summary>
    ''' Fn with ar fixed at 100 (100² = 10000), rounded with ada.adp.aBw instead.
    ''' </summary>
    Public Function Get_K(ByVal Tn As Double, ByVal Pn As Double) As Double
        Get_K = Format(Pn * 10000 / 8 / Tn, ada.adp.aBw)

    End Function
    ''' <summary>
    ''' Parameters, result and locals are untyped, so the arithmetic is late-bound. Ka and Kb are
    ''' the coefficients of T³ + Ka·T² + Kb = 0. Substituting T = y − Ka/3 gives y³ + p·y + q = 0
    ''' with p = −Ka²/3 and q = 2·Ka³/27 + Kb, written as Ka³/13.5 + Kb.
    ''' </summary>
    Public Function Tn(ByVal tmax, ByVal t_1, ByVal p_1, ByVal t_n, ByVal P_n, ByVal Aort, ByVal E, ByVal S, ByVal ß)
        Dim Ka As Object = S * E * Aort ^ 2 * p_1 ^ 2 / 24 / tmax ^ 2 - tmax + S * ß * E * (t_n - t_1)
        Dim Kb As Object = -S * E * P_n ^ 2 * Aort ^ 2 / 24
        Dim q As Object = Ka ^ 3 / 13.5 + Kb
        Dim p As Object = -Ka ^ 2 / 3
        Dim delta As Object = q ^ 2 / 4 + p ^ 3 / 27
        ' A positive delta means a single real root, found with Cardano's formula; otherwise the
        ' trigonometric form is used.
        If delta > 0 Then
            Dim u As Object = -q / 2 + Math.Sqrt(delta)
            Dim v As Object = -q / 2 - Math.Sqrt(delta)
            ' ^ (1/3) of a negative Double gives NaN, so the sign is removed, the cube root taken
            ' and the sign put back; ^ binds tighter than unary minus.
            If u > 0 Then
                u = u ^ (1 / 3)
            Else
                u = -u
                u = -u ^ (1 / 3)
            End If
            If v > 0 Then
                v = v ^ (1 / 3)
            Else
                v = -v
                v = -v ^ (1 / 3)
            End If
            Tn = u + v - Ka / 3
        Else
            ' For Ka > 0, x is the cosine of three times the root's angle. The Atan expression is
            ' arccos(x) with π/2 written as 1.5707795, and the result is the root on the cos(fi)
            ' branch.
            Dim x As Object = -(13.5 * Kb / Ka ^ 3 + 1)
            Dim fi As Double = (-Math.Atan(x / Math.Sqrt(-x ^ 2 + 1)) + 1.5707795) / 3
            Tn = 2 * Math.Sqrt(-(p / 3)) * Math.Cos(fi) - Ka / 3
        End If
        ' Format returns a String, so Tn returns that rounded string as its Object result.
        Tn = Format(Tn, ada.adp.aBX_3)
    End Function
    ''' <summary>
    ''' Inverts the sag formula f = P·a²/(8·T) to a = √(8·T·f/P), with allowed sag f = (Ds −
    ''' U/150)/(2·sindeg) − liz; a negative f makes Math.Sqrt return NaN.
    ''' </summary>
    Public Function ADs(ByVal U As Double, ByVal Ds As Double, ByVal tn5 As Double, ByVal P0 As Double, ByVal sindeg As Double, ByVal liz As Double) As Double
        'Ds izole kısmın kablo kısmına dik çıkardığı mesafe. (cm)
        ADs = Math.Sqrt(8 * tn5 * ((Ds - U / 150) / (2 * sindeg) - liz) / P0)

    End Function
    ''' <summary>
    ''' The same inversion under load P1 and tension Tn, with f = 4·(Df − U/150)² − liz.
    ''' </summary>
    Public Function ADf(ByVal U As Double, ByVal Df As Double, ByVal Tn As Double, ByVal P1 As Double, ByVal liz As Double) As Double
        'Df: izolatörlerden sarkan iple direk doneme arasınta kalması istenen serbest mesafe.
        ADf = Math.Sqrt(8 * Tn * (4 * (Df - U / 150) ^ 2 - liz) / P1)
    End Function

    ''' <summary>
    ''' Gives 50 for Bolge1, 45 for Bolge2 and 40 for Bolge3 to Bolge5; any other value returns 0.
    ''' </summary>
    Public Function t_max(ByVal Bolge As Integer) As Integer
        Select Case Bolge
            Case Bolge1
                t_max = 50
            Case Bolge2
                t_max = 45

            Case Bolge3, Bolge4, Bolge5
                t_max = 40

        End Select
        Return t_max
    End Function
#End Region

End Class
