Imports System.ComponentModel
Imports Tao.OpenGl

''' <summary>Members of PolyLineObj (PolyLineObj.vb) that the App uses.</summary>
Partial Public Class PolyLineObj
    ''' <summary>TypeAlt kinds of a compound (Entity.Types.Compound): group, sheet, section, layer plan, model, and the sheet's cut and grip-snap lines.</summary>
    Public Enum Multilinetypes
        Grup = 793 : Pafta = 794 : Kesit = 795 : klayer = 796 : model2Las = 797
        paftahatantžrkesme = 798 : paftahatantžrkesmeiki_nokta = 799 : paftagriplinesnap = 800 : paftagriplinesnapiki_nokta = 801
    End Enum

    ''' <summary>Opacity of the fill, 0 to 1.</summary>
    Public _alpha As Double = 1
    ''' <summary>Fill colour (0 to 1 per channel); without one the fill takes the current colour.</summary>
    Public FillColorRGB As Vector?
    ''' <summary>The insert this clip path belongs to (TypeAlt enmSubGroupEntity.ClipPath).</summary>
    Public spatial_filter_ref_handle As IntPtr
    Private customAttributes As CustomClass

    ''' <summary>The attributes as the property grid shows them (filled by PropGridisle).</summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public ReadOnly Property Attribute As CustomClass
        Get
            Return customAttributes
        End Get
    End Property

    ''' <summary>Adds the attribute under its Name, or replaces the one with that Name.</summary>
    Public Sub AddAttribute(ByVal atr As AttributeStructureShort)
        If Attributes Is Nothing Then Attributes = New Dictionary(Of String, AttributeStructureShort)
        Attributes(atr.Name) = atr
    End Sub

    ''' <summary>Builds Attribute, the grid's view of the attributes.</summary>
    Public Sub PropGridisle()
        customAttributes = New CustomClass
        If Attributes Is Nothing Then Exit Sub
        For Each a As AttributeStructureShort In Attributes.Values
            customAttributes.Add(New CustomProperty(a.Name, a.DefaultValue, False, True))
        Next
    End Sub

    ''' <summary>Adds the label of a lumped-load line (its Etiket text), as direk_etiket_ekle does.</summary>
    Public Sub direk_topluyuk_etiket_ekle(ByVal ent As Entity)
        direk_etiket_ekle(ent)
    End Sub

    ''' <summary>Draws the channel outline kind tip (the TypeAlt it was drawn with) as the outline with its area filled at _alpha.</summary>
    Public Sub kanal_ciz(ByVal tip As Integer)
        drawalt()
        If vertexler Is Nothing OrElse vertexler.Count < 4 Then Exit Sub
        Dim f As Boolean = _Filled
        _Filled = True
        TriangulateAyarla()
        Drawaltfilled()
        _Filled = f
    End Sub

    ''' <summary>Before the fill: the fill colour when one is set and, below full opacity, blending at _alpha.</summary>
    Private Sub DolguBasla()
        If Not FillColorRGB.HasValue AndAlso _alpha >= 1 Then Exit Sub
        Dim c(3) As Double
        Gl.glGetDoublev(&HB00, c) ' GL_CURRENT_COLOR
        If FillColorRGB.HasValue Then c(0) = FillColorRGB.Value.X : c(1) = FillColorRGB.Value.Y : c(2) = FillColorRGB.Value.Z
        If _alpha < 1 Then
            Gl.glEnable(Gl.GL_BLEND)
            Gl.glBlendFunc(Gl.GL_SRC_ALPHA, Gl.GL_ONE_MINUS_SRC_ALPHA)
        End If
        Gl.glColor4f(CSng(c(0)), CSng(c(1)), CSng(c(2)), CSng(Math.Min(_alpha, 1)))
    End Sub

    ''' <summary>After the fill: blending off again below full opacity.</summary>
    Private Sub DolguBitir()
        If _alpha < 1 Then Gl.glDisable(Gl.GL_BLEND)
    End Sub
End Class
