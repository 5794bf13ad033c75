Imports System.Runtime.InteropServices

''' <summary>Members of the page (GenelTanimlamlar.vb) under the names ObjLib, DxfLib and the plug-ins reach it by, late-bound
''' through the document (Class1.ActiveDoc1.Layers, .ModelSpace, .LayerManager.Layers, .ActiveView).</summary>
Partial Public Class SayfaStructure
    ''' <summary>Screen width in pixels of the active line weight (Class1.GetLayerLineKalinlik); 0 until set.</summary>
    Public ActiveLineWeightKalinlik As Double
    ''' <summary>The page's view transform mode (NewDocAfterOpen); 0 until set.</summary>
    Public transmode As Integer

    ''' <summary>The current layer.</summary>
    Public Property ActiveLayer As Layers
        Get
            Return ActiveLayerIndex
        End Get
        Set(ByVal value As Layers)
            ActiveLayerIndex = value
        End Set
    End Property
    Public Function Getayolayer() As Layers
        Return ActiveLayerIndex
    End Function
    Public Function GetLayerWithName(ByVal name As String) As Layers
        Return LayerCollection(name)
    End Function
    ''' <summary>A layer by position (0 is the first) or by name.</summary>
    Public Function Item(ByVal key As Object) As Layers
        If TypeOf key Is String Then Return LayerCollection(CStr(key))
        Return LayerCollection.Values.ElementAt(CInt(key))
    End Function
    ''' <summary>The layers by name.</summary>
    Public Function entity() As Dictionary(Of String, Layers)
        Return LayerCollection
    End Function
    ''' <summary>The layers in order.</summary>
    Public Function Layers() As IEnumerable(Of Layers)
        Return LayerCollection.Values
    End Function
    Public Function Items() As IEnumerable(Of Layers)
        Return LayerCollection.Values
    End Function
    Public Function layerTablesi() As ICollection(Of Layers)
        Return LayerCollection.Values
    End Function
    Public Function viewports() As ViewPortStructure()
        Return ViewPort
    End Function

    ''' <summary>Every entity on the page's layers.</summary>
    Public Function objects() As List(Of Entity)
        Dim l As New List(Of Entity)
        For Each lay As Layers In LayerCollection.Values
            For Each p As IntPtr In lay.CollectionEntities
                l.Add(DirectCast(GCHandle.FromIntPtr(p).Target, Entity))
            Next
        Next
        Return l
    End Function
    ''' <summary>The upper-left and lower-right corners of the bounding boxes of the page's entities (as getScreenRect gives the view's).</summary>
    Public Sub Extents(ByRef p1 As Vector, ByRef p2 As Vector)
        p1 = New Vector(Double.MaxValue, Double.MaxValue, 0)
        p2 = New Vector(Double.MinValue, Double.MinValue, 0)
        For Each e As Entity In objects()
            p1 = New Vector(Math.Min(p1.X, e.BOundingBox.Left), Math.Min(p1.Y, e.BOundingBox.Top), 0)
            p2 = New Vector(Math.Max(p2.X, e.BOundingBox.Right), Math.Max(p2.Y, e.BOundingBox.Bottom), 0)
        Next
        Dim top As Double = p2.Y : p2.Y = p1.Y : p1.Y = top
    End Sub
End Class
