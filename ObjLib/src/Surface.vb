' Defines the materials a ray renderer queries for colors, reflection, transparency, refraction
' and bump normals. Texture turns an image into a row-major array of ARGB doubles in 0..1, and
' Surface is the abstract contract with two implementations. ProseduralShader interpolates a
' triangle's texture coordinates in getPixelCoord, then uses them in BRDF to pick a checkerboard
' color and in GetBump to sample a BumpMap tiled by ScaleX and ScaleY. GlassShader returns a flat
' diffuse color and bends rays by the ratio of two indices of refraction. Both shaders expose
' their fields as Color and Double properties with ComponentModel attributes, converting between
' 0..1 components and 0..255 bytes.
Imports System.Drawing
Imports System.Windows.Forms

Public Class Texture
    Public FileName As String
    Public Name As String
    Public ID As Integer
    Public width As Integer
    Public height As Integer
    ''' <summary>
    ''' One row per pixel in row-major order, at index y * width + x. Columns 0 to 3 hold A, R, G
    ''' and B, each divided by 255.
    ''' </summary>
    Public BmpData(,) As Double
    ''' <summary>
    ''' Set from the caller's number by the Image constructor, or to a random value by LoadTexture.
    ''' </summary>
    Public glTexture As Integer

    Public RepeatX As Integer = 1
    Public RepeatY As Integer = 1

    ''' <summary>
    ''' Records both names, then loads the pixels through LoadTexture. rotate is passed on so the
    ''' image can be flipped before it is sampled.
    ''' </summary>
    Public Sub New(ByVal FileName As String, name1 As String, BumpMap As Boolean, bumpstrong As Double, rotate As Boolean)
        Me.Name = name1
        Me.FileName = FileName
        LoadTexture(FileName, rotate)
    End Sub
    ''' <summary>
    ''' There is no file behind this texture, so FileName takes the name. glTexture takes the
    ''' caller's number before loadimage fills BmpData.
    ''' </summary>
    Public Sub New(image As System.Drawing.Image, name1 As String, BumpMap As Boolean, textureglno As Integer, bumpstrong As Double)
        Me.Name = name1
        Me.FileName = name1
        Me.glTexture = textureglno
        loadimage(image, textureglno)
    End Sub
    ''' <summary>
    ''' Leaves BmpData as Nothing and width and height at 0 until loadimage runs.
    ''' </summary>
    Public Sub New()

    End Sub
    Public Sub LoadTexture(ByVal FileName As String, rotate As Boolean)
        ' Any failure below ends in the empty Catch with no exception reaching the caller,
        ' including errors that loadimage rethrows. BmpData then stays Nothing, or keeps whatever
        ' rows were filled before the failure.
        Try
            If System.IO.File.Exists(FileName) = False Then
                ' When the given path is missing, this looks for the same file name in the folder
                ' of Class1.ActiveDoc1's file, joined by a resource string. The new path is used
                ' only if that file exists; otherwise FromFile below fails on the original path.
                Dim NEWFileName = IO.Path.GetDirectoryName(IO.Path.GetFullPath(Class1.ActiveDoc1.FileName)) & My.Resources.Resourcesss.Bs & IO.Path.GetFileName(FileName)
                If System.IO.File.Exists(NEWFileName) Then FileName = NEWFileName
            End If

            Using img As Image = System.Drawing.Image.FromFile(FileName)
            ' Rotating 180° and then mirroring in X leaves only a vertical flip, so the bottom row
            ' becomes row 0 of BmpData.
            If rotate = True Then img.RotateFlip(RotateFlipType.Rotate180FlipX)
            ' Rnd returns a value in [0, 1), so this gives a number from 1,000,000 to 1,149,999.
            ' Math.Abs leaves it unchanged.
            Me.glTexture = (1000000 + Math.Abs(Int(Rnd() * 150000)))
            loadimage(img, glTexture)
            End Using
        Catch exp As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Copies every pixel into BmpData and sets width and height. The result is a flat array that
    ''' callers index without touching GDI+.
    ''' </summary>
    Public Sub loadimage(ByVal image As Image, textureglno As Integer)
        Try
            ' The Bitmap copy allows GetPixel on any Image subtype. It is disposed once the loop
            ' ends.
            Using resim As Bitmap = New Bitmap(image)
            ' ReDim throws away any earlier data. For example, a 4×3 image gives rows 0..11, and
            ' pixel (x=2, y=1) lands in row 1*4+2 = 6.
            ReDim BmpData(((image.Width * image.Height) - 1), 3)
            width = image.Width
            height = image.Height
            ' This counter runs through x fastest, which gives the row-major layout described on
            ' BmpData.
            Dim line As Integer = 0
            For y As Integer = 0 To image.Height - 1
                For x As Integer = 0 To image.Width - 1
                    Dim MyClr As Color = resim.GetPixel(x, y)
                    ' Division by 255.0 maps bytes to 0..1. For example, 128 becomes about 0.502.
                    BmpData(line, 0) = MyClr.A / 255.0
                    BmpData(line, 1) = MyClr.R / 255.0
                    BmpData(line, 2) = MyClr.G / 255.0
                    BmpData(line, 3) = MyClr.B / 255.0
                    line += 1
                Next
            Next
            End Using

        Catch exp As Exception
            ' Passes the original exception on. LoadTexture swallows it, but the Image constructor
            ' lets it reach its caller.
            Throw
        End Try
    End Sub

