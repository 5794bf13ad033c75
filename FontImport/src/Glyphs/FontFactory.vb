Imports System.Drawing.Drawing2D
Imports ObjLib
Imports Localization

Namespace Glyphs
Friend Module FontFactory
''' <summary>
''' Starts as a plain Object rather than Nothing, until FontImportClass.ObjeAta assigns the active
''' document.
''' </summary>
Public ActiveDocument As Object = New Object()
Public GlyphPath As GraphicsPath
Public IsReady As Boolean

''' <summary>
''' The first call runs StringTable's shared constructor through GetString118, before any entry text
''' is read.
''' </summary>
Public Function CreateSingleLineFont(segments() As Vector) As Fonts
    ' New reginfo(1) {} makes two slots, 0 and 1; only slot 1 receives the segments, and slot 0
    ' stays Nothing.
    Dim result = New Fonts(New Vector(0, 0, 0), 0, 0, StringTable.GetString118(), StringTable.GetString0(), 1.0!, StringTable.GetString0(), 0) With {.Contours = New reginfo(1) {}}

    result.Contours(1) = New reginfo()
    result.Contours(1).SegmentPtler = segments
    ' Set before BBoxupdate so that call runs on the finished contours and flag.
    result.SingleLine = True
    result.BBoxupdate()
    Return result
End Function
Structure GlyphCell
Public Row As Integer
Public Column As Integer
Public Position As Vector
End Structure
End Module
End Namespace
