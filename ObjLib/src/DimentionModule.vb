' Builds the "Standard" and "HighLevel" dimension styles, the arrowhead blocks they point to, and
' refreshes existing dimensions. CreateDimentionStyles first calls CreateDimArrows for each style
' name. That call makes four blocks through CreateDimArrows1, 2 and 3, keyed by a prefix plus the
' style name. The style then fetches its arrow back from ActiveDoc1.BlockTable under the
' ADVANCE_STEEL key. Each shape entity is wrapped in a GCHandle whose IntPtr is stored as its
' Handle, and dimentionStyleUpdate turns those pointers back into Entity objects.
Imports System.Runtime.InteropServices

Public Class DimentionModule

   Public Shared Sub CreateDimentionStyles()
      ' ColorDrawing stays True while both styles and their arrow blocks are built, and is cleared
      ' only after the current style is set.
      ColorDrawing = True

      ' The arrow blocks must exist before the BlockTable.Item lookups below, which use the same
      ' ADVANCE_STEEL & name key.
      CreateDimArrows(Layers.Standard)
      Dim tmp As DimensionStyle
      tmp = Nothing
      tmp.name = Layers.Standard
      tmp.DimLineColor = New AciColor(CizgiRengi.Bylayer)
      tmp.DimLineLineweight = LineWeight.ByLayer
      tmp.BaseLineSpacing = 0.38
      tmp.ExtLineColor = New AciColor(CizgiRengi.Bylayer)
      tmp.ExtLineLineweight = LineWeight.ByLayer
      ' VB's / is floating-point division, so 1 / 16 gives 0.0625 rather than integer zero.
      tmp.ExtLineOffset = 1 / 16
      tmp.ExtLineExtend = 0.18
      tmp.CenterMarkSize = 0.09
      tmp.MarkerType = 1
      ' All three arrow slots are fetched with one key, so every arrow of this style is the filled
      ' triangle from CreateDimArrows1.
      tmp.LeaderArrow = ActiveDoc1.BlockTable.Item(ADVANCE_STEEL & tmp.name)
      tmp.DimArrow1 = ActiveDoc1.BlockTable.Item(ADVANCE_STEEL & tmp.name)
      tmp.DimArrow2 = ActiveDoc1.BlockTable.Item(ADVANCE_STEEL & tmp.name)
      tmp.ArrowSize = 0.18
      tmp.TextStyle = ActiveDoc1.TextStyles.Item(Layers.Standard)
      tmp.TextColor = New AciColor(CizgiRengi.Bylayer)
      tmp.TextHeight = 0.18
      tmp.DIMTAD = 1
      tmp.DIMTIH = 1
      tmp.DIMTOH = 1
      tmp.DIMJUST = 0
      tmp.TextOffset = 0.09
      tmp.DimScaleOverall = 1
      tmp.AngularPrecision = 0
      tmp.LengthPrecision = 2
      tmp.DecimalSeparator = "."c
      tmp.DimScaleLinear = 1
      tmp.DimLengthUnits = LinearUnitType.Decimal
      tmp.DimAngularUnits = AngleUnitType.DecimalDegrees
      tmp.FractionalType = FractionFormatType.Horizontal
      tmp.suppressLinearLeadingZeros = False
      tmp.suppressLinearTrailingZeros = False
      tmp.suppressAngularLeadingZeros = False
      tmp.suppressAngularTrailingZeros = False
      tmp.suppressZeroFeet = True
      tmp.suppressZeroInches = True
      tmp.DimRoundoff = 0
      ' The id is the document counter after incrementing, so each added style takes the next
      ' number in sequence.
      ActiveDoc1.NumberOfDimStyles += 1
      tmp.id = ActiveDoc1.NumberOfDimStyles
      ' The fetched arrow blocks are recoloured to the dimension line colour and redrawn,
      ' replacing the white fill CreateDimArrows1 gave them.
      tmp.LeaderArrow.colorfilled = tmp.DimLineColor
      tmp.DimArrow1.colorfilled = tmp.DimLineColor
      tmp.DimArrow2.colorfilled = tmp.DimLineColor
      tmp.LeaderArrow.Draw()
      tmp.DimArrow1.Draw()
      tmp.DimArrow2.Draw()
      ActiveDoc1.DimensionStyleTable.Add(tmp, tmp.name)


      ' Resetting tmp before the second style keeps no Standard value in the HighLevel record.
      tmp = Nothing
      CreateDimArrows(Layers.HighLevel)
      tmp = Nothing
      tmp.name = Layers.HighLevel

      tmp.DimLineColor = New AciColor(CizgiRengi.Bylayer)
      tmp.DimLineLineweight = LineWeight.ByLayer
      ' The HighLevel sizes are larger than Standard's: for example, text height 2.5 against 0.18,
      ' and arrow size 2.5 against 0.18.
      tmp.BaseLineSpacing = 3.75
      tmp.ExtLineColor = New AciColor(CizgiRengi.Bylayer)
      tmp.ExtLineLineweight = LineWeight.ByLayer
      tmp.ExtLineOffset = 5 / 8
      tmp.ExtLineExtend = 1.25
      tmp.CenterMarkSize = 2.5
      tmp.MarkerType = 1
      tmp.LeaderArrow = ActiveDoc1.BlockTable.Item(ADVANCE_STEEL & tmp.name)
      tmp.DimArrow1 = ActiveDoc1.BlockTable.Item(ADVANCE_STEEL & tmp.name)
      tmp.DimArrow2 = ActiveDoc1.BlockTable.Item(ADVANCE_STEEL & tmp.name)
      tmp.ArrowSize = 2.5
      ' HighLevel reuses the Standard text style and scales only its height.
      tmp.TextStyle = ActiveDoc1.TextStyles.Item(Layers.Standard)
      tmp.TextColor = New AciColor(CizgiRengi.Bylayer)
      tmp.TextHeight = 2.5
      tmp.DIMTAD = 1
      tmp.DIMTIH = 1
      tmp.DIMTOH = 1
      tmp.DIMJUST = 0
      tmp.TextOffset = 5 / 8
      tmp.DimScaleOverall = 1
      tmp.AngularPrecision = 0
      tmp.LengthPrecision = 2
      tmp.DecimalSeparator = "."c
      tmp.DimScaleLinear = 1
      tmp.DimLengthUnits = LinearUnitType.Decimal
      tmp.DimAngularUnits = AngleUnitType.DecimalDegrees
      tmp.FractionalType = FractionFormatType.Horizontal
      tmp.suppressLinearLeadingZeros = False
      tmp.suppressLinearTrailingZeros = False
      tmp.suppressAngularLeadingZeros = False
      tmp.suppressAngularTrailingZeros = False
      tmp.suppressZeroFeet = True
      tmp.suppressZeroInches = True
      tmp.DimRoundoff = 0
      ActiveDoc1.NumberOfDimStyles += 1
      tmp.id = ActiveDoc1.NumberOfDimStyles
      tmp.LeaderArrow.colorfilled = tmp.DimLineColor
      tmp.DimArrow1.colorfilled = tmp.DimLineColor
      tmp.DimArrow2.colorfilled = tmp.DimLineColor
      tmp.LeaderArrow.Draw()
      tmp.DimArrow1.Draw()
      tmp.DimArrow2.Draw()
      ActiveDoc1.DimensionStyleTable.Add(tmp, tmp.name)

      ' Of the two styles, only HighLevel becomes the current dimension style.
      ActiveDoc1.CurrentDimStyle = ActiveDoc1.DimensionStyleTable.Item(Layers.HighLevel)

      ColorDrawing = False
   End Sub
   ''' <summary>
   ''' Walks every layer's entity pointers and resolves each through its GCHandle. It regenerates
   ''' only the four dimension types, then recomputes the overall bounding box and zooms to fit so
   ''' the view shows the rebuilt geometry.
   ''' </summary>
   Public Sub dimentionStyleUpdate()
      For Each Item In ActiveDoc1.Layers.entity
         For Each vEntity As IntPtr In Item.GetEntList
            Dim gch As GCHandle = GCHandle.FromIntPtr(vEntity)
            Dim ent As Entity = CType(gch.Target, Entity)
            Select Case ent.Type
               Case Entity.Types.DIMENTION, Entity.Types.DIMENTION_ALIGNED, Entity.Types.DIMENTION_ANGULAR, Entity.Types.DIMENTION_LINEAR
                  ent.regen()
            End Select
         Next
      Next

      ActiveDoc1.CalcTotalObjsBbox(False)
      ActiveDoc1.ZoomAll()
   End Sub
   ''' <summary>
   ''' The guard tests only the ADVANCE_STEEL key. If that block exists, none of the four blocks is
   ''' rebuilt, so a repeat call for the same name adds nothing.
   ''' </summary>
   Public Shared Sub CreateDimArrows(dimName As String)
      If Not ActiveDoc1.BlockTable.contains(ADVANCE_STEEL & dimName) Then
         CreateDimArrows1(ADVANCE_STEEL & dimName, True)
         ' Second prefix: the same triangle unfilled. Third: a circle. Fourth: a diagonal tick.
         CreateDimArrows1(DWT_Detail_Num & dimName, False)
         CreateDimArrows2(Accent1 & dimName, False)
         CreateDimArrows3(Layers.Hidden & dimName, False)
      End If
   End Sub
   ''' <summary>
   ''' Regenerates the point, breakline, visibility-gap and section symbol blocks, skipping any that
   ''' the block table does not contain.
   ''' </summary>
   Public Shared Sub RegenDimArrows()
      If ActiveDoc1.BlockTable.Contains(Point_symbol) Then
         ActiveDoc1.BlockTable.Item(Point_symbol).regen()
      End If
      If ActiveDoc1.BlockTable.Contains(Breakline_Symbol) Then
         ActiveDoc1.BlockTable.Item(Breakline_Symbol).regen()
      End If
      If ActiveDoc1.BlockTable.Contains(Visibility_Gap_Symbol) Then
         ActiveDoc1.BlockTable.Item(Visibility_Gap_Symbol).regen()
      End If
      If ActiveDoc1.BlockTable.Contains(Section_Symbol) Then
         ActiveDoc1.BlockTable.Item(Section_Symbol).regen()
      End If
   End Sub
   ''' <summary>
   ''' Draws a triangular arrowhead as a one-entity block. Its tip is at the origin and it points
   ''' toward +x, with the back edge at x = -1.
   ''' </summary>
   Public Shared Sub CreateDimArrows1(ArrowName$, filled1 As Boolean)
      Dim gGlID% = GetGlID()
      Dim gGlBlockRef As New Block
      gGlBlockRef.Name = ArrowName

      Dim polyBorder As Boolean = True
      Dim w1! = 1 / 4
      Dim w2! = 1 / 24
      Dim k As Double
      Dim c3 As Double

      c3 = 1
      k = 1

      Dim pnts(2) As PolylineVertex
      pnts(0).Location = New Vector(0, 0, 0)
      ' Each back corner sits tan(10°) ≈ 0.176 off the axis. That gives a 20° point and a back
      ' edge about 0.353 long on a body 1 unit long.
      pnts(1).Location = New Vector(-k, 0 + Math.Tan(10 * Math.PI / 180), 0)
      pnts(2).Location = New Vector(-k, 0 - Math.Tan(10 * Math.PI / 180), 0)


      Dim pl As New PolyLineObj
      With pl
         ._Layer = ActiveDoc1.Layers.entity.Item(Layers.Dimension)
         .Type = Entity.Types.POLYLINE
         .Points = pnts
         ._Closed = polyBorder
         ._Color = New AciColor(CizgiRengi.Bylayer)
         ._Fillcolor = New AciColor(CizgiRengi.Bylayer)
         ._Border = False
         ._LineWeight = LineWeight.ByLayer
         .MyLineType = ActiveDoc1.LineTypes(1)
         ._Filled = filled1
      End With
      ' Only a filled polyline is triangulated and regenerated. An outline draws from its vertices
      ' alone.
      If pl._Filled Then
         pl.regenVertex()
         pl.TriangulateAyarla()
         pl.regen()
      End If
      ' GCHandle.Alloc keeps the polyline reachable, and ToIntPtr yields the pointer stored as its
      ' Handle. dimentionStyleUpdate uses GCHandle.FromIntPtr to turn such pointers back into
      ' entities. Clearing the local gch does not free the handle.
      Dim gch As New GCHandle
      gch = GCHandle.Alloc(pl)
      pl.Handle = GCHandle.ToIntPtr(gch)
      gch = Nothing

      gGlBlockRef.AddEntity(pl, New Vector(0, 0, 0))
      gGlBlockRef.Fixscale = False
      gGlBlockRef.FixsHeight = 1
      ' The block's fill starts white. CreateDimentionStyles later recolours the ADVANCE_STEEL
      ' arrow to the dimension line colour.
      gGlBlockRef.colorfilled = New AciColor(1.0F, 1.0F, 1.0F)
      gGlBlockRef.ID = gGlID
      gGlBlockRef.bboxupdate()
      gGlBlockRef.Draw()
      ActiveDoc1.BlockTable.Add(gGlBlockRef, gGlBlockRef.Name)

   End Sub
   ''' <summary>
   ''' Builds a circular marker block. A radius of 0.5 gives a diameter of 1, the same as the
   ''' triangle's length.
   ''' </summary>
   Public Shared Sub CreateDimArrows2(ArrowName$, filled1 As Boolean)
      Dim gGlID% = GetGlID()
      Dim gGlBlockRef As New Block
      gGlBlockRef.Name = ArrowName
      ' The circle is an unfilled outline.
      Dim c As New Circle
      With c
         ._Layer = ActiveDoc1.Layers.entity.Item(Layers.Dimension)
         .Type = Entity.Types.CIRCLE
         .Center = New Vector(0, 0, 0)
         ._radius = 0.5
         ._Color = New AciColor(CizgiRengi.Bylayer)
         ._LineWeight = LineWeight.ByLayer
         .MyLineType = ActiveDoc1.LineTypes(1)
      End With
      ' The circle is registered through a GCHandle in the same way as in CreateDimArrows1.
      Dim gch As New GCHandle
      gch = GCHandle.Alloc(c)
      c.Handle = GCHandle.ToIntPtr(gch)
      gch = Nothing


      gGlBlockRef.AddEntity(c, New Vector(0, 0, 0))
      gGlBlockRef.Fixscale = False
      gGlBlockRef.FixsHeight = 1
      gGlBlockRef.colorfilled = New AciColor(1.0F, 1.0F, 1.0F)
      gGlBlockRef.ID = gGlID
      gGlBlockRef.Draw()
      gGlBlockRef.bboxupdate()
      ActiveDoc1.BlockTable.Add(gGlBlockRef, gGlBlockRef.Name)
   End Sub
   ''' <summary>
   ''' Builds a tick-mark block from a single line.
   ''' </summary>
   Public Shared Sub CreateDimArrows3(ArrowName$, filled1 As Boolean)
      Dim gGlID% = GetGlID()
      Dim gGlBlockRef As New Block
      gGlBlockRef.Name = ArrowName
      Dim c As New Line
      With c
         ._Layer = ActiveDoc1.Layers.entity.Item(Layers.Dimension)
         .Type = Entity.Types.LINE
         ' The line runs from (-0.5, -0.5) to (0.5, 0.5): a 45° slash about 1.414 long, centred on
         ' the insertion point.
         .StartPt = New Vector(-0.5, -0.5, 0)
         .EndPt = New Vector(0.5, 0.5, 0)
         ._Color = New AciColor(CizgiRengi.Bylayer)
         ._LineWeight = LineWeight.ByLayer
         .MyLineType = ActiveDoc1.LineTypes(1)
      End With
      ' The tick line is registered through a GCHandle in the same way as the other shapes.
      Dim gch As New GCHandle
      gch = GCHandle.Alloc(c)
      c.Handle = GCHandle.ToIntPtr(gch)
      gch = Nothing


      gGlBlockRef.AddEntity(c, New Vector(0, 0, 0))
      gGlBlockRef.Fixscale = False
      gGlBlockRef.FixsHeight = 1
      gGlBlockRef.colorfilled = New AciColor(1.0F, 1.0F, 1.0F)
      gGlBlockRef.ID = gGlID
      gGlBlockRef.Draw()
      gGlBlockRef.bboxupdate()
      ' The block is stored under its full prefixed name, which is the key CreateDimArrows tests
      ' and CreateDimentionStyles looks up.
      ActiveDoc1.BlockTable.Add(gGlBlockRef, gGlBlockRef.Name)

   End Sub

End Class