End Class

Public MustInherit Class Surface

    Public Name As String
    Public ID As Integer
    ''' <summary>
    ''' GetMaterialType in both shaders returns this enum value converted to Integer.
    ''' </summary>
    Public Type As SurfaceType
    Public BumpMap As Boolean
    ''' <summary>
    ''' In the shown code, only GlassShader's constructor sets this to True.
    ''' </summary>
    Public Freshnel As Boolean

    Public MustOverride Function GetAmbientColor() As Color3d
    Public MustOverride Function GetDiffuse() As Color3d
    Public MustOverride Function GetShinies() As Double
    Public MustOverride Function GetSpecularColor() As Color3d
    Public MustOverride Function GetRefraction(ByVal Ray As Vector, ByVal SurfaceNormal As Vector, ByVal ior1 As Double, ByVal ior2 As Double) As Vector
    Public MustOverride Function GetEmissive() As Double 'luminous level 0 lower
    Public MustOverride Function GetIor() As Double
    Public MustOverride Sub SetEmissive(ByVal Val As Double)
    Public MustOverride Function GetName() As String
    Public MustOverride Function GetSkyDomeSurface() As Boolean
    Public MustOverride Function GetBumpMap() As Boolean

    Public MustOverride Function GetAlpha() As Double
    Public MustOverride Function GetMaterialType() As Integer
    Public MustOverride Function GetReflection() As Double
    Public MustOverride Function GetDiffReflection() As Double
    Public MustOverride Function GetRoughness() As Double
    Public MustOverride Function GetMyTexture() As Texture
    Public MustOverride Function GetMyBumpMap() As BumpMap

    ''' <summary>
    ''' Returns the surface color as a Vector of R, G, B, and may report opacity through the ByRef
    ''' Alpha. u and v are barycentric weights within triinfo's triangle.
    ''' </summary>
    Public MustOverride Function BRDF(ByVal triinfo As TriInfo, ByVal u As Single, ByVal v As Single, ByRef Alpha As Single) As Vector
    ''' <summary>
    ''' Nx, Ny and Nz are the geometric normal. The perturbed normal is written to Cx, Cy and Cz,
    ''' and an implementation may leave them untouched.
    ''' </summary>
    Public MustOverride Sub GetBump(ByVal triinfo As TriInfo, ByVal u As Single, ByVal v As Single, ByVal Nx As Single, ByVal Ny As Single, ByVal Nz As Single, ByRef Cx As Single, ByRef Cy As Single, ByRef Cz As Single)
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Scale factors default to 1, which tiles the bump map once across the 0..1 texture range.
    ''' ProseduralShader.GetBump reads them through the properties.
    ''' </summary>
    Public _scalex As Double = 1
    Public _scaleY As Double = 1
    ''' <summary>
    ''' Category and Description only affect how a PropertyGrid groups and labels the property.
    ''' </summary>
    <System.ComponentModel.Category("General"), System.ComponentModel.Description("ScaleX.")>
    Public Property ScaleX As Double
        Get
            Return _scalex
        End Get
        Set(value As Double)
            _scalex = value
        End Set
    End Property
    <System.ComponentModel.Category("General"), System.ComponentModel.Description("ScaleY.")>
    Public Property ScaleY As Double
        Get
            Return _scaleY
        End Get
        Set(value As Double)
            _scaleY = value
        End Set
    End Property
End Class
''' <summary>
''' Shades from stored colors, with a checkerboard pattern from BRDF and normals from an optional
''' BumpMap.
''' </summary>
Public Class ProseduralShader
    Inherits Surface
    Public Ambient As Color3d
    Public Diffuse As Color3d
    Public Specular As Color3d
    Public AmbientFactor As Double
    Public Reflection As Double
    Public Alpha As Double
    Public Ior As Double
    Public shinees As Double
    Public Roughness As Double
    Public Emissive As Double
    Public MyTexture As Texture = Nothing
    Public MyBumpTexture As BumpMap = Nothing
    Public DiffuseReflection As Double
    Public Overrides Function GetAmbientColor() As Color3d
        Return Ambient
    End Function
    Public Overrides Function GetDiffuse() As Color3d
        Return Diffuse
    End Function
    Public Overrides Function GetSpecularColor() As Color3d
        Return Specular
    End Function
    Public SkyDomeSurface As Boolean = False
    Public Strong As Double = 1
    Public Sub New()

    End Sub
    Public Sub New(ByVal type As SurfaceType, ByVal Name As String, ByVal ambient As Color3d, ByVal diffuse As Color3d, ByVal specular As Color3d, ByVal shinees As Double, ByVal Reflection As Double, ByVal Alpha As Double, ByVal Ior As Double, ByVal TextureObj As Texture, ByVal MyBumpTextureObj As BumpMap)
        Me.Name = Name
        Me.Ambient = ambient
        Me.Diffuse = diffuse
        Me.Specular = specular
        Me.shinees = shinees
        Roughness = 0
        AmbientFactor = 0.1
        ' 1/π ≈ 0.3183, the constant factor of a Lambertian diffuse term. GetDiffReflection
        ' returns it.
        DiffuseReflection = 1 / Math.PI
        Me.Reflection = Reflection
        Me.Alpha = Alpha
        Me.Ior = Ior
        Me.Type = type
        ' Each field ends up referring to the caller's own object, not a copy, so later changes to
        ' that Texture or BumpMap show through here.
        If TextureObj Is Nothing = False Then
            MyTexture = New Texture
            MyTexture = TextureObj
        End If
        If MyBumpTextureObj Is Nothing = False Then
            MyBumpTexture = New BumpMap
            MyBumpTexture = MyBumpTextureObj
        End If
    End Sub
    ''' <summary>
    ''' Supplies no refracted direction, so callers receive Nothing.
    ''' </summary>
    Public Overrides Function GetRefraction(ByVal Ray As Vector, ByVal SurfaceNormal As Vector, ByVal ior1 As Double, ByVal ior2 As Double) As Vector
        Return Nothing
    End Function
    Public Overrides Function GetEmissive() As Double
        Return Emissive
    End Function
    Public Overrides Sub SetEmissive(ByVal val As Double)
        Emissive = val
    End Sub
    Public Overrides Function GetName() As String
        Return Name
    End Function
    Public Overrides Function GetIor() As Double
        Return Ior
    End Function
    Public Overrides Function GetSkyDomeSurface() As Boolean
        Return SkyDomeSurface
    End Function
    ''' <summary>
    ''' Returns the flag inherited from Surface. This constructor never sets it, so it stays False
    ''' unless assigned from outside.
    ''' </summary>
    Public Overrides Function GetBumpMap() As Boolean
        Return MyBase.BumpMap
    End Function
    Public Overrides Function GetAlpha() As Double
        Return Alpha
    End Function
    Public Overrides Function GetMaterialType() As Integer
        Return Type
    End Function
    Public Overrides Function GetReflection() As Double
        Return Reflection
    End Function
    Public Overrides Function GetDiffReflection() As Double
        Return DiffuseReflection
    End Function
    Public Overrides Function GetRoughness() As Double
        Return Roughness
    End Function
    Public Overrides Function GetShinies() As Double
        Return shinees
    End Function
    Public Overrides Function GetMyTexture() As Texture
        Return MyTexture
    End Function
    Public Overrides Function GetMyBumpMap() As BumpMap
        Return MyBumpTexture
    End Function
    ''' <summary>
    ''' Returns one of two colors in a checkerboard over the triangle's texture coordinates. Alpha
    ''' is reported from the _alpha property, narrowed to Single.
    ''' </summary>
    Public Overrides Function BRDF(ByVal triinfo1 As TriInfo, ByVal v As Single, ByVal u As Single, ByRef Alpha As Single) As Vector
        Alpha = _alpha

        ' There are 10 squares per unit of texture coordinate along each axis.
        Dim _wsize As Integer = 10
        ' The first weight goes in X, the second in Y, and the remainder 1 - u - v in Z.
        ' getPixelCoord relies on this layout.
        Dim coord As Vector = getPixelCoord(triinfo1, New Vector(v, u, 1 - u - v))
        ' getPixelCoord returns -v, so negating again restores the positive v direction.
        Dim yy = coord.Y * -1 * _wsize
        Dim xx = coord.X * _wsize
        ' Math.Floor rounds toward negative infinity, so squares stay the same size across zero
        ' instead of doubling there.
        Dim checkerPattern = Math.Floor(yy) + Math.Floor(xx)

        ' For an odd sum of -3, Mod gives -1, which is still nonzero, so negative cells alternate
        ' correctly. Example: coord (0.25, -0.13) gives xx 2.5 and yy 1.3, so 2+1 = 3 is odd and
        ' Diffuse is chosen. Without UVs coord is (1, 1, 1), so 10 + (-10) = 0 and Ambient is
        ' chosen.
        If checkerPattern Mod 2 <> 0 Then
            Return New Vector(Me.Diffuse.R, Me.Diffuse.G, Me.Diffuse.B)
        Else
            Return New Vector(Me.Ambient.R, Me.Ambient.G, Me.Ambient.B)
        End If
    End Function
    ''' <summary>
    ''' Interpolates the triangle's three vt entries with barycentric weights. It returns (u, -v,
    ''' 0), or (1, 1, 1) when the object has no texture coordinates or a corner index is 0.
    ''' </summary>
    Public Function getPixelCoord(ByVal triinfo1 As TriInfo, uvCoord As Vector) As Vector

        If triinfo1.Obje.vt.Count > 0 Then
            Dim p1 As Integer = triinfo1.p1
            Dim p2 As Integer = triinfo1.p2
            Dim p3 As Integer = triinfo1.p3
            ' An index of 0 is treated as "no texture coordinate" for that corner, and the whole
            ' lookup falls back to (1, 1, 1).
            If (p1 = 0 Or p2 = 0 Or p3 = 0) Then Return New Vector(1, 1, 1)


            Dim v1 As Double() = triinfo1.Obje.vt(p1)
            Dim v2 As Double() = triinfo1.Obje.vt(p2)
            Dim v3 As Double() = triinfo1.Obje.vt(p3)

            ' uvCoord is a vector whos Z, X, Y equivelant to u, v, w. These values done here.

            Dim nu As Double = (uvCoord.Z * v1(0)) + (uvCoord.X * v2(0)) + (uvCoord.Y * v3(0))
            ' Example: with weights X=0.2, Y=0.3, Z=0.5 and vt (0,0), (1,0), (0,1) for p1, p2, p3,
            ' nu = 0.2 and nv = 0.3.
            Dim nv As Double = (uvCoord.Z * v1(1)) + (uvCoord.X * v2(1)) + (uvCoord.Y * v3(1))

            ' v is negated here; BRDF and GetBump's row lookup depend on this sign.
            Return New Vector(nu, -nv, 0)
        Else
            Return New Vector(1, 1, 1)
        End If

    End Function
    ''' <summary>
    ''' Needs MyBumpTexture to be set, since every step below reads it. It samples the bump map at
    ''' the interpolated coordinates and moves the sampled normal from the triangle's frame into
    ''' world space.
    ''' </summary>
    Public Overrides Sub GetBump(ByVal triinfo1 As TriInfo, ByVal u As Single, ByVal v As Single, ByVal Nx As Single, ByVal Ny As Single, ByVal Nz As Single, ByRef Cx As Single, ByRef Cy As Single, ByRef Cz As Single)
        Dim coord As Vector = getPixelCoord(triinfo1, New Vector(u, v, 1 - v - u))

        Dim _scalex As Double = ScaleX
        Dim _scaleY As Double = ScaleY
        ' Converting to Integer rounds to nearest. Example: width 256, ScaleX 2, coord.X 0.75
        ' gives b = 384.
        Dim b As Integer = coord.X * (Me.MyBumpTexture.width * _scalex)
        Dim c As Integer = coord.Y * (Me.MyBumpTexture.height * _scaleY)
        ' Wraps b into 0..width-1 using the fractional part of b/width. 384/256 = 1.5 leaves
        ' 0.5*256 = 128. Int floors, so negative values wrap forward: c = -64 with height 256
        ' gives -0.25 - (-1) = 0.75, so 192.
        b = ((b / Me.MyBumpTexture.width) - Int(b / Me.MyBumpTexture.width)) * Me.MyBumpTexture.width
        c = ((c / Me.MyBumpTexture.height) - Int(c / Me.MyBumpTexture.height)) * Me.MyBumpTexture.height
        ' This is the row-major index into BumpData, matching the pixel order that Texture uses.
        Dim offset As Integer = b + (c * Me.MyBumpTexture.width)

        Dim array As Vector = Me.MyBumpTexture.BumpData(offset).norm()
        ' The sampled normal's X, Y and Z weight rotx, roty and the geometric normal, which act as
        ' the tangent frame's three axes. The sum is then normalized.
        Dim pp As Vector = New Vector((triinfo1.rotx.X * array.X) + (triinfo1.roty.X * array.Y) + (Nx * array.Z), (triinfo1.rotx.Y * array.X) + (triinfo1.roty.Y * array.Y) + (Ny * array.Z), (triinfo1.rotx.Z * array.X) + (triinfo1.roty.Z * array.Y) + (Nz * array.Z)).norm()

        ' A sampled normal perpendicular to N makes the result its negated tangent-space value.
        ' Any other case uses the transformed pp.
        If array.dot_product(New Vector(Nx, Ny, Nz), array) = 0 Then
            Cx = (array.X * -1)
            Cy = (array.Y * -1)
            Cz = (array.Z * -1)
        Else
            Cx = pp.X
            Cy = pp.Y
            Cz = pp.Z
            ' If every component is zero, the result falls back to (0, 0, 1).
            If Cx = 0 And Cy = 0 And Cz = 0 Then
                Cx = 0
                Cy = 0
                Cz = 1
            End If
        End If

    End Sub
    ''' COLOR
    <System.ComponentModel.Category("Color"), System.ComponentModel.Description("True color of the object.")> _
    Public Property Ambient_Color() As System.Drawing.Color
        Get
            ' Components are multiplied back to 0..255 and rounded to Integer. A component outside
            ' 0..1 makes Color.FromArgb throw an ArgumentException.
            Return Color.FromArgb(Ambient.R * 255, Ambient.G * 255, Ambient.B * 255)
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' The Color's alpha is dropped. VB's / gives a Double, so 128 becomes about 0.502.
            Ambient = New Color3d(Value.R / 255, Value.G / 255, Value.B / 255)
        End Set
    End Property
    <System.ComponentModel.Category("General"), System.ComponentModel.Description("True color of the object.")> _
    Public Property Diffuse_Color() As System.Drawing.Color
        Get
            Return Color.FromArgb(Diffuse.R * 255, Diffuse.G * 255, Diffuse.B * 255)
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Diffuse = New Color3d(Value.R / 255, Value.G / 255, Value.B / 255)
        End Set
    End Property
    <System.ComponentModel.Category("Specular"), System.ComponentModel.Description("True color of the object.")> _
    Public Property Specular_Color() As System.Drawing.Color
        Get
            Return Color.FromArgb(Specular.R * 255, Specular.G * 255, Specular.B * 255)
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Specular = New Color3d(Value.R / 255, Value.G / 255, Value.B / 255)
        End Set
    End Property
    <System.ComponentModel.Category("Specular"), System.ComponentModel.Description("True color of the object.")> _
    Public Property Specular_Roughness() As Double
        Get
            Return Roughness
        End Get
        Set(ByVal Value As Double)
            Roughness = Value
        End Set
    End Property
    <System.ComponentModel.Category("Reflection"), System.ComponentModel.Description("True color of the object.")> _
    Public Property _Reflection() As Double
        Get
            Return Reflection
        End Get
        Set(ByVal Value As Double)
            Reflection = Value
        End Set
    End Property
    <System.ComponentModel.Category("Other"), System.ComponentModel.Description("True color of the object.")> _
    Public Property _alpha() As Double
        Get
            ' BRDF reads opacity through this property.
            Return Alpha
        End Get
        Set(ByVal Value As Double)
            Alpha = Value
        End Set
    End Property
    <System.ComponentModel.Category("other"), System.ComponentModel.Description("True color of the object.")> _
    Public Property _diffuseRefl() As Double
        Get
            Return DiffuseReflection
        End Get
        Set(ByVal Value As Double)
            DiffuseReflection = Value
        End Set
    End Property
