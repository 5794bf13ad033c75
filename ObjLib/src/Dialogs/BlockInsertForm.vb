''' <summary>
''' Insert dialog: picks a block of the drawing, its insertion point, scale and rotation, each typed or "specify
''' on-screen". The choice is kept in Shared fields that the App's insert command reads (BlockName, InsertScreen/BasePt,
''' ScaleScreen/BlkScaleX-Z, RotationScreen/BlkAngle in degrees); OK starts that command.
''' </summary>
Public Class BlockInsertForm
    ''' <summary>
    ''' An empty name means no block was chosen, and OK then starts no command. Being Shared, these
    ''' fields keep the last choices for the next time the dialog opens.
    ''' </summary>
    Public Shared BlockName As String = ""
    Public Shared InsertScreen As Boolean = True
    Public Shared BasePt As New Vector(0, 0, 0)
    Public Shared ScaleScreen As Boolean = False
    Public Shared RotationScreen As Boolean = False
    Public Shared BlkScaleX As Double = 1, BlkScaleY As Double = 1, BlkScaleZ As Double = 1
    Public Shared BlkAngle As Double = 0

    Public Sub New()
        InitializeComponent()
    End Sub

    Sub LanguageSettings()
        DialogDoc.Lang(Me, "titleInsertBlock")
        DialogDoc.Lang(LabelName, "labelName")
        DialogDoc.Lang(GroupInsert, "labelInsertionPoint")
        DialogDoc.Lang(GroupScale, "labelScale")
        DialogDoc.Lang(GroupRotation, "labelRotation")
        DialogDoc.Lang(LabelAngle, "labelAngle")
        ' The three "specify on-screen" check boxes share one language key.
        For Each c As CheckBox In New CheckBox() {CheckInsertScreen, CheckScaleScreen, CheckRotationScreen}
            DialogDoc.Lang(c, "labelSpecifyOnScreen")
        Next
        DialogDoc.Lang(ButtonCancel, "labelCancel")
    End Sub

    ''' <summary>Fills the block list from the active drawing and selects BlockName when the drawing has it.</summary>
    Public Sub BlockListUpdate()
        ComboBlocks.Items.Clear()
        For Each n As String In DialogDoc.BlockNames()
            ComboBlocks.Items.Add(n)
        Next
        ' The previous block stays selected while the drawing still has it; otherwise the first
        ' block is chosen. With no blocks nothing is selected, and ApplySettings stores an empty
        ' name.
        If ComboBlocks.Items.Contains(BlockName) Then
            ComboBlocks.SelectedItem = BlockName
        ElseIf ComboBlocks.Items.Count > 0 Then
            ComboBlocks.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' The check boxes are set before EnableBoxes runs. Setting Checked raises CheckedChanged only
    ''' when the value changes, so the explicit call makes the text boxes match in every case.
    ''' </summary>
    Private Sub BlockInsertForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        BlockListUpdate()
        CheckInsertScreen.Checked = InsertScreen
        TextX.Text = BasePt.X.ToString
        TextY.Text = BasePt.Y.ToString
        TextZ.Text = BasePt.Z.ToString
        CheckScaleScreen.Checked = ScaleScreen
        TextScaleX.Text = BlkScaleX.ToString
        TextScaleY.Text = BlkScaleY.ToString
        TextScaleZ.Text = BlkScaleZ.ToString
        CheckRotationScreen.Checked = RotationScreen
        TextAngle.Text = BlkAngle.ToString
        EnableBoxes()
    End Sub

    ''' <summary>
    ''' A text box is disabled while its value is to be taken on screen. Its text is still stored by
    ''' ApplySettings.
    ''' </summary>
    Private Sub EnableBoxes() Handles CheckInsertScreen.CheckedChanged, CheckScaleScreen.CheckedChanged, CheckRotationScreen.CheckedChanged
        For Each t As TextBox In New TextBox() {TextX, TextY, TextZ}
            t.Enabled = Not CheckInsertScreen.Checked
        Next
        For Each t As TextBox In New TextBox() {TextScaleX, TextScaleY, TextScaleZ}
            t.Enabled = Not CheckScaleScreen.Checked
        Next
        TextAngle.Enabled = Not CheckRotationScreen.Checked
    End Sub

    ''' <summary>Writes the dialog into the Shared fields the insert command reads.</summary>
    Public Sub ApplySettings()
        BlockName = If(ComboBlocks.SelectedItem Is Nothing, "", CStr(ComboBlocks.SelectedItem))
        InsertScreen = CheckInsertScreen.Checked
        ' Each number is read with DialogDoc.Num, which also receives the field's previous value.
        BasePt = New Vector(DialogDoc.Num(TextX.Text, BasePt.X), DialogDoc.Num(TextY.Text, BasePt.Y), DialogDoc.Num(TextZ.Text, BasePt.Z))
        ScaleScreen = CheckScaleScreen.Checked
        BlkScaleX = DialogDoc.Num(TextScaleX.Text, BlkScaleX)
        BlkScaleY = DialogDoc.Num(TextScaleY.Text, BlkScaleY)
        BlkScaleZ = DialogDoc.Num(TextScaleZ.Text, BlkScaleZ)
        RotationScreen = CheckRotationScreen.Checked
        BlkAngle = DialogDoc.Num(TextAngle.Text, BlkAngle)
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonOK.Click
        ' The settings are stored before the dialog closes, because the insert command reads them
        ' from the Shared fields.
        ApplySettings()
        Close()
        ' The dialog is closed before the command starts, so it is gone when the drawing takes the
        ' on-screen input.
        If BlockName <> "" Then DialogDoc.Command(DialogDoc.PlaceBlockWord)
    End Sub
    Private Sub ButtonCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonCancel.Click
        Close()
    End Sub
End Class
