Imports PdfSharp.Fonts

Partial Public Class pdfclass
    ''' <summary>PDFsharp finds no fonts of its own outside Windows: fonts it cannot place are then asked of fontconfig.</summary>
    Shared Sub New()
        If GlobalFontSettings.FallbackFontResolver Is Nothing Then GlobalFontSettings.FallbackFontResolver = New FontConfigResolver()
    End Sub
End Class

''' <summary>
''' Resolves a typeface with fontconfig's fc-match, which always answers with its closest TrueType font (a name it
''' does not know, such as a single-stroke CAD font, gets the default sans font). Styles the file lacks are simulated.
''' </summary>
Friend Class FontConfigResolver
    Implements IFontResolver

    Public Function ResolveTypeface(ByVal familyName As String, ByVal bold As Boolean, ByVal italic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
        Dim info As New ProcessStartInfo("fc-match", "-f ""%{file}|%{weight}|%{slant}"" """ & familyName.Replace("""", "") & If(bold, ":bold", "") & If(italic, ":italic", "") & ":fontformat=TrueType""") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Dim answer As String
        Using p As Process = Process.Start(info)
            answer = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
        End Using
        Dim parts() As String = answer.Split("|"c)
        If parts.Length < 3 OrElse Not IO.File.Exists(parts(0)) Then Return Nothing
        ' fontconfig weights: 200 is bold; slants: 100 italic, 110 oblique.
        Return New FontResolverInfo(parts(0), bold AndAlso Val(parts(1)) < 200, italic AndAlso Val(parts(2)) = 0)
    End Function

    Public Function GetFont(ByVal faceName As String) As Byte() Implements IFontResolver.GetFont
        Return IO.File.ReadAllBytes(faceName)
    End Function
End Class