End Class
''' <summary>
''' A transparent material with no texture or bump mapping whose main work is GetRefraction.
''' </summary>
Public Class GlassShader
    Inherits Surface

    Public Ambient As Color3d
    Public Diffuse As Color3d
    Public Specular As Color3d
    Public AmbientFactor As Double
    Public Reflection As Double
    Public Alpha As Double
    Public Ior As Double
    Public shinees As Double
    Public Roughness As Double
    Public Strong As Double = 1
    ''' <summary>
    ''' Always returns Diffuse and never assigns Alpha, so the caller's value is left unchanged.
    ''' </summary>
    Public Overrides Function BRDF(ByVal triinfo As TriInfo, ByVal v As Single, ByVal u As Single, ByRef Alpha As Single) As Vector
        Return New Vector(Me.Diffuse.R, Me.Diffuse.G, Me.Diffuse.B)
    End Function
    ''' <summary>
    ''' Empty on purpose for this material: Cx, Cy and Cz keep whatever values the caller passed in.
    ''' </summary>
    Public Overrides Sub GetBump(ByVal triinfo1 As TriInfo, ByVal u As Single, ByVal v As Single, ByVal Nx As Single, ByVal Ny As Single, ByVal Nz As Single, ByRef Cx As Single, ByRef Cy As Single, ByRef Cz As Single)

    End Sub
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Ambient is not assigned here, and TextureObj is not stored.
    ''' </summary>
    Public Sub New(ByVal type As SurfaceType, ByVal Name As String, ByVal diffuse As Color3d, ByVal specular As Color3d, ByVal shinees As Double, ByVal Reflection As Double, ByVal Alpha As Double, ByVal Ior As Double, ByVal TextureObj As Texture)
        Me.Name = Name
        Me.Diffuse = diffuse
        Me.Specular = specular
        Me.shinees = shinees
        Roughness = 0
        Me.Reflection = Reflection
        Me.Alpha = Alpha
        Me.Ior = Ior
        Me.Type = type
        AmbientFactor = 0.1
        Freshnel = True
    End Sub
    Public Overrides Function GetAmbientColor() As Color3d
        Return Ambient
    End Function
    Public Overrides Function GetDiffuse() As Color3d
        Return Diffuse
    End Function
    Public Overrides Function GetSpecularColor() As Color3d
        Return Specular
    End Function
    ''' <summary>
    ''' Bends Ray by Snell's law using n = ior1/ior2. The formula treats Ray and SurfaceNormal as
    ''' unit vectors, since cosI is only a cosine when they are.
    ''' </summary>
    Public Overrides Function GetRefraction(ByVal Ray As Vector, ByVal SurfaceNormal As Vector, ByVal ior1 As Double, ByVal ior2 As Double) As Vector
        Dim refractDirection As Vector
        Dim n = ior1 / ior2
        ' Ray points toward the surface against the normal, so the negation makes cosI positive.
        Dim cosI = -SurfaceNormal.dot_product(SurfaceNormal, Ray)
        ' This is 1 - n²·sin²(incidence), the squared cosine of the refraction angle.
        Dim sinT2 = 1.0 - n * n * (1.0 - cosI * cosI)
        ' A negative value is the case where Snell's law gives no transmitted ray. Its sign is
        ' flipped so that Sqrt still gets a non-negative input and a direction is returned.
        If sinT2 < 0 Then
            sinT2 = -sinT2
        End If
        ' When leaving a denser medium, Ray and the result are both negated around the same
        ' formula.
        If ior1 > ior2 Then
            refractDirection = ((Ray * -1 * n + SurfaceNormal * (n * cosI - Math.Sqrt(sinT2))).norm()) * -1
        Else
            ' Example: ior 1 to 1.5 gives n ≈ 0.667. With Ray = -N, cosI = 1 and sinT2 = 1, so the
            ' result is -0.667N - 0.333N = -N and the ray passes straight through.
            refractDirection = ((Ray * n + SurfaceNormal * (n * cosI - Math.Sqrt(sinT2))).norm())
        End If
        Return refractDirection
    End Function
    ''' <summary>
    ''' Glass never emits light, and SetEmissive below ignores its argument.
    ''' </summary>
    Public Overrides Function GetEmissive() As Double
        Return 0
    End Function
    Public Overrides Function GetName() As String
        Return Name
    End Function
    Public Overrides Sub SetEmissive(ByVal val As Double)

    End Sub
    Public Overrides Function GetIor() As Double
        Return Ior
    End Function
    Public Overrides Function GetSkyDomeSurface() As Boolean
        Return False
    End Function
    Public Overrides Function GetBumpMap() As Boolean
        Return False
    End Function
    Public Overrides Function GetAlpha() As Double
        Return Alpha
    End Function
    Public Overrides Function GetMaterialType() As Integer
        Return Type
    End Function
    Public Overrides Function GetReflection() As Double
        Return Reflection
    End Function
    ''' <summary>
    ''' Glass has no diffuse part, so it returns 0 where ProseduralShader defaults to 1/π.
    ''' </summary>
    Public Overrides Function GetDiffReflection() As Double
        Return 0
    End Function
    Public Overrides Function GetRoughness() As Double
        Return Roughness
    End Function
    Public Overrides Function GetShinies() As Double
        Return shinees
    End Function
    Public Overrides Function GetMyTexture() As Texture
        Return Nothing
    End Function
    Public Overrides Function GetMyBumpMap() As BumpMap
        Return Nothing
    End Function
    ''' COLOR
    <System.ComponentModel.Category("Color"), System.ComponentModel.Description("True color of the object.")> _
    Public Property Ambient_Color() As System.Drawing.Color
        Get
            ' Ambient is only set through this property's setter, since the constructor leaves it
            ' unassigned.
            Return Color.FromArgb(Ambient.R * 255, Ambient.G * 255, Ambient.B * 255)
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Ambient = New Color3d(Value.R / 255, Value.G / 255, Value.B / 255)
        End Set
    End Property
    <System.ComponentModel.Category("General"), System.ComponentModel.Description("True color of the object.")> _
    Public Property Diffuse_Color() As System.Drawing.Color
        Get
            Return Color.FromArgb(Diffuse.R * 255, Diffuse.G * 255, Diffuse.B * 255)
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Diffuse = New Color3d(Value.R / 255, Value.G / 255, Value.B / 255)
        End Set
    End Property
    <System.ComponentModel.Category("Specular"), System.ComponentModel.Description("True color of the object.")> _
    Public Property Specular_Color() As System.Drawing.Color
        Get
            Return Color.FromArgb(Specular.R * 255, Specular.G * 255, Specular.B * 255)
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Specular = New Color3d(Value.R / 255, Value.G / 255, Value.B / 255)
        End Set
    End Property
    <System.ComponentModel.Category("Specular"), System.ComponentModel.Description("True color of the object.")> _
    Public Property Specular_Roughness() As Double
        Get
            Return Roughness
        End Get
        Set(ByVal Value As Double)
            Roughness = Value
        End Set
    End Property
    <System.ComponentModel.Category("Reflection"), System.ComponentModel.Description("True color of the object.")> _
    Public Property _Reflection() As Double
        Get
            Return Reflection
        End Get
        Set(ByVal Value As Double)
            Reflection = Value
        End Set
    End Property
    <System.ComponentModel.Category("Other"), System.ComponentModel.Description("True color of the object.")> _
    Public Property _alpha() As Double
        Get
            Return Alpha
        End Get
        Set(ByVal Value As Double)
            Alpha = Value
        End Set
    End Property
    <System.ComponentModel.Category("other"), System.ComponentModel.Description("True color of the object.")> _
    Public Property _ior() As Double
        Get
            Return Ior
        End Get
        Set(ByVal Value As Double)
            Ior = Value
        End Set
    End Property
End Class
