Imports ObjLib

''' <summary>
''' The drawing document that ObjLib reaches late-bound through Class1.ActiveDoc1 (in the program the App's
''' Form1): the members the entity constructors and the block dialog read, holding two layers "0" and "Walls".
''' </summary>
Public Class TestDoc
    Public activePage As New SayfaStructure
    Public CizgiOlcegi As Double = 1
    Public Entitydic As Vector
    Public Continuous As New CizgiTipi With {.name = "CONTINUOUS", .LineTypeScale = 1}
    Public CurrentLinetype As New Scales
    Public ActVariables As New Scales
    Public GetLineTypeWithId As New Table(Me)
    Public LayerManager As Table
    Public Layers As Table
    Public DimensionStyles As New Table(Me)
    Public BlokCollection As New Collection
    Public ActiveGlControl As New Table(Me)
    Public Candidates As New List(Of Circle)
    Public Styles As New Dictionary(Of String, DimensionStyle)

    Public Sub New()
        LayerManager = New Table(Me) With {.Layers = New Table(Me)}
        Layers = LayerManager.Layers
        activePage.LayerCollection = New Dictionary(Of String, ObjLib.Layers)
        activePage.LayerCollection.Add("0", New ObjLib.Layers("0", New AciColor(7), False, False, True, Continuous, LineWeight.Default, True))
        activePage.LayerCollection.Add("Walls", New ObjLib.Layers("Walls", New AciColor(1), False, False, True, Continuous, LineWeight.Default, True))
        activePage.ActiveLayerIndex = activePage.LayerCollection("0")
        activePage.ActiveColorIndex = New AciColor(256)
        activePage.ActiveLineType = Continuous
        Class1.ActiveDoc1 = Me
    End Sub
    Public Function LineType(ByVal i As Integer) As CizgiTipi
        Return Continuous
    End Function
    Public Sub CircleKomut(ByVal Pt1 As Vector, ByVal r As Double)
        Candidates.Add(New Circle With {.Center = Pt1, ._radius = r})
    End Sub
    Public Function GetBlock(ByVal name As String) As Block
        Return BlokCollection(name)
    End Function

    Public Class Scales
        Public LtScale As Double = 1, CELTSCALE As Double = 1
    End Class
    ''' <summary>The document's tables as the late-bound calls reach them: line types, layers, dimension styles.</summary>
    Public Class Table
        Private ReadOnly d As TestDoc
        Public Layers As Table
        Public Sub New(ByVal doc As TestDoc)
            d = doc
        End Sub
        Default Public ReadOnly Property Item(ByVal i As Integer) As CizgiTipi
            Get
                Return d.Continuous
            End Get
        End Property
        Public Function GetLayerWithName(ByVal name As String) As Object
            If Me Is d.GetLineTypeWithId Then Return d.Continuous
            Return d.activePage.LayerCollection(name)
        End Function
        Public ReadOnly Property Getayolayer As ObjLib.Layers
            Get
                Return d.activePage.ActiveLayerIndex
            End Get
        End Property
        Public Function Exists(ByVal name As String) As Boolean
            Return d.Styles.ContainsKey(name)
        End Function
        Public Function GetStyle(ByVal name As String) As DimensionStyle
            Return d.Styles(name)
        End Function
        Public Sub MakeCurrent()
        End Sub
    End Class
End Class
