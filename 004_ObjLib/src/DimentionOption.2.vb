Partial Public Class DimentionOption
    Inherits System.Windows.Forms.Form

    Dim isLoad As Boolean
    ''' <summary>
    ''' Handles both Load and FormClosing, so every step below also runs when the form is closing.
    ''' isLoad is True only between the first and last lines of this handler, and an exception
    ''' part-way leaves it True.
    ''' </summary>
    Private Sub DimentionOption_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load, Me.FormClosing
        isLoad = True
        Dim k As Integer

        ' 0 To 256 is inclusive, so each color list gets 257 entries per run. These three lists
        ' are not cleared first, while the weight lists below are.
        For k = 0 To 256
            ComboDimLineColor.Items.Add(My.Resources.AllResources.String)
            ComboExtLineColor.Items.Add(My.Resources.AllResources.String)
            ComboTextColor.Items.Add(My.Resources.AllResources.String)
        Next

        ' Clearing first keeps the weight lists at exactly 25 entries, however many times this
        ' handler runs.
        ComboDimLineWeight.Items.Clear()
        ComboExtLineWeight.Items.Clear()
        ' 1 To 25 adds 25 entries to each weight list, at indexes 0 through 24.
        For k = 1 To 25
            ComboDimLineWeight.Items.Add(My.Resources.AllResources.String)
            ComboExtLineWeight.Items.Add(My.Resources.AllResources.String)
        Next

        Dim dis1 As DimensionStyle
        ' Entries follow the enumeration order of DimensionStyles, so a list index lines up with
        ' that order.
        For Each dis1 In ActiveDoc1.DimensionStyles
            ComboDimensionStyleList.Items.Add(dis1.name)
        Next

        ' Index 1 is the second entry, so at least two dimension styles must exist, or WinForms
        ' throws ArgumentOutOfRangeException.
        ComboDimensionStyleList.SelectedIndex = 1

        Dim texts As TextStylesInfo

        For Each texts In ActiveDoc1.TextStylesInfos
            ComboTextStyle.Items.Add(texts.Name)

        Next

        ' Index 0 needs at least one text style, or this assignment throws
        ' ArgumentOutOfRangeException.
        ComboTextStyle.SelectedIndex = 0

        ' Each caption passes a resource string through GetStr before display. Each assignment
        ' stands alone, so their order does not matter.
        GroupBoxDimensionLines.Text = GetStr(My.Resources.AllResources.String)
        LabelDimLineColor.Text = GetStr(My.Resources.AllResources.String)
        LabelDimLineWeight.Text = GetStr(My.Resources.AllResources.String)
        LabelDimLineExtend.Text = GetStr(My.Resources.AllResources.String)
        LabelBaselineSpacing.Text = GetStr(My.Resources.AllResources.String)
        LabelPreview.Text = GetStr(My.Resources.AllResources.String)
        GroupBoxExtensionLines.Text = GetStr(My.Resources.AllResources.String)
        LabelExtLineColor.Text = GetStr(My.Resources.AllResources.String)
        LabelExtLineWeight.Text = GetStr(My.Resources.AllResources.String)
        LabelExtLineOffset.Text = GetStr(My.Resources.AllResources.String)
        LabelExtLineSuppress.Text = GetStr(My.Resources.AllResources.String)
        CheckBoxExtLineSuppress1.Text = GetStr(My.Resources.AllResources.String)
        CheckBoxExtLineSuppress2.Text = GetStr(My.Resources.AllResources.String)
        GroupBoxArrowheads.Text = GetStr(My.Resources.AllResources.String)
        LabelArrowFirst.Text = GetStr(My.Resources.AllResources.String)
        LabelArrowSecond.Text = GetStr(My.Resources.AllResources.String)
        LabelArrowLeader.Text = GetStr(My.Resources.AllResources.String)
        LabelArrowSize.Text = GetStr(My.Resources.AllResources.String)
        LabelDimLineSuppress.Text = GetStr(My.Resources.AllResources.String)
        CheckBoxDimLineSuppress1.Text = GetStr(My.Resources.AllResources.String)
        LabelExtentionLinesExtent.Text = GetStr(My.Resources.AllResources.String)
        GroupBoxCenterMarks.Text = GetStr(My.Resources.AllResources.String)
        RadioButtonCenterMarkNone.Text = GetStr(My.Resources.AllResources.String)
        RadioButtonCenterMarkMark.Text = GetStr(My.Resources.AllResources.String)
        RadioButtonCenterMarkLine.Text = GetStr(My.Resources.AllResources.String)
        LabelCenterMarkSize.Text = GetStr(My.Resources.AllResources.String)
        TabPageLines.Text = GetStr(My.Resources.AllResources.String)
        TabPageSymbols.Text = GetStr(My.Resources.AllResources.String)
        TabPageText.Text = GetStr(My.Resources.AllResources.String)
        TabPageFit.Text = GetStr(My.Resources.AllResources.String)
        TabPagePrimaryUnits.Text = GetStr(My.Resources.AllResources.String)
        GroupBoxTextAppearance.Text = GetStr(My.Resources.AllResources.String)
        LabelTextTextStyle.Text = GetStr(My.Resources.AllResources.String)
        LabelTextTextColor.Text = GetStr(My.Resources.AllResources.String)
        LabelTextTextHeight.Text = GetStr(My.Resources.AllResources.String)
        GroupBoxTextPlacement.Text = GetStr(My.Resources.AllResources.String)
        LabelTextVertical.Text = GetStr(My.Resources.AllResources.String)
        LabelTextHorizontal.Text = GetStr(My.Resources.AllResources.String)
        LabelTextOffset.Text = GetStr(My.Resources.AllResources.String)
        GroupBoxUnitTextAppearance.Text = GetStr(My.Resources.AllResources.String)
        LabelUnitUnitFormat.Text = GetStr(My.Resources.AllResources.String)
        LabelUnitPrecision.Text = GetStr(My.Resources.AllResources.String)
        LabelUnitDecimalSeperator.Text = GetStr(My.Resources.AllResources.String)
        LabelUnitRoundOff.Text = GetStr(My.Resources.AllResources.String)
        LabelUnitPrefix.Text = GetStr(My.Resources.AllResources.String)
        LabelUnitSuffix.Text = GetStr(My.Resources.AllResources.String)
        LabelUnitMeasurementScale.Text = GetStr(My.Resources.AllResources.String)
        CheckBoxTextSupress.Text = GetStr(My.Resources.AllResources.String)
        GroupBoxAngularDimention.Text = GetStr(My.Resources.AllResources.String)
        LabelAngularUnitFormat.Text = GetStr(My.Resources.AllResources.String)
        LabelAngularPrecision.Text = GetStr(My.Resources.AllResources.String)
        CheckBoxAngularSupress.Text = GetStr(My.Resources.AllResources.String)
        LabelOverallScale.Text = GetStr(My.Resources.AllResources.String)
        ' This sets the window title.
        Me.Text = GetStr(My.Resources.AllResources.String)
        ' This is reached only if every step above succeeded.
        isLoad = False

    End Sub
    ''' <summary>
    ''' This method has no Handles clause, so it runs only where it is attached with AddHandler. All
    ''' drawing is passed to drawColorCombo with the original sender and event arguments.
    ''' </summary>
    Private Sub ComboBox1_DrawItem(sender As System.Object, e As System.Windows.Forms.DrawItemEventArgs)

        drawColorCombo(sender, e)

    End Sub
End Class
