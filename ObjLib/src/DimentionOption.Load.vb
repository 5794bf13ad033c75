' Prepares a dimension-style options form when it first loads. The Load handler fills the color,
' line-weight, dimension-style and text-style combo boxes, then sets every caption from resources
' through GetStr. Style names come from ActiveDoc1, so that document must already be set when the
' form loads. The isLoad flag brackets this work so that selection events raised while filling can
' be told apart from later user changes. A separate DrawItem handler passes drawing of a combo
' entry to drawColorCombo.
Partial Public Class DimentionOption
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared form state that is True while DimentionOption_Load fills the controls, including
    ''' while its SelectedIndex assignments raise SelectedIndexChanged.
    ''' </summary>
    Dim isLoad As Boolean
    ''' <summary>
    ''' isLoad is True only between the first and last lines of this handler, and an exception
    ''' part-way leaves it True.
    ''' </summary>
    Private Sub DimentionOption_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        isLoad = True
        Dim k As Integer

        ' Loop bounds 0 To 256 are inclusive, so each color combo gets 257 entries whose index
        ' equals k. Every entry holds the same resource string, so entries differ only by their
        ' index.
        For k = 0 To 256
            ComboDimLineColor.Items.Add(My.Resources.AllResources.String)
            ComboExtLineColor.Items.Add(My.Resources.AllResources.String)
            ComboTextColor.Items.Add(My.Resources.AllResources.String)
        Next

        ' Clearing first removes any items already in these two lists, so the loop leaves exactly
        ' 25 entries in each, at indices 0 to 24 for k = 1 to 25.
        ComboDimLineWeight.Items.Clear()
        ComboExtLineWeight.Items.Clear()
        For k = 1 To 25
            ComboDimLineWeight.Items.Add(My.Resources.AllResources.String)
            ComboExtLineWeight.Items.Add(My.Resources.AllResources.String)
        Next

        Dim dis1 As DimensionStyle
        ' Names are added in the collection's enumeration order, so a list index maps to the style
        ' at the same position in ActiveDoc1.DimensionStyles.
        For Each dis1 In ActiveDoc1.DimensionStyles
            ComboDimensionStyleList.Items.Add(dis1.name)
        Next

        ' Index 0 is the first entry, so the one style a drawing always has is enough.
        ComboDimensionStyleList.SelectedIndex = 0

        Dim texts As TextStylesInfo

        ' Only the Values are enumerated, so the list holds names in the order the collection
        ' returns them, with no link back to their keys.
        For Each texts In ActiveDoc1.TextStyles.Values
            ComboTextStyle.Items.Add(texts.Name)

        Next

        ' This needs at least one text style. On an empty list, setting index 0 throws
        ' ArgumentOutOfRangeException before the captions below are set.
        ComboTextStyle.SelectedIndex = 0

        ' Each caption is the resource entry named after its control, passed through GetStr.
        ' Renaming a control without its resource key leaves the two out of step.
        GroupBoxDimensionLines.Text = GetStr(My.Resources.AllResources.GroupBoxDimensionLines)
        LabelDimLineColor.Text = GetStr(My.Resources.AllResources.LabelDimLineColor)
        LabelDimLineWeight.Text = GetStr(My.Resources.AllResources.LabelDimLineWeight)
        LabelDimLineExtend.Text = GetStr(My.Resources.AllResources.LabelDimLineExtend)
        LabelBaselineSpacing.Text = GetStr(My.Resources.AllResources.LabelBaselineSpacing)
        LabelPreview.Text = GetStr(My.Resources.AllResources.LabelPreview)
        GroupBoxExtensionLines.Text = GetStr(My.Resources.AllResources.GroupBoxExtensionLines)
        LabelExtLineColor.Text = GetStr(My.Resources.AllResources.LabelExtLineColor)
        LabelExtLineWeight.Text = GetStr(My.Resources.AllResources.LabelExtLineWeight)
        LabelExtLineOffset.Text = GetStr(My.Resources.AllResources.LabelExtLineOffset)
        LabelExtLineSuppress.Text = GetStr(My.Resources.AllResources.LabelExtLineSuppress)
        CheckBoxExtLineSuppress1.Text = GetStr(My.Resources.AllResources.CheckBoxExtLineSuppress1)
        CheckBoxExtLineSuppress2.Text = GetStr(My.Resources.AllResources.CheckBoxExtLineSuppress2)
        GroupBoxArrowheads.Text = GetStr(My.Resources.AllResources.GroupBoxArrowheads)
        LabelArrowFirst.Text = GetStr(My.Resources.AllResources.LabelArrowFirst)
        LabelArrowSecond.Text = GetStr(My.Resources.AllResources.LabelArrowSecond)
        LabelArrowLeader.Text = GetStr(My.Resources.AllResources.LabelArrowLeader)
        LabelArrowSize.Text = GetStr(My.Resources.AllResources.LabelArrowSize)
        LabelDimLineSuppress.Text = GetStr(My.Resources.AllResources.LabelDimLineSuppress)
        CheckBoxDimLineSuppress1.Text = GetStr(My.Resources.AllResources.CheckBoxDimLineSuppress1)
        LabelExtentionLinesExtent.Text = GetStr(My.Resources.AllResources.LabelExtentionLinesExtent)
        GroupBoxCenterMarks.Text = GetStr(My.Resources.AllResources.GroupBoxCenterMarks)
        RadioButtonCenterMarkNone.Text = GetStr(My.Resources.AllResources.RadioButtonCenterMarkNone)
        RadioButtonCenterMarkMark.Text = GetStr(My.Resources.AllResources.RadioButtonCenterMarkMark)
        RadioButtonCenterMarkLine.Text = GetStr(My.Resources.AllResources.RadioButtonCenterMarkLine)
        LabelCenterMarkSize.Text = GetStr(My.Resources.AllResources.LabelCenterMarkSize)
        TabPageLines.Text = GetStr(My.Resources.AllResources.TabPageLines)
        TabPageSymbols.Text = GetStr(My.Resources.AllResources.TabPageSymbols)
        TabPageText.Text = GetStr(My.Resources.AllResources.TabPageText)
        TabPageFit.Text = GetStr(My.Resources.AllResources.TabPageFit)
        TabPagePrimaryUnits.Text = GetStr(My.Resources.AllResources.TabPagePrimaryUnits)
        GroupBoxTextAppearance.Text = GetStr(My.Resources.AllResources.GroupBoxTextAppearance)
        LabelTextTextStyle.Text = GetStr(My.Resources.AllResources.LabelTextTextStyle)
        LabelTextTextColor.Text = GetStr(My.Resources.AllResources.LabelTextTextColor)
        LabelTextTextHeight.Text = GetStr(My.Resources.AllResources.LabelTextTextHeight)
        GroupBoxTextPlacement.Text = GetStr(My.Resources.AllResources.GroupBoxTextPlacement)
        LabelTextVertical.Text = GetStr(My.Resources.AllResources.LabelTextVertical)
        LabelTextHorizontal.Text = GetStr(My.Resources.AllResources.LabelTextHorizontal)
        LabelTextOffset.Text = GetStr(My.Resources.AllResources.LabelTextOffset)
        GroupBoxUnitTextAppearance.Text = GetStr(My.Resources.AllResources.GroupBoxUnitTextAppearance)
        LabelUnitUnitFormat.Text = GetStr(My.Resources.AllResources.LabelUnitUnitFormat)
        LabelUnitPrecision.Text = GetStr(My.Resources.AllResources.LabelUnitPrecision)
        LabelUnitDecimalSeperator.Text = GetStr(My.Resources.AllResources.LabelUnitDecimalSeperator)
        LabelUnitRoundOff.Text = GetStr(My.Resources.AllResources.LabelUnitRoundOff)
        LabelUnitPrefix.Text = GetStr(My.Resources.AllResources.LabelUnitPrefix)
        LabelUnitSuffix.Text = GetStr(My.Resources.AllResources.LabelUnitSuffix)
        LabelUnitMeasurementScale.Text = GetStr(My.Resources.AllResources.LabelUnitMeasurementScale)
        CheckBoxTextSupress.Text = GetStr(My.Resources.AllResources.CheckBoxTextSupress)
        GroupBoxAngularDimention.Text = GetStr(My.Resources.AllResources.GroupBoxAngularDimention)
        LabelAngularUnitFormat.Text = GetStr(My.Resources.AllResources.LabelAngularUnitFormat)
        LabelAngularPrecision.Text = GetStr(My.Resources.AllResources.LabelAngularPrecision)
        CheckBoxAngularSupress.Text = GetStr(My.Resources.AllResources.CheckBoxAngularSupress)
        LabelOverallScale.Text = GetStr(My.Resources.AllResources.LabelOverallScale)
        ' The window title comes from the resource keyed by the form's own name.
        Me.Text = GetStr(My.Resources.AllResources.DimentionOption)
        ' Cleared only after all filling and captioning, so every event raised above happens while
        ' isLoad is True.
        isLoad = False

    End Sub
    ''' <summary>
    ''' No Handles clause is attached, so this runs only for combos whose DrawItem event is attached
    ''' with AddHandler.
    ''' </summary>
    Private Sub ComboBox1_DrawItem(sender As System.Object, e As System.Windows.Forms.DrawItemEventArgs)

        ' The sender is passed through unchanged, so one handler can serve any color combo and
        ' drawColorCombo draws whichever control raised the event.
        drawColorCombo(sender, e)

    End Sub
End Class
