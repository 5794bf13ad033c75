' Types that the App's files use. The App reaches them as ObjLib.X (and as X
' through Imports ObjLib), so they sit in that namespace.

Namespace Global.ObjLib
    ''' <summary>One grip of a selected entity: its point, the entity handle and the grip number in that entity.
    ''' Code that reads grips back out of the untyped SecimGrips list uses other names for the point and the handle.</summary>
    Public Class SecimInfo
        Public Pt As Vector
        Public ObjeNo As IntPtr
        Public GripNo As Integer
        Public Gripno2 As Integer
        Public Type As Integer
        ''' <summary>The grip's state as the view draws it (0 unselected, 1 a polyline or image segment grip) and, for 1,
        ''' the vertex numbers of its segment.</summary>
        Public IsSelected, PointNumberSegment, POintNumberGrip As Integer
        Public ReadOnly Property Position As Vector
            Get
                Return Pt
            End Get
        End Property
        Public ReadOnly Property p As Vector
            Get
                Return Pt
            End Get
        End Property
        Public ReadOnly Property GripPoint As Vector
            Get
                Return Pt
            End Get
        End Property
        Public ReadOnly Property Grp_Loc As Vector
            Get
                Return Pt
            End Get
        End Property
        Public ReadOnly Property Tag As IntPtr
            Get
                Return ObjeNo
            End Get
        End Property
        Public ReadOnly Property entRef As IntPtr
            Get
                Return ObjeNo
            End Get
        End Property
        Public ReadOnly Property SBjct As IntPtr
            Get
                Return ObjeNo
            End Get
        End Property
        Public ReadOnly Property Nesne As IntPtr
            Get
                Return ObjeNo
            End Get
        End Property
        Public ReadOnly Property GetHandle As IntPtr
            Get
                Return ObjeNo
            End Get
        End Property
        Public ReadOnly Property Location As Vector
            Get
                Return Pt
            End Get
        End Property
    End Class

    ''' <summary>An object-tracking point: the point, a second point, the surface normal, the tracking angles in
    ''' radians and ObjeNo (above 0 while the point is live).</summary>
    Public Structure SecimInfoOtrack
        Public Pt As Vector
        Public Pt2 As Vector
        Public YuzeyNormal As Vector
        Public ObjeNo As Integer
        Public Acilar As ArrayList
    End Structure

    ''' <summary>The object snap modes that are on; as an Integer, one bit per mode in the order of the fields.</summary>
    Public Class ObjSnaps
        Public Endpoint, Midpoint, Center, Node, Quadrant, Intersection, Extension, Insertion As Boolean
        Public Perpendicular, Tangent, Nearest, ApparentIntersection, Parallel As Boolean
        Public Shared Widening Operator CType(m As ObjSnaps) As Integer
            If m Is Nothing Then Return 0
            Dim bits() As Boolean = {m.Endpoint, m.Midpoint, m.Center, m.Node, m.Quadrant, m.Intersection, m.Extension, m.Insertion,
                                     m.Perpendicular, m.Tangent, m.Nearest, m.ApparentIntersection, m.Parallel}
            Dim r As Integer = 0
            For i As Integer = 0 To bits.Length - 1
                If bits(i) Then r = r Or (1 << i)
            Next
            Return r
        End Operator
    End Class

    ''' <summary>A point found on an entity (trim and break points): the point, the entity and a number.</summary>
    Public Class EntityPoint
        Public Pt As Vector
        Public Obje As Object
        Public No As Integer
    End Class

    ''' <summary>One field of the dynamic input: its text, its caption and whether a typed value is locked.</summary>
    Public Structure KomutGirisiStructure
        Public Text As String
        Public Caption As String
        Public Lock As Boolean
    End Structure

    ''' <summary>How a typed value is read: 1 as a distance or angle, 2 as a point.</summary>
    Public Enum DegerGirisMetodu
        Yok = 0
        Mesafe = 1
        Nokta = 2
    End Enum

    ''' <summary>The last conductor settings of a cable route, kept with its layer.</summary>
    Public Class iletken_history_type
        Public AG2 As String
        Public ComboSebekeTuru As String
        Public ComboIletkenTertibi As String
        Public ComboCinsi As String
        Public ComboKabloTipi As String
        Public DosemeSekli As String
        Public CheckToprakKesit As String
        Public CheckToprak As Boolean
        Public CheckGevsekBag As Boolean
        Public ComboKabloAdedi As Integer
        Public ComboDevreAdedi_ As Integer
        Public ComboTesisDurumu As HesaplaTipi
    End Class

    ''' <summary>How an installation is calculated (the TesisDurumu attribute holds the number).</summary>
    Public Enum HesaplaTipi
        Yeni = 0
        Mevcut = 1
        Deplase = 2
    End Enum

    ''' <summary>A material of the bill of quantities: item number, its name and the material name.</summary>
    Public Class malzeme
        Public pozno As String
        Public pozno_adi As String
        Public Malzemeadi As String
    End Class

    ''' <summary>An entity picked for fillet or chamfer: the entity, the picked point and the nearest segment.</summary>
    Public Class FilletSecilenObj
        Public SelectedObject As Entity
        Public PickPoint As Vector
        Public YakinSegment As Integer
    End Class

    ''' <summary>What the property palette shows when nothing is selected: the view's centre, size and scale.</summary>
    Public Class NoSelectionClass
        Public Property CenterX As Double
        Public Property CenterY As Double
        Public Property CenterZ As Double
        Public Property Width As Double
        Public Property Height As Double
        Public Property Scale As Double
    End Class

    ''' <summary>The energised flag an EDS line keeps in its attribute value ("1" energised, "0" not).</summary>
    Public Structure EdsHatBagliBilgi
        Public Enerjili As Boolean
        Public Shared Widening Operator CType(s As String) As EdsHatBagliBilgi
            Return New EdsHatBagliBilgi With {.Enerjili = (s = "1" OrElse String.Equals(s, Boolean.TrueString, StringComparison.OrdinalIgnoreCase))}
        End Operator
        Public Shared Widening Operator CType(b As EdsHatBagliBilgi) As String
            Return If(b.Enerjili, "1", "0")
        End Operator
    End Structure

    ''' <summary>The symbol the installation cursor draws.</summary>
    Public Class Enh_sembol
    End Class
End Namespace
