Imports ObjLib

''' <summary>
''' Options of the active profile (Class1.ActiveGlobalSettings: display, files, drafting, selection) and the grid
''' spacing of the drawing given to DialogClass.Degerata. OK writes them back, stores the profiles file beside the
''' program, restarts or stops the automatic save and applies the settings to the drawing.
''' </summary>
Public Class FormOptions
    ''' <summary>
    ''' The leading backslash is needed because the name is appended straight onto
    ''' Application.StartupPath.
    ''' </summary>
    Private Const ProfilesFile As String = "\profiles.dat"
    ''' <summary>Set once the automatic-save timer has its Tick handler, so that it is not attached twice.</summary>
    Private Shared timerHooked As Boolean
    ''' <summary>
    ''' This is the working profile. Load fills it from Class1.ActiveGlobalSettings, and only OK
    ''' assigns it back, so Cancel leaves the active settings untouched.
    ''' </summary>
    Private profile As GlobalSettingsStructure

    Private Sub FormOptions_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        profile = Class1.ActiveGlobalSettings
        With profile
            ButtonBackground.BackColor = ToColor(.Window_2D_Model_Space.background)
            ButtonCrosshair.BackColor = ToColor(.Window_2D_Model_Space.crosshair)
            SetValue(NumericCrosshairSize, .Window_Cursor_CrosshairSize)
            SetValue(NumericArcSegments, .Window_DisplayResArcSegment)
            SetValue(NumericPolySegments, .Window_DisplayResPolyCurveSegment)
            CheckAutoSave.Checked = .File_Safety_AutomaticSave
            SetValue(NumericSaveMinutes, .File_Safety_EverMinutes)
            CheckBackup.Checked = .File_Safety_CreateBackupEverySave
            TextBackupExt.Text = .File_Safety_BackupExtention
            CheckSnapMarker.Checked = .Drafting_SnapSetting_Marker
            CheckMagnet.Checked = .Drafting_SnapSetting_Magnet
            SetValue(NumericSnapBox, .Drafting_SnapBoxSize)
            SetValue(NumericAperture, .Drafting_SnapApertureSize)
            SetValue(NumericPickbox, .Selection_PickboxSize)
            SetValue(NumericGripSize, .Selection_GripSize)
        End With
        ' ActiveDoc1 is used late-bound as Object. With no open document the grid group is
        ' disabled, and its boxes keep their designer values.
        Dim doc As Object = DialogClass.ActiveDoc1
        GroupGrid.Enabled = doc IsNot Nothing
        If doc IsNot Nothing Then
            SetValue(NumericGridX, doc.GRID_SIZE.X)
            SetValue(NumericGridY, doc.GRID_SIZE.Y)
        End If
        NumericSaveMinutes.Enabled = CheckAutoSave.Checked
    End Sub

    ''' <summary>
    ''' NumericUpDown.Value throws outside Minimum..Maximum, so the value is clamped first. For
    ''' example, a stored 0 in a box with Minimum 1 shows as 1.
    ''' </summary>
    Private Shared Sub SetValue(ByVal box As NumericUpDown, ByVal value As Double)
        box.Value = CDec(Math.Min(Math.Max(value, box.Minimum), box.Maximum))
    End Sub

    ''' <summary>Profile colours hold 0 to 1 per channel.</summary>
    Private Shared Function ToColor(ByVal v As Vector) As Color
        ' Each channel is expected to be between 0 and 1, and is scaled to 0–255. For example, 0.5
        ' gives CInt(127.5) = 128 under banker's rounding.
        Return Color.FromArgb(CInt(v.X * 255), CInt(v.Y * 255), CInt(v.Z * 255))
    End Function

    Private Shared Function ToVector(ByVal c As Color) As Vector
        ' This is floating-point division, so 128 becomes about 0.502. A colour read and written
        ' unchanged can therefore drift slightly from its stored value.
        Return New Vector(c.R / 255, c.G / 255, c.B / 255)
    End Function

    ''' <summary>
    ''' Both colour buttons share this handler. The chosen colour is kept only in the button's
    ''' BackColor until OK reads it back.
    ''' </summary>
    Private Sub ColorButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonBackground.Click, ButtonCrosshair.Click
        Dim button As Button = CType(sender, Button)
        Using dlg As New ColorDialog With {.Color = button.BackColor, .FullOpen = True}
            If dlg.ShowDialog(Me) = DialogResult.OK Then button.BackColor = dlg.Color
        End Using
    End Sub

    Private Sub CheckAutoSave_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckAutoSave.CheckedChanged
        NumericSaveMinutes.Enabled = CheckAutoSave.Checked
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonOK.Click
        With profile
            .Window_2D_Model_Space.background = ToVector(ButtonBackground.BackColor)
            .Window_2D_Model_Space.crosshair = ToVector(ButtonCrosshair.BackColor)
            .Window_Cursor_CrosshairSize = NumericCrosshairSize.Value
            .Window_DisplayResArcSegment = NumericArcSegments.Value
            .Window_DisplayResPolyCurveSegment = NumericPolySegments.Value
            .File_Safety_AutomaticSave = CheckAutoSave.Checked
            .File_Safety_EverMinutes = NumericSaveMinutes.Value
            .File_Safety_CreateBackupEverySave = CheckBackup.Checked
            .File_Safety_BackupExtention = TextBackupExt.Text
            .Drafting_SnapSetting_Marker = CheckSnapMarker.Checked
            .Drafting_SnapSetting_Magnet = CheckMagnet.Checked
            .Drafting_SnapBoxSize = NumericSnapBox.Value
            .Drafting_SnapApertureSize = NumericAperture.Value
            .Selection_PickboxSize = NumericPickbox.Value
            .Selection_GripSize = NumericGripSize.Value
        End With
        ' The active settings are replaced first, then saved to disk, and then the automatic save
        ' is updated from the same profile.
        Class1.ActiveGlobalSettings = profile
        StoreProfile()
        UpdateAutoSave()

        Dim doc As Object = DialogClass.ActiveDoc1
        If doc IsNot Nothing Then
            ' Only X and Y come from the dialog, and the document's existing Z is kept.
            doc.GRID_SIZE = New Vector(NumericGridX.Value, NumericGridY.Value, doc.GRID_SIZE.Z)
            doc.UpdateGlobalValues()
            doc.cursorsizeupdate()
            doc.glControlPaint()
            doc.savebackgroundimage()
        End If
        DialogResult = DialogResult.OK
        Close()
    End Sub

    ''' <summary>Puts the profile back in its place in GlobalSettingsCollection (keyed by name) and writes the collection to the profiles file.</summary>
    Private Sub StoreProfile()
        ' A missing collection is created, so the first save writes a file holding just this
        ' profile.
        If Class1.GlobalSettingsCollection Is Nothing Then Class1.GlobalSettingsCollection = New Collection
        Dim profiles As Collection = Class1.GlobalSettingsCollection
        Dim place As Integer = 0
        ' Collection indexes are 1-based. Keys are unique, so at most one entry matches the
        ' profile's name.
        For i As Integer = 1 To profiles.Count
            If CType(profiles(i), GlobalSettingsStructure).Name = profile.Name Then place = i
        Next
        ' The profile is re-inserted where the old entry was. For A, B, C, editing B gives place
        ' 2, the remove, then Add before C, giving A, B, C again. Editing C gives place 3, which
        ' is past the new count of 2, so C is appended at the end.
        If place > 0 Then profiles.Remove(place)
        If place > 0 AndAlso place <= profiles.Count Then
            profiles.Add(profile, profile.Name, place)
        Else
            profiles.Add(profile, profile.Name)
        End If
        ' FileMode.Create overwrites the whole file, and the complete collection is serialized
        ' each time.
        Using fs As New IO.FileStream(Application.StartupPath & ProfilesFile, IO.FileMode.Create)
            Dim bf As New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            bf.Serialize(fs, profiles)
        End Using
    End Sub

    Private Sub UpdateAutoSave()
        ' timerHooked is Shared, so it carries over between dialog instances. A timer that is
        ' already running is taken as already having its handler.
        If Class1.TimerSave.Enabled Then timerHooked = True
        If Not profile.File_Safety_AutomaticSave Then
            Class1.TimerSave.Enabled = False
        ElseIf timerHooked Then
            ' The minutes are converted to milliseconds. For example, 5 minutes gives 300000.
            Class1.TimerSave.Interval = profile.File_Safety_EverMinutes * 60 * 1000
            Class1.TimerSave.Enabled = True
        Else
            ' SaveFileStart is called only the first time, and after that the timer is just
            ' re-enabled, so the Tick handler is not attached twice.
            Class1.SaveFileStart(profile)
            timerHooked = True
        End If
    End Sub

    ''' <summary>
    ''' Nothing is written back, and the profile file and timer stay as they were.
    ''' </summary>
    Private Sub ButtonCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonCancel.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub
End Class
