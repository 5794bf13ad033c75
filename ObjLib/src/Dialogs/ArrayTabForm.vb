Imports System.Runtime.InteropServices
Imports Tao.OpenGl

''' <summary>
''' Array command's ribbon page (TabArray): rectangular (rows, columns, spacing) or polar (items, fill angle, centre)
''' copies of the selection. secimListYap compiles the selection into the display list SecimList_glno; ArrayPreview
''' compiles the copies into ArrayPreview_glno, which the App draws while the array mode (1506) runs; arraybitirButton
''' makes the copies and arrayclosebutton leaves without them.
''' </summary>
Public Class ArrayTabForm
    Public ArrayPreview_glno As Integer
    Public SecimList_glno As Integer
    Public PolarCenterPoint As New Vector(0, 0, 0)
    Private MainTab As Object
    Private Ents As New List(Of Entity)
    Private Filling As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>Puts the array page into the App's ribbon tab control.</summary>
    Public Sub ArrayTabEkle(ByVal tab As Object)
        MainTab = tab
        tab.TabPages.Add(TabArray)
    End Sub

    ''' <summary>Takes the current selection as the objects to array and compiles them into SecimList_glno.</summary>
    Public Sub secimListYap()
        Ents = DialogDoc.Selected()
        Gl.glDeleteLists(SecimList_glno, 1)
        Gl.glNewList(SecimList_glno, Gl.GL_COMPILE)
        For Each ent As Entity In Ents
            ent.drawalt()
        Next
        Gl.glEndList()
    End Sub

    ''' <summary>Offsets (X, Y) and rotations (radians about PolarCenterPoint) of the copies, the original left out.</summary>
    Public Function CopyPlacements() As List(Of Vector)
        Dim l As New List(Of Vector)
        If RadioPolar.Checked Then
            Dim n As Integer = CInt(DialogDoc.Num(TextCount.Text, 1))
            Dim fill As Double = DialogDoc.Num(TextFill.Text, 360)
            If n < 2 Then Return l
            Dim stepDeg As Double = If(Math.Abs(fill) >= 360, fill / n, fill / (n - 1))
            For i As Integer = 1 To n - 1
                l.Add(New Vector(0, 0, i * stepDeg * Math.PI / 180))
            Next
        Else
            Dim rows As Integer = CInt(DialogDoc.Num(TextRows.Text, 1))
            Dim cols As Integer = CInt(DialogDoc.Num(TextColumns.Text, 1))
            Dim dy As Double = DialogDoc.Num(TextRowSpacing.Text, 0)
            Dim dx As Double = DialogDoc.Num(TextColumnSpacing.Text, 0)
            For r As Integer = 0 To rows - 1
                For c As Integer = 0 To cols - 1
                    If r <> 0 OrElse c <> 0 Then l.Add(New Vector(c * dx, r * dy, 0))
                Next
            Next
        End If
        Return l
    End Function

    ''' <summary>Compiles the preview of the copies into ArrayPreview_glno.</summary>
    Public Sub ArrayPreview()
        Filling = True
        TextCenterX.Text = PolarCenterPoint.X.ToString
        TextCenterY.Text = PolarCenterPoint.Y.ToString
        Filling = False
        Gl.glDeleteLists(ArrayPreview_glno, 1)
        Gl.glNewList(ArrayPreview_glno, Gl.GL_COMPILE)
        Gl.glColor3f(0.6F, 0.6F, 0.6F)
        Dim c As Vector = PolarCenterPoint
        For Each p As Vector In CopyPlacements()
            Gl.glPushMatrix()
            If RadioPolar.Checked Then
                Gl.glTranslated(c.X, c.Y, c.Z)
                Gl.glRotated(p.Z * 180 / Math.PI, 0, 0, 1)
                Gl.glTranslated(-c.X, -c.Y, -c.Z)
            Else
                Gl.glTranslated(p.X, p.Y, 0)
            End If
            Gl.glCallList(SecimList_glno)
            Gl.glPopMatrix()
        Next
        Gl.glEndList()
    End Sub

    ''' <summary>Makes the copies as new entities on their originals' layers (one undo step) and ends the array.</summary>
    Public Sub arraybitirButton()
        DialogDoc.MakeCurrent()
        Dim undo As Object = ActiveDoc1.UndoClass
        undo.SiraNo += 1
        For Each p As Vector In CopyPlacements()
            For Each ent As Entity In Ents
                Dim c As Entity = Nothing
                ent.Clone(c)
                H.copyentity(ent, c)
                c.Selected = False
                c.ID = GetGlID()
                c.Handle = GCHandle.ToIntPtr(GCHandle.Alloc(c))
                c._Layer.CollectionEntities.Add(c.Handle)
                If RadioPolar.Checked Then
                    c.RotateEnd(PolarCenterPoint, New Vector(0, 0, 1), p.Z)
                Else
                    c.MoveEnd(p.X, p.Y, 0)
                End If
                c.BBoxupdate()
                c.regen()
                c.BBoxupdate()
                undo.Ekle(c, c, Nothing, UndoRedoEvent.YaratmaGeriAlindi, undo.SiraNo)
            Next
        Next
        EndArray()
    End Sub

    ''' <summary>Leaves the array without copies.</summary>
    Public Sub arrayclosebutton()
        EndArray()
    End Sub

    Private Sub EndArray()
        DialogDoc.MakeCurrent()
        Gl.glDeleteLists(ArrayPreview_glno, 1)
        Gl.glDeleteLists(SecimList_glno, 1)
        For Each ent As Entity In Ents
            ent.Selected = False
        Next
        ActiveDoc1.activePage.SecilenCizgiler.Clear()
        ActiveDoc1.DrawingMode = 0
        ActiveDoc1.CadPolylinePoints = New PolylineVertex(0) {}
        If MainTab IsNot Nothing Then
            MainTab.TabPages.Remove(TabArray)
            If MainTab.TabPages.Count > 1 Then MainTab.SelectedTab = MainTab.TabPages(1)
        End If
        DialogDoc.Prompt("")
        DialogDoc.Repaint()
        If Arrayform Is Me Then Arrayform = Nothing
        Dispose()
    End Sub

    Private Sub Settings_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles RadioRect.CheckedChanged, RadioPolar.CheckedChanged, TextRows.TextChanged, TextColumns.TextChanged, TextRowSpacing.TextChanged, TextColumnSpacing.TextChanged, TextCount.TextChanged, TextFill.TextChanged, TextCenterX.TextChanged, TextCenterY.TextChanged
        If Filling OrElse MainTab Is Nothing Then Exit Sub
        PolarCenterPoint = New Vector(DialogDoc.Num(TextCenterX.Text, PolarCenterPoint.X), DialogDoc.Num(TextCenterY.Text, PolarCenterPoint.Y), PolarCenterPoint.Z)
        DialogDoc.MakeCurrent()
        ArrayPreview()
        ActiveDoc1.glControlPaint()
    End Sub

    ''' <summary>The App's array step takes the next pick as the polar centre and calls ArrayPreview.</summary>
    Private Sub ButtonPickCenter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonPickCenter.Click
        RadioPolar.Checked = True
        ActiveDoc1.KomutProseseGonderDiger(DialogDoc.ArrayCenterState)
        ActiveDoc1.ActiveGlControl.Focus()
    End Sub
    Private Sub ButtonFinish_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonFinish.Click
        arraybitirButton()
    End Sub
    Private Sub ButtonClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonClose.Click
        arrayclosebutton()
    End Sub
End Class
