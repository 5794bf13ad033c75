Imports Tao.OpenGl

''' <summary>
''' Image manager: lists the drawing's attached raster images (Class1.InstalledImages, also kept in the document's
''' InstalledImages), attaches new ones as GL textures, removes unused ones, and starts placing the chosen image with its
''' scale settings (activeImage, ImageScale/ImageScaleFix, ImageRatio, imageWidt_Height). LoadTexture is the texture
''' upload that the file readers use.
''' </summary>
Public Class ImageForm

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>Uploads an image as the GL texture named ID (into the current GL context), replacing what ID held.</summary>
    Public Shared Sub LoadTexture(ByVal img As Image, ByVal ID As Integer)
        If img Is Nothing Then Exit Sub
        Dim bmp As New Bitmap(img)
        Dim data As Imaging.BitmapData = bmp.LockBits(New Rectangle(0, 0, bmp.Width, bmp.Height), Imaging.ImageLockMode.ReadOnly, Imaging.PixelFormat.Format32bppArgb)
        Gl.glDeleteTextures(1, ID)
        Gl.glEnable(Gl.GL_TEXTURE_2D)
        Gl.glBindTexture(Gl.GL_TEXTURE_2D, ID)
        Gl.glTexImage2D(Gl.GL_TEXTURE_2D, 0, Gl.GL_RGBA, bmp.Width, bmp.Height, 0, Gl.GL_BGRA_EXT, Gl.GL_UNSIGNED_BYTE, data.Scan0)
        Gl.glTexEnvf(Gl.GL_TEXTURE_ENV, Gl.GL_TEXTURE_ENV_MODE, Gl.GL_MODULATE)
        Gl.glTexParameteri(Gl.GL_TEXTURE_2D, Gl.GL_TEXTURE_MAG_FILTER, Gl.GL_LINEAR)
        Gl.glTexParameteri(Gl.GL_TEXTURE_2D, Gl.GL_TEXTURE_MIN_FILTER, Gl.GL_LINEAR)
        bmp.UnlockBits(data)
        bmp.Dispose()
    End Sub

    Private Sub ImageForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ImageListUpdate()
    End Sub

    Public Sub ImageListUpdate()
        ListImages.Items.Clear()
        For Each o As Object In InstalledImages
            Dim s As InstalledImageStructure = CType(o, InstalledImageStructure)
            If Not s.MapImage AndAlso s.image IsNot Nothing Then ListImages.Items.Add(s.imageName)
        Next
        If activeImage IsNot Nothing AndAlso ListImages.Items.Contains(activeImage) Then
            ListImages.SelectedItem = activeImage
        ElseIf ListImages.Items.Count > 0 Then
            ListImages.SelectedIndex = 0
        End If
    End Sub

    Private Function SelectedImage() As InstalledImageStructure
        If ListImages.SelectedItem Is Nothing Then Return Nothing
        Return CType(InstalledImages(CStr(ListImages.SelectedItem)), InstalledImageStructure)
    End Function

    Private Sub ListImages_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ListImages.SelectedIndexChanged
        Dim s As InstalledImageStructure = SelectedImage()
        PictureImage.Image = If(s Is Nothing, Nothing, s.image)
        LabelSize.Text = If(s Is Nothing, "", s.image.Width & " x " & s.image.Height)
    End Sub

    ''' <summary>Attaches an image file to the drawing under its file name (made unique) as a new texture.</summary>
    Public Function AttachImage(ByVal path As String) As InstalledImageStructure
        Dim name As String = IO.Path.GetFileNameWithoutExtension(path)
        Dim n As Integer = 1
        While InstalledImages.Contains(name)
            n += 1
            name = IO.Path.GetFileNameWithoutExtension(path) & "_" & n
        End While
        Dim s As New InstalledImageStructure
        s.imageName = name
        Using img As Image = Image.FromFile(path)
            s.image = New Bitmap(img)
        End Using
        DialogDoc.MakeCurrent()
        s.ID = GetTextureID()
        InstalledImages.Add(s, name)
        Dim docImages As Collection = ActiveDoc1.InstalledImages
        If docImages IsNot InstalledImages AndAlso Not docImages.Contains(name) Then docImages.Add(s, name)
        LoadTexture(s.image, s.ID)
        ImageListUpdate()
        ListImages.SelectedItem = name
        Return s
    End Function

    ''' <summary>Takes an image out of the drawing unless an image entity still shows it.</summary>
    Public Function RemoveImage(ByVal name As String) As Boolean
        For Each ent As Entity In DialogDoc.Entities()
            If TypeOf ent Is Images AndAlso DirectCast(ent, Images)._ImageName = name Then Return False
        Next
        Dim s As InstalledImageStructure = CType(InstalledImages(name), InstalledImageStructure)
        InstalledImages.Remove(name)
        Dim docImages As Collection = ActiveDoc1.InstalledImages
        If docImages IsNot InstalledImages AndAlso docImages.Contains(name) Then docImages.Remove(name)
        DialogDoc.MakeCurrent()
        Gl.glDeleteTextures(1, s.ID)
        ImageListUpdate()
        Return True
    End Function

    ''' <summary>Makes the image the one to place and sets the placement scale; the App's attach command places it.</summary>
    Public Sub InsertImage(ByVal name As String)
        Dim s As InstalledImageStructure = CType(InstalledImages(name), InstalledImageStructure)
        activeImage = name
        ImageScaleFix = CheckScaleFix.Checked
        ImageScale = DialogDoc.Num(TextScale.Text, ImageScale)
        ImageRatio = CheckRatio.Checked
        imageWidt_Height = s.image.Width / s.image.Height
    End Sub

    Private Sub ButtonAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonAdd.Click
        Using dlg As New OpenFileDialog
            dlg.Filter = "Images|*.bmp;*.jpg;*.jpeg;*.png;*.gif;*.tif;*.tiff|All files|*.*"
            If dlg.ShowDialog(Me) = DialogResult.OK Then AttachImage(dlg.FileName)
        End Using
    End Sub
    Private Sub ButtonRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonRemove.Click
        If ListImages.SelectedItem Is Nothing Then Exit Sub
        If Not RemoveImage(CStr(ListImages.SelectedItem)) Then MessageBox.Show(Me, "The image is used in the drawing.", Text)
    End Sub
    Private Sub ButtonInsert_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonInsert.Click, ListImages.DoubleClick
        If ListImages.SelectedItem Is Nothing Then Exit Sub
        InsertImage(CStr(ListImages.SelectedItem))
        Close()
        DialogDoc.Command(DialogDoc.ImageAttachWord)
    End Sub
    Private Sub ButtonClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonClose.Click
        Close()
    End Sub
End Class
