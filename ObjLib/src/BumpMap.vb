''' <summary>
''' Builds a per-pixel normal map from an image's brightness, stored row by row in BumpData at index
''' x + y * width. LoadTexture first tries the given path. If that file is missing, it tries the
''' same file name in the folder of ActiveDoc1.ProjeAdi, then passes the image to loadimage. Any
''' exception in either method is caught and dropped. loadimage first writes each pixel's Rec. 709
''' luminance times bumpStrong into X, so white at strength 2 gives 2.0 and pure red gives 0.4252.
''' It then replaces each entry with the normalized mean of four CalcNormal results built from the
''' point and its four neighbours, reusing the centre's stored value past an image edge.
''' </summary>
Public Class BumpMap
    Public FileName As String
    Public Name As String
    Public ID As Integer
    Public width As Integer
    Public height As Integer
    Public BumpData() As Vector

#Region "Constructors"
    Public Sub New(ByVal FileName As String, name1 As String, ByVal bumpstrong As Double)
        Me.Name = name1
        Me.FileName = FileName
        LoadTexture(FileName, bumpstrong)
    End Sub
    Public Sub New(ByVal image As System.Drawing.Image, name1 As String, ByVal bumpstrong As Double)
        Me.Name = name1
        Me.FileName = name1
        loadimage(image, bumpstrong)
    End Sub
    Public Sub New()
    End Sub
#End Region
    Public Sub LoadTexture(ByVal FileName As String, bumpStrong As Double)
        Try
            Dim image As System.Drawing.Image
            If Not System.IO.File.Exists(FileName) Then
                Dim strnewFileName As String = System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(ActiveDoc1.ProjeAdi)) & ada.adp.Bd() & System.IO.Path.GetFileName(FileName)
                If System.IO.File.Exists(strnewFileName) Then
                    FileName = strnewFileName
                End If
            End If

            image = System.Drawing.Image.FromFile(FileName)
            loadimage(image, bumpStrong)
            image.Dispose()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Resmin buyuk olmasi cok zaman aliyor. Daha sonra ilk buyuk hali de saklanabilir.
    ''' Ancak bu cok bellek oyun olusturacaktir.
    ''' </summary>
    ''' <param name="image">Bump Resmimiz</param>
    ''' <param name="bumpStrong">Bump Gucu</param>
    Public Sub loadimage(ByVal image As System.Drawing.Image, bumpStrong As Double)
        Try
            Dim bmp1 As New System.Drawing.Bitmap(image)
            ReDim BumpData(image.Width * image.Height - 1)

            width = image.Width
            height = image.Height
            ' Save the height values in the bump map.
            Dim xp As Integer = 0
            For y As Integer = 0 To (image.Height - 1)
                For x As Integer = 0 To (image.Width - 1)
                    Dim p As Color = bmp1.GetPixel(x, y)
                    Dim hf As Double = ((p.R * 0.2126) + (p.G * 0.7152) + (p.B * 0.0722)) / 255
                    xp = x + (y * image.Width)
                    BumpData(xp).X = bumpStrong * hf
                Next x
            Next y
            ' Make a normal map.
            xp = 0
            For y As Integer = 0 To (image.Height - 1)
                For x As Integer = 0 To (image.Width - 1)
                    xp = x + (y * image.Width)

                    Dim p0 As New Vector(x, y, BumpData(xp).X)

                    Dim p1, p2, p3, p4 As Vector
                    If (x > 0) Then
                        Dim xp2 As Integer = (x - 1) + (y * image.Width)
                        p1 = New Vector(x - 1, y, BumpData(xp2).X)
                    Else
                        Dim xp2 As Integer = (x) + (y * image.Width)
                        p1 = New Vector(x - 1, y, BumpData(xp2).X)
                    End If
                    If (x < (image.Width - 1)) Then
                        Dim xp2 As Integer = (x + 1) + (y * image.Width)
                        p2 = New Vector(x + 1, y, BumpData(xp2).X)
                    Else
                        Dim xp2 As Integer = (x) + (y * image.Width)
                        p2 = New Vector(x + 1, y, BumpData(xp2).X)
                    End If
                    If (y > 0) Then
                        Dim xp2 As Integer = (x) + ((y - 1) * image.Width)
                        p3 = New Vector(x, y - 1, BumpData(xp2).X)
                    Else
                        Dim xp2 As Integer = (x) + (y * image.Width)
                        p3 = New Vector(x, y - 1, BumpData(xp2).X)
                    End If
                    If (y < (image.Height - 1)) Then
                        Dim xp2 As Integer = (x) + ((y + 1) * image.Width)
                        p4 = New Vector(x, y + 1, BumpData(xp2).X)
                    Else
                        Dim xp2 As Integer = (x) + (y * image.Width)
                        p4 = New Vector(x, y + 1, BumpData(xp2).X)
                    End If

                    Dim norm1 As Vector = CalcNormal(p1, p3, p0)
                    Dim norm2 As Vector = CalcNormal(p3, p2, p0)
                    Dim norm3 As Vector = CalcNormal(p2, p4, p0)
                    Dim norm4 As Vector = CalcNormal(p4, p1, p0)

                    BumpData(xp) = ((norm1 + norm2 + norm3 + norm4) / 4).norm()

                    xp += 1
                Next x

            Next y
            bmp1.Dispose()
            bmp1 = Nothing
        Catch ex As Exception
        End Try
    End Sub
End Class
