''' <summary>
''' Supplies a ToolStrip renderer and two fixed color palettes for it. A ProfessionalColorTable
''' subclass is passed to MyBlackRenderer's constructor, and the base ToolStripProfessionalRenderer
''' reads the table's overridden properties whenever it paints menus, tool strips, buttons, checks,
''' grips, separators and image margins. Every property returns either a constant or another
''' property of the same table, so the palettes hold no state. Where one property returns another,
''' the call goes through the overridable property, so changing the source value also changes every
''' alias. Properties not overridden here keep the ProfessionalColorTable defaults.
''' </summary>
Public Class MyBlackRenderer
    Inherits ToolStripProfessionalRenderer

    ''' <summary>
    ''' The table is handed straight to the base renderer, which paints with it from then on.
    ''' Callers can pass ColorTableBlack, ColorTableGray or any other ProfessionalColorTable.
    ''' </summary>
    Public Sub New(ByVal pct As ProfessionalColorTable)
        MyBase.New(pct)
    End Sub

    ''' <summary>
    ''' Defers entirely to the base renderer, so borders are drawn exactly as
    ''' ToolStripProfessionalRenderer draws them from the supplied table. Change border drawing here
    ''' rather than in the palettes.
    ''' </summary>
    Protected Overrides Sub OnRenderToolStripBorder(ByVal e As ToolStripRenderEventArgs)
        MyBase.OnRenderToolStripBorder(e)
    End Sub
End Class

