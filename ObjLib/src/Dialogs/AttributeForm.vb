''' <summary>
''' Attribute dialog. Opened plain (ATTDEF) it defines an attribute: the Shared fields below are what the App's
''' attribute commands read, and OK puts the drawing in attribute placement (mode 2021), at a picked point or at the typed
''' one. Opened with BlockInsertSelected (attribute edit on a block insert) it lists that insert's attributes and writes
''' the edited values back.
''' </summary>
Public Class AttributeForm
    Public Shared AttributeMode As Boolean
    Public Shared AttributeName As String = ""
    Public Shared DefaultValue As String = ""
    Public Shared Promt As String = ""
    Public Shared TextStyle As TextStylesInfo
    Public Shared TextJustification As Integer
    Public Shared TextHeight As Double = 2.5
    Public Shared TextRotation As Double
    Public Shared Invisible As Boolean, Verify As Boolean, LockPosition As Boolean, Constant As Boolean
    Public Shared InsertPt As New Vector(0, 0, 0)
    Public Shared SpecifyOnScreen As Boolean = True
    ''' <summary>The block insert whose attribute values are edited; Nothing when an attribute is defined.</summary>
    Public BlockInsertSelected As BlockInsert

    Public Sub New()
        InitializeComponent()
    End Sub

    Sub LanguageSettings()
        DialogDoc.Lang(Me, "titleAttributeDefinition")
        DialogDoc.Lang(LabelTag, "labelTag")
        DialogDoc.Lang(LabelPrompt, "labelPrompt")
        DialogDoc.Lang(LabelDefault, "labelDefault")
        DialogDoc.Lang(GroupInsert, "labelInsertionPoint")
        DialogDoc.Lang(CheckSpecifyOnScreen, "labelSpecifyOnScreen")
        DialogDoc.Lang(LabelTextStyle, "labelTextStyle")
        DialogDoc.Lang(LabelHeight, "labelTextHeight")
        DialogDoc.Lang(LabelRotation, "labelRotation")
        DialogDoc.Lang(ButtonCancel, "labelCancel")
    End Sub

    Private Sub AttributeForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        If BlockInsertSelected IsNot Nothing Then
            PanelDefine.Visible = False
            GridValues.Visible = True
            Text = "Edit Attributes"
            GridValues.Rows.Clear()
            If BlockInsertSelected.Attributes IsNot Nothing Then
                For Each o As Object In BlockInsertSelected.Attributes.Values
                    Dim a As AttributeStructureShort = CType(o, AttributeStructureShort)
                    GridValues.Rows.Add(a.Name, a.DefaultValue)
                Next
            End If
            Exit Sub
        End If
        ComboTextStyle.Items.Clear()
        For Each k As Object In ActiveDoc1.TextStyles.Keys
            ComboTextStyle.Items.Add(k)
        Next
        If TextStyle IsNot Nothing AndAlso ComboTextStyle.Items.Contains(TextStyle.Name) Then
            ComboTextStyle.SelectedItem = TextStyle.Name
        ElseIf ComboTextStyle.Items.Count > 0 Then
            ComboTextStyle.SelectedIndex = 0
        End If
        TextTag.Text = AttributeName
        TextPrompt.Text = Promt
        TextDefault.Text = DefaultValue
        CheckInvisible.Checked = Invisible
        CheckConstant.Checked = Constant
        CheckVerify.Checked = Verify
        CheckLockPosition.Checked = LockPosition
        CheckSpecifyOnScreen.Checked = SpecifyOnScreen
        TextX.Text = InsertPt.X.ToString
        TextY.Text = InsertPt.Y.ToString
        TextZ.Text = InsertPt.Z.ToString
        ComboJustification.SelectedIndex = Math.Max(0, Math.Min(ComboJustification.Items.Count - 1, TextJustification))
        TextHeightBox.Text = TextHeight.ToString
        TextRotationBox.Text = TextRotation.ToString
    End Sub

    Private Sub CheckSpecifyOnScreen_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckSpecifyOnScreen.CheckedChanged
        TextX.Enabled = Not CheckSpecifyOnScreen.Checked
        TextY.Enabled = Not CheckSpecifyOnScreen.Checked
        TextZ.Enabled = Not CheckSpecifyOnScreen.Checked
    End Sub

    ''' <summary>Keeps the definition in the Shared fields; False when no tag is given.</summary>
    Public Function StoreDefinition() As Boolean
        If TextTag.Text.Trim = "" Then Return False
        AttributeName = TextTag.Text.Trim
        Promt = TextPrompt.Text
        DefaultValue = TextDefault.Text
        Invisible = CheckInvisible.Checked
        Constant = CheckConstant.Checked
        Verify = CheckVerify.Checked
        LockPosition = CheckLockPosition.Checked
        SpecifyOnScreen = CheckSpecifyOnScreen.Checked
        InsertPt = New Vector(DialogDoc.Num(TextX.Text, InsertPt.X), DialogDoc.Num(TextY.Text, InsertPt.Y), DialogDoc.Num(TextZ.Text, InsertPt.Z))
        TextJustification = Math.Max(0, ComboJustification.SelectedIndex)
        TextHeight = DialogDoc.Num(TextHeightBox.Text, TextHeight)
        TextRotation = DialogDoc.Num(TextRotationBox.Text, TextRotation)
        If ComboTextStyle.SelectedItem IsNot Nothing Then TextStyle = ActiveDoc1.TextStyles(ComboTextStyle.SelectedItem)
        Return True
    End Function

    ''' <summary>
    ''' Attribute placement: mode 2021 makes the App build the attribute definition and its tag text. With a typed point
    ''' it is placed at once; otherwise at the next point picked.
    ''' </summary>
    Public Sub PlaceAttribute()
        AttributeMode = True
        ActiveDoc1.CadPolylinePoints = New PolylineVertex(0) {}
        ActiveDoc1.DrawingMode_alt = 0
        ActiveDoc1.DrawingMode = 2021
        If SpecifyOnScreen Then
            DialogDoc.Prompt(GetStr("promptAttributePoint") & ":")
        Else
            ActiveDoc1.prosesegonder("")
        End If
    End Sub

    ''' <summary>Writes the grid's values into the insert's attributes (tag in Name, value in DefaultValue) and redraws it.</summary>
    Public Sub SaveValues()
        Dim atts As Dictionary(Of String, AttributeStructureShort) = BlockInsertSelected.Attributes
        If atts IsNot Nothing Then
            For i As Integer = 0 To Math.Min(atts.Count, GridValues.Rows.Count) - 1
                Dim a As AttributeStructureShort = atts.Values.ElementAt(i)
                a.DefaultValue = CStr(If(GridValues.Rows(i).Cells(1).Value, ""))
                atts(a.Name) = a
            Next
        End If
        DialogDoc.MakeCurrent()
        BlockInsertSelected.regen()
        DialogDoc.Repaint()
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonOK.Click
        If BlockInsertSelected IsNot Nothing Then
            GridValues.EndEdit()
            SaveValues()
            DialogResult = DialogResult.OK
            Close()
        ElseIf StoreDefinition() Then
            DialogResult = DialogResult.OK
            Close()
            PlaceAttribute()
        End If
    End Sub
    Private Sub ButtonCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonCancel.Click
        Close()
    End Sub
    Private Sub AttributeForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        lastattributeLocation = Location
    End Sub
End Class
