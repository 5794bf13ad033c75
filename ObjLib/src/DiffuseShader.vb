' Stores one surface material's colours and coefficients and answers the Surface overrides that a
' renderer queries at a hit point. BRDF returns either the flat Diffuse colour or a texel from
' MyTexture, and GetBump reads a normal from MyBumpTexture and turns it into the triangle's frame.
' Both pass the hit's barycentric weights through getPixelCoord, which blends the object's vt
' texture coordinates, and then wrap the result into the image. The Color and Double properties
' expose the fields to a property grid, converting between 0–255 channels and the 0–1 values held
' in Color3d.
Imports DotNetCoords
Imports OpenTK.Graphics.OpenGL
Partial Public Class DiffuseShader

    Inherits Surface
    ''' <summary>
    ''' Channels are kept in the 0–1 range, and the Color properties below scale them by 255.
    ''' </summary>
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
    Sub New()

    End Sub
    Sub New(ByVal type As SurfaceType,
            ByVal Name As String,
            ByVal ambient As Color3d,
            ByVal diffuse As Color3d,
            ByVal specular As Color3d,
            ByVal shinees As Double,
            ByVal Reflection As Double,
            ByVal Alpha As Double,
            ByVal Ior As Double,
            ByVal TextureObj As Texture,
            ByVal MyBumpTextureObj As BumpMap)

        Me.Name = Name
        Me.Ambient = ambient
        Me.Diffuse = diffuse
        Me.Specular = specular
        Me.shinees = shinees
        Me.Roughness = 0
        ' These defaults are fixed rather than taken from the arguments: ambient weight 0.1, no
        ' roughness, and a diffuse reflection of 1/π (about 0.318), the normalising factor of a
        ' Lambertian surface.
        Me.AmbientFactor = 0.1
        Me.DiffuseReflection = 1 / Math.PI
        Me.Reflection = Reflection
        Me.Alpha = Alpha
        Me.Ior = Ior
        Me.Type = type
        ' A Nothing texture leaves MyTexture as Nothing, so BRDF falls back to the flat Diffuse
        ' colour.
        If TextureObj IsNot Nothing Then
            Me.MyTexture = New Texture
            Me.MyTexture = TextureObj

        End If
        If MyBumpTextureObj IsNot Nothing Then
            Me.MyBumpTexture = New BumpMap
            Me.MyBumpTexture = MyBumpTextureObj

        End If

    End Sub

    Public Overrides Function GetRefraction(Ray As Vector, SurfaceNormal As Vector, ior1 As Double, ior2 As Double) As Vector

    End Function
    Public Overrides Function GetEmissive() As Double

        Return Emissive
    End Function
    Public Overrides Sub SetEmissive(val As Double)
        Emissive = val
    End Sub

    Public Overrides Function GetName() As String
        Return Name
    End Function
    Public Overrides Function GetIor() As Double
        Return Ior
    End Function
    Public Strong As Double = 1
    Public Overrides Function GetSkyDomeSurface() As Boolean
        Return SkyDomeSurface
    End Function

    Public Overrides Function GetBumpMap() As Boolean
        Return Me.BumpMap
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
    ''' Returns the surface colour at barycentric hit coordinates (u, v) and sets the ByRef Alpha to
    ''' the matching opacity.
    ''' </summary>
    Public Overrides Function BRDF(triinfo1 As TriInfo, v As Single, u As Single, ByRef Alpha As Single) As Vector
        If MyTexture Is Nothing Then
            ' The ByRef parameter Alpha hides the field of the same name here, so the field is
            ' read through the _alpha property.
            Alpha = _alpha
            Return New Vector(Diffuse.R, Diffuse.G, Diffuse.B)

        Else

            Dim result As Integer
            Dim pixelx As Integer
            Dim pixely As Integer
            ' The weights are passed as (v, u, 1−u−v), and getPixelCoord gives vertex 1 the third
            ' weight, vertex 2 the first and vertex 3 the second.
            Dim CoordPixel As Vector = getPixelCoord(triinfo1, New Vector(v, u, 1 - u - v))

            pixelx = CoordPixel.X * (MyTexture.width * MyTexture.RepeatX)
            ' getPixelCoord returns V negated, so this minus turns it back to positive before
            ' scaling by the repeat count.
            pixely = -CoordPixel.Y * (MyTexture.height * MyTexture.RepeatY)
            Dim NewY As Double = pixelx / MyTexture.width
            Dim NewX As Double = pixely / MyTexture.height

            ' Keeping only the fractional part wraps the coordinate into one tile. For example,
            ' with width 256 and RepeatX 2, a U of 0.75 gives 384, then 384/256 = 1.5, fraction
            ' 0.5, column 128. Here NewY holds the column value and NewX the row value.
            pixelx = (NewY - Int(NewY)) * MyTexture.width
            pixely = (NewX - Int(NewX)) * MyTexture.height

            ' BmpData is indexed row by row, one entry per texel; slot 0 gives the alpha and slots
            ' 1 to 3 the returned colour channels.
            result = pixelx + pixely * MyTexture.width
            Alpha = MyTexture.BmpData(result, 0)

            Return New Vector(MyTexture.BmpData(result, 1), MyTexture.BmpData(result, 2), MyTexture.BmpData(result, 3))

        End If

    End Function

    ''' <summary>
    ''' Interpolates the triangle's per-vertex texture coordinates with barycentric weights, and
    ''' returns (1, 1, 1) when the object has no vt entries or any corner index is zero.
    ''' </summary>
    Public Function getPixelCoord(triinfo1 As TriInfo, uvCoord As Vector) As Vector
        If triinfo1.Obje.vt.Count > 0 Then

            Dim vt1 As Integer = triinfo1.p1
            Dim vt2 As Integer = triinfo1.p2
            Dim vt3 As Integer = triinfo1.p3
            If vt1 = 0 Or vt2 = 0 Or vt3 = 0 Then
                Return New Vector(1, 1, 1)
            End If

            Dim u1 As Double = triinfo1.Obje.vt(vt1)(0)
            Dim v1 As Double = triinfo1.Obje.vt(vt1)(1)

            Dim u2 As Double = triinfo1.Obje.vt(vt2)(0)
            Dim v2 As Double = triinfo1.Obje.vt(vt2)(1)

            Dim u3 As Double = triinfo1.Obje.vt(vt3)(0)
            Dim v3 As Double = triinfo1.Obje.vt(vt3)(1)
            ' For example, weights (X, Y, Z) = (0.2, 0.3, 0.5) give U = 0.5·u1 + 0.2·u2 + 0.3·u3.
            Dim U As Double = (uvCoord.Z * u1) + (uvCoord.X * u2) + (uvCoord.Y * u3)
            Dim v As Double = (uvCoord.Z * v1) + (uvCoord.X * v2) + (uvCoord.Y * v3)
            ' V is negated on return; BRDF negates it back, while GetBump uses it as is and relies
            ' on its wrap to bring it into range.
            Return New Vector(U, -v, 0)

        End If

        Return New Vector(1, 1, 1)

    End Function


    ''' <summary>
    ''' Writes into Cx, Cy, Cz the normal perturbed by MyBumpTexture, given the unperturbed normal
    ''' (Nx, Ny, Nz). MyBumpTexture must be set, since it is used without a check.
    ''' </summary>
    Public Overrides Sub GetBump(triinfo1 As TriInfo, u As Single, v As Single, Nx As Single, Ny As Single, Nz As Single, ByRef Cx As Single, ByRef Cy As Single, ByRef Cz As Single)
        Dim CoordPixel As Vector = getPixelCoord(triinfo1, New Vector(u, v, 1 - v - u))

        Dim result As Integer
        Dim pixelx As Integer
        Dim pixely As Integer

        ' Tiling here uses the ScaleX and ScaleY values of Me, not the texture's RepeatX and
        ' RepeatY.
        Dim scaleX As Double = Me.ScaleX
        Dim scaleY As Double = Me.ScaleY

        pixelx = CoordPixel.X * (MyBumpTexture.width * scaleX)
        pixely = CoordPixel.Y * (MyBumpTexture.height * scaleY)

        ' Int rounds down, so negative coordinates also wrap into range. For example, pixely −64
        ' with height 256 gives −0.25 − (−1) = 0.75, which is row 192.
        pixelx = (pixelx / MyBumpTexture.width - Int(pixelx / MyBumpTexture.width)) * MyBumpTexture.width
        pixely = (pixely / MyBumpTexture.height - Int(pixely / MyBumpTexture.height)) * MyBumpTexture.height
        result = pixelx + pixely * MyBumpTexture.width

        ' BumpData holds one vector per texel, and it is normalised before use.
        Dim BumpNormal As Vector = MyBumpTexture.BumpData(result).norm

        ' The bump vector's three components weight rotx, roty and the passed normal, carrying it
        ' from the texture's frame into the triangle's.
        Dim Normal As New Vector(triinfo1.rotx.X * BumpNormal.X + triinfo1.roty.X * BumpNormal.Y + Nx * BumpNormal.Z,
                                 triinfo1.rotx.Y * BumpNormal.X + triinfo1.roty.Y * BumpNormal.Y + Ny * BumpNormal.Z,
                                 triinfo1.rotx.Z * BumpNormal.X + triinfo1.roty.Z * BumpNormal.Y + Nz * BumpNormal.Z)

        Cx = Normal.X
        Cy = Normal.Y
        Cz = Normal.Z

        ' A zero-length result is replaced by (0, 0, 1), so callers always receive a nonzero
        ' normal.
        If Cx = 0 And Cy = 0 And Cz = 0 Then Cx = 0 : Cy = 0 : Cz = 1

    End Sub

    <System.ComponentModel.Category("Color"),
         System.ComponentModel.Description("True color of the object.")>
    Property Ambient_Color() As Color
        Get
            ' Channels are scaled to 0–255 and converted to Integer with rounding, so 0.5 becomes
            ' 128; a channel outside 0–1 makes Color.FromArgb throw.
            Return Color.FromArgb(Ambient.R * 255, Ambient.G * 255, Ambient.B * 255)
        End Get
        Set(ByVal value As Color)
            ' Division yields 0–1 values, so a channel of 128 comes back as about 0.502 rather
            ' than exactly 0.5.
            Ambient = New Color3d(value.R / 255, value.G / 255, value.B / 255)
        End Set
    End Property
    <System.ComponentModel.Category("General"),
    System.ComponentModel.Description("True color of the object.")>
    Property Diffuse_Color() As Color
        Get
            Return Color.FromArgb(Diffuse.R * 255, Diffuse.G * 255, Diffuse.B * 255)
        End Get
        Set(ByVal value As Color)
            Diffuse = New Color3d(value.R / 255, value.G / 255, value.B / 255)
        End Set
    End Property
    <System.ComponentModel.Category("Specular"),
     System.ComponentModel.Description("True color of the object.")>
    Property Specular_Color() As Color
        Get
            Return Color.FromArgb(Specular.R * 255, Specular.G * 255, Specular.B * 255)
        End Get
        Set(ByVal value As Color)
            Specular = New Color3d(value.R / 255, value.G / 255, value.B / 255)
        End Set
    End Property

    <System.ComponentModel.Category("Specular"),
    System.ComponentModel.Description("True color of the object.")>
    Property Specular_Roughness() As Double
        Get
            Return Roughness
        End Get
        Set(ByVal value As Double)
            Roughness = value
        End Set
    End Property
    <System.ComponentModel.Category("Reflection"),
     System.ComponentModel.Description("True color of the object.")>
    Property _Reflection() As Double
        Get
            Return Reflection
        End Get
        Set(ByVal value As Double)
            Reflection = value
        End Set
    End Property
    ''' <summary>
    ''' BRDF reads this property to get the alpha of an untextured surface.
    ''' </summary>
    <System.ComponentModel.Category("Other"),
           System.ComponentModel.Description("True color of the object.")>
    Property _alpha() As Double
        Get
            Return Alpha
        End Get
        Set(ByVal value As Double)
            Alpha = value
        End Set
    End Property
    <System.ComponentModel.Category("other"),
       System.ComponentModel.Description("True color of the object.")>
    Property _diffuseRefl() As Double
        Get
            Return DiffuseReflection
        End Get
        Set(ByVal value As Double)
            DiffuseReflection = value
        End Set
    End Property
End Class