''' <summary>
''' Dark palette made of neutral grays (equal red, green and blue), white highlights and two
''' blue-weighted check colors. Unlike ColorTableGray, its image margin is fully transparent.
''' </summary>
Public Class ColorTableBlack
    Inherits ProfessionalColorTable

    ''' <summary>
    ''' All six highlight properties from here down to ButtonCheckedHighlightBorder return white, so
    ''' selected, pressed and checked buttons share one highlight and one highlight border.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonSelectedHighlight As Color
        Get
            Return Color.White
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonSelectedHighlightBorder As Color
        Get
            Return Color.White
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonPressedHighlight As Color
        Get
            Return Color.White
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonPressedHighlightBorder As Color
        Get
            Return Color.White
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonCheckedHighlight As Color
        Get
            Return Color.White
        End Get
    End Property


    Public Overrides ReadOnly Property ButtonCheckedHighlightBorder As Color
        Get
            Return Color.White
        End Get
    End Property

    ''' <summary>
    ''' Pressed buttons get a near-black border (30 per channel) and hovered buttons a light one
    ''' (188), so the two states differ in border as well as in fill.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonPressedBorder As Color
        Get
            Return Color.FromArgb(30, 30, 30)
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonSelectedBorder As Color
        Get
            Return Color.FromArgb(188, 188, 188)
        End Get
    End Property

    ''' <summary>
    ''' Checked fill runs 55, 88, 130 per channel from begin to end and grows lighter, which is the
    ''' opposite direction to the selected and pressed gradients that follow.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonCheckedGradientBegin As Color
        Get
            Return Color.FromArgb(55, 55, 55)
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonCheckedGradientMiddle As Color
        Get
            Return Color.FromArgb(88, 88, 88)
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonCheckedGradientEnd As Color
        Get
            Return Color.FromArgb(130, 130, 130)
        End Get
    End Property

    ''' <summary>
    ''' Selected fill darkens through 155, 130, 100. MenuItemSelectedGradientBegin and End reuse the
    ''' first and last of these, so editing them also restyles hovered menu items.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonSelectedGradientBegin As Color
        Get
            Return Color.FromArgb(155, 155, 155)
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonSelectedGradientMiddle As Color
        Get
            Return Color.FromArgb(130, 130, 130)
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonSelectedGradientEnd As Color
        Get
            Return Color.FromArgb(100, 100, 100)
        End Get
    End Property

    ''' <summary>
    ''' Pressed fill starts at 100, where the selected gradient ends, then drops through 80 to 50,
    ''' so it is always darker than the selected fill.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonPressedGradientBegin As Color
        Get
            Return Color.FromArgb(100, 100, 100)
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonPressedGradientMiddle As Color
        Get
            Return Color.FromArgb(80, 80, 80)
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonPressedGradientEnd As Color
        Get
            Return Color.FromArgb(50, 50, 50)
        End Get
    End Property

    ''' <summary>
    ''' The check colors are the only non-gray entries in this table, with blue as the largest
    ''' channel.
    ''' </summary>
    Public Overrides ReadOnly Property CheckBackground As Color
        Get
            Return Color.FromArgb(58, 153, 253)
        End Get
    End Property

    Public Overrides ReadOnly Property CheckSelectedBackground As Color
        Get
            Return Color.FromArgb(35, 78, 222)
        End Get
    End Property

    ''' <summary>
    ''' Returned through the overridable property, so pressed and selected checks always match,
    ''' including in a subclass that overrides CheckSelectedBackground.
    ''' </summary>
    Public Overrides ReadOnly Property CheckPressedBackground As Color
        Get
            Return CheckSelectedBackground
        End Get
    End Property

    ''' <summary>
    ''' Grip dots pair a mid gray (111) with white, the same pair that ColorTableGray uses.
    ''' </summary>
    Public Overrides ReadOnly Property GripDark As Color
        Get
            Return Color.FromArgb(111, 111, 111)
        End Get
    End Property

    Public Overrides ReadOnly Property GripLight As Color
        Get
            Return Color.White
        End Get
    End Property

    ''' <summary>
    ''' Color.Transparent has zero alpha, so the margin beside drop-down items adds no fill of its
    ''' own.
    ''' </summary>
    Public Overrides ReadOnly Property ImageMarginGradientBegin As Color
        Get
            Return Color.Transparent
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginGradientMiddle As Color
        Get
            Return Color.Transparent
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginGradientEnd As Color
        Get
            Return Color.Transparent
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginRevealedGradientBegin As Color
        Get
            Return ImageMarginGradientBegin
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginRevealedGradientMiddle As Color
        Get
            ' Middle and End both chain to ImageMarginRevealedGradientBegin, which returns
            ' ImageMarginGradientBegin, so overriding that one property sets all three revealed
            ' colors.
            Return ImageMarginRevealedGradientBegin
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginRevealedGradientEnd As Color
        Get
            Return ImageMarginRevealedGradientBegin
        End Get
    End Property

    ''' <summary>
    ''' The menu strip fades from 100 to 70. ToolStripPanelGradientEnd returns MenuStripGradientEnd,
    ''' so this 70 also ends the panel gradient.
    ''' </summary>
    Public Overrides ReadOnly Property MenuStripGradientBegin As Color
        Get
            Return Color.FromArgb(100, 100, 100)
        End Get
    End Property

    Public Overrides ReadOnly Property MenuStripGradientEnd As Color
        Get
            Return Color.FromArgb(70, 70, 70)
        End Get
    End Property

    ''' <summary>
    ''' Equal to ButtonSelectedGradientBegin (155), but written as a separate literal, so changing
    ''' one does not move the other.
    ''' </summary>
    Public Overrides ReadOnly Property MenuItemSelected As Color
        Get
            Return Color.FromArgb(155, 155, 155)
        End Get
    End Property

    ''' <summary>
    ''' The menu item border repeats the pressed-button border value of 30 per channel, again as its
    ''' own literal.
    ''' </summary>
    Public Overrides ReadOnly Property MenuItemBorder As Color
        Get
            Return Color.FromArgb(30, 30, 30)
        End Get
    End Property

    ''' <summary>
    ''' The outer menu border (140) is lighter than the 88 drop-down background defined further
    ''' down.
    ''' </summary>
    Public Overrides ReadOnly Property MenuBorder As Color
        Get
            Return Color.FromArgb(140, 140, 140)
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemSelectedGradientBegin As Color
        Get
            Return ButtonSelectedGradientBegin
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemSelectedGradientEnd As Color
        Get
            Return ButtonSelectedGradientEnd
        End Get
    End Property

    ''' <summary>
    ''' Pressed menu items have their own three-stop gradient, 150 to 130 to 100, independent of the
    ''' button pressed colors.
    ''' </summary>
    Public Overrides ReadOnly Property MenuItemPressedGradientBegin As Color
        Get
            Return Color.FromArgb(150, 150, 150)
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemPressedGradientMiddle As Color
        Get
            Return Color.FromArgb(130, 130, 130)
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemPressedGradientEnd As Color
        Get
            Return Color.FromArgb(100, 100, 100)
        End Get
    End Property

    ''' <summary>
    ''' The rafting container fades from 50 to white. ToolStripContentPanelGradientEnd below
    ''' likewise ends at full brightness, using FromArgb(255, 255, 255).
    ''' </summary>
    Public Overrides ReadOnly Property RaftingContainerGradientBegin As Color
        Get
            Return Color.FromArgb(50, 50, 50)
        End Get
    End Property

    Public Overrides ReadOnly Property RaftingContainerGradientEnd As Color
        Get
            Return Color.White
        End Get
    End Property

    ''' <summary>
    ''' The separator pair of 60 and 90 stays close to the 88 drop-down background.
    ''' </summary>
    Public Overrides ReadOnly Property SeparatorDark As Color
        Get
            Return Color.FromArgb(60, 60, 60)
        End Get
    End Property

    Public Overrides ReadOnly Property SeparatorLight As Color
        Get
            Return Color.FromArgb(90, 90, 90)
        End Get
    End Property

    ''' <summary>
    ''' A transparent border color leaves tool strips without a visible outline.
    ''' </summary>
    Public Overrides ReadOnly Property ToolStripBorder As Color
        Get
            Return Color.Transparent
        End Get
    End Property

    ''' <summary>
    ''' Drop-down menus fill with 88, the same value as ButtonCheckedGradientMiddle and
    ''' ToolStripGradientMiddle.
    ''' </summary>
    Public Overrides ReadOnly Property ToolStripDropDownBackground As Color
        Get
            Return Color.FromArgb(88, 88, 88)
        End Get
    End Property

    ''' <summary>
    ''' The tool strip background runs 100, 88, 50. The overflow button gradient at the end of this
    ''' class repeats these three values as literals, so the two must be kept in step by hand.
    ''' </summary>
    Public Overrides ReadOnly Property ToolStripGradientBegin As Color
        Get
            Return Color.FromArgb(100, 100, 100)
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripGradientMiddle As Color
        Get
            Return Color.FromArgb(88, 88, 88)
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripGradientEnd As Color
        Get
            Return Color.FromArgb(50, 50, 50)
        End Get
    End Property

    ''' <summary>
    ''' The content panel and panel gradients both start at 100. The content panel ends at white,
    ''' while the panel ends at MenuStripGradientEnd.
    ''' </summary>
    Public Overrides ReadOnly Property ToolStripContentPanelGradientBegin As Color
        Get
            Return Color.FromArgb(100, 100, 100)
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripContentPanelGradientEnd As Color
        Get
            Return Color.FromArgb(255, 255, 255)
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripPanelGradientBegin As Color
        Get
            Return Color.FromArgb(100, 100, 100)
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripPanelGradientEnd As Color
        Get
            Return MenuStripGradientEnd
        End Get
    End Property

    Public Overrides ReadOnly Property OverflowButtonGradientBegin As Color
        Get
            Return Color.FromArgb(100, 100, 100)
        End Get
    End Property

    Public Overrides ReadOnly Property OverflowButtonGradientMiddle As Color
        Get
            Return Color.FromArgb(88, 88, 88)
        End Get
    End Property

    Public Overrides ReadOnly Property OverflowButtonGradientEnd As Color
        Get
            Return Color.FromArgb(50, 50, 50)
        End Get
    End Property

End Class

''' <summary>
''' Lighter palette that keeps ColorTableBlack's white highlights, grip, tool strip, overflow,
''' rafting and menu-pressed values, but uses tinted button gradients and an opaque image margin.
''' Every shared value is written out again, so the two tables change independently.
''' </summary>
Public Class ColorTableGray
    Inherits ProfessionalColorTable

    Public Overrides ReadOnly Property ButtonSelectedHighlight As Color
        Get
            Return Color.White
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonSelectedHighlightBorder As Color
        Get
            Return Color.White
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonPressedHighlight As Color
        Get
            Return Color.White
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonPressedHighlightBorder As Color
        Get
            Return Color.White
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonCheckedHighlight As Color
        Get
            Return Color.White
        End Get
    End Property


    Public Overrides ReadOnly Property ButtonCheckedHighlightBorder As Color
        Get
            Return Color.White
        End Get
    End Property

    ''' <summary>
    ''' Border roles are reversed from ColorTableBlack: pressed buttons get a light 155 border and
    ''' hovered buttons a black one.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonPressedBorder As Color
        Get
            Return Color.FromArgb(155, 155, 155)
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonSelectedBorder As Color
        Get
            Return Color.FromArgb(0, 0, 0)
        End Get
    End Property

    ''' <summary>
    ''' Checked fill holds red and green at 150 and changes only the blue channel, 125 to 195 to
    ''' 255.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonCheckedGradientBegin As Color
        Get
            Return Color.FromArgb(150, 150, 125)
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonCheckedGradientMiddle As Color
        Get
            Return Color.FromArgb(150, 150, 195)
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonCheckedGradientEnd As Color
        Get
            Return Color.FromArgb(150, 150, 255)
        End Get
    End Property

    ''' <summary>
    ''' Selected fill lightens through 155, 195, 255. Through MenuItemSelectedGradientBegin and End,
    ''' hovered menu items also start at 155 and end at 255.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonSelectedGradientBegin As Color
        Get
            Return Color.FromArgb(155, 155, 155)
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonSelectedGradientMiddle As Color
        Get
            Return Color.FromArgb(195, 195, 195)
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonSelectedGradientEnd As Color
        Get
            Return Color.FromArgb(255, 255, 255)
        End Get
    End Property

    ''' <summary>
    ''' Pressed fill keeps red and blue equal and green lower at every stop, (155,100,155),
    ''' (250,150,250), (255,200,255), and brightens toward the end.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonPressedGradientBegin As Color
        Get
            Return Color.FromArgb(155, 100, 155)
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonPressedGradientMiddle As Color
        Get
            Return Color.FromArgb(250, 150, 250)
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonPressedGradientEnd As Color
        Get
            Return Color.FromArgb(255, 200, 255)
        End Get
    End Property

    ''' <summary>
    ''' Check colors here are plain grays, 198 and 158. Pressed checks alias the selected color, as
    ''' in ColorTableBlack.
    ''' </summary>
    Public Overrides ReadOnly Property CheckBackground As Color
        Get
            Return Color.FromArgb(198, 198, 198)
        End Get
    End Property

    Public Overrides ReadOnly Property CheckSelectedBackground As Color
        Get
            Return Color.FromArgb(158, 158, 158)
        End Get
    End Property

    Public Overrides ReadOnly Property CheckPressedBackground As Color
        Get
            Return CheckSelectedBackground
        End Get
    End Property

    Public Overrides ReadOnly Property GripDark As Color
        Get
            Return Color.FromArgb(111, 111, 111)
        End Get
    End Property

    Public Overrides ReadOnly Property GripLight As Color
        Get
            Return Color.White
        End Get
    End Property

    ''' <summary>
    ''' The image margin is an opaque 158 at every stop, the same as CheckSelectedBackground. The
    ''' revealed-margin properties below inherit it through the same alias chain as ColorTableBlack.
    ''' </summary>
    Public Overrides ReadOnly Property ImageMarginGradientBegin As Color
        Get
            Return Color.FromArgb(158, 158, 158)
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginGradientMiddle As Color
        Get
            Return Color.FromArgb(158, 158, 158)
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginGradientEnd As Color
        Get
            Return Color.FromArgb(158, 158, 158)
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginRevealedGradientBegin As Color
        Get
            Return ImageMarginGradientBegin
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginRevealedGradientMiddle As Color
        Get
            Return ImageMarginRevealedGradientBegin
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginRevealedGradientEnd As Color
        Get
            Return ImageMarginRevealedGradientBegin
        End Get
    End Property

    ''' <summary>
    ''' The menu strip starts at (255,0,100), with green at zero, and ends at the 70 it shares with
    ''' ColorTableBlack. That 70 also ends the panel gradient through ToolStripPanelGradientEnd.
    ''' </summary>
    Public Overrides ReadOnly Property MenuStripGradientBegin As Color
        Get
            Return Color.FromArgb(255, 0, 100)
        End Get
    End Property

    Public Overrides ReadOnly Property MenuStripGradientEnd As Color
        Get
            Return Color.FromArgb(70, 70, 70)
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemSelected As Color
        Get
            Return Color.FromArgb(155, 155, 155)
        End Get
    End Property

    ''' <summary>
    ''' Menu item and menu borders are light here (200 and 230), where ColorTableBlack uses 30 and
    ''' 140.
    ''' </summary>
    Public Overrides ReadOnly Property MenuItemBorder As Color
        Get
            Return Color.FromArgb(200, 200, 200)
        End Get
    End Property

    Public Overrides ReadOnly Property MenuBorder As Color
        Get
            Return Color.FromArgb(230, 230, 230)
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemSelectedGradientBegin As Color
        Get
            Return ButtonSelectedGradientBegin
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemSelectedGradientEnd As Color
        Get
            Return ButtonSelectedGradientEnd
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemPressedGradientBegin As Color
        Get
            Return Color.FromArgb(150, 150, 150)
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemPressedGradientMiddle As Color
        Get
            Return Color.FromArgb(130, 130, 130)
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemPressedGradientEnd As Color
        Get
            Return Color.FromArgb(100, 100, 100)
        End Get
    End Property

    Public Overrides ReadOnly Property RaftingContainerGradientBegin As Color
        Get
            Return Color.FromArgb(50, 50, 50)
        End Get
    End Property

    Public Overrides ReadOnly Property RaftingContainerGradientEnd As Color
        Get
            Return Color.White
        End Get
    End Property

    ''' <summary>
    ''' Separators use 111 and 185, a wider gap than ColorTableBlack's 60 and 90, over a lighter 188
    ''' drop-down background.
    ''' </summary>
    Public Overrides ReadOnly Property SeparatorDark As Color
        Get
            Return Color.FromArgb(111, 111, 111)
        End Get
    End Property

    Public Overrides ReadOnly Property SeparatorLight As Color
        Get
            Return Color.FromArgb(185, 185, 185)
        End Get
    End Property

    ''' <summary>
    ''' Transparent, so tool strips draw no visible border in this palette either.
    ''' </summary>
    Public Overrides ReadOnly Property ToolStripBorder As Color
        Get
            Return Color.Transparent
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripDropDownBackground As Color
        Get
            Return Color.FromArgb(188, 188, 188)
        End Get
    End Property

    ''' <summary>
    ''' The tool strip, content panel, panel and overflow gradients from here down repeat
    ''' ColorTableBlack's values literally. Only ToolStripPanelGradientEnd reads a property,
    ''' MenuStripGradientEnd.
    ''' </summary>
    Public Overrides ReadOnly Property ToolStripGradientBegin As Color
        Get
            Return Color.FromArgb(100, 100, 100)
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripGradientMiddle As Color
        Get
            Return Color.FromArgb(88, 88, 88)
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripGradientEnd As Color
        Get
            Return Color.FromArgb(50, 50, 50)
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripContentPanelGradientBegin As Color
        Get
            Return Color.FromArgb(100, 100, 100)
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripContentPanelGradientEnd As Color
        Get
            Return Color.FromArgb(255, 255, 255)
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripPanelGradientBegin As Color
        Get
            Return Color.FromArgb(100, 100, 100)
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripPanelGradientEnd As Color
        Get
            Return MenuStripGradientEnd
        End Get
    End Property

    Public Overrides ReadOnly Property OverflowButtonGradientBegin As Color
        Get
            Return Color.FromArgb(100, 100, 100)
        End Get
    End Property

    Public Overrides ReadOnly Property OverflowButtonGradientMiddle As Color
        Get
            Return Color.FromArgb(88, 88, 88)
        End Get
    End Property

    Public Overrides ReadOnly Property OverflowButtonGradientEnd As Color
        Get
            Return Color.FromArgb(50, 50, 50)
        End Get
    End Property

End Class
