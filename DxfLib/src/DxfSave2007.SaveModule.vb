' Writes the active document to a DXF file by opening a stream and calling the section writers in
' a fixed order. A shared MaxLength counter gives each new handle. A helper rotates a vector about
' a unit axis.
Imports System.IO
Imports ObjLib

Partial Public Class DxfSave2007
#Region "Private Degiskenler"


    ''' <summary>
    ''' Bumps the shared MaxLength counter before formatting, so each call returns a value one
    ''' higher than the last.
    ''' </summary>
    Private Function NextHandle() As String
        MaxLength = MaxLength + 1
        NextHandle = MaxLength.ToString(CadTools.StringTable.BU())
    End Function


#End Region


#Region "DxfSaveModule"


    Sub dxfSaveModule _
    (ByVal FileName As String, _
    ByVal myMainForm1 As Object, _
    ByVal MyActivedoc1 As Object, _
    ByVal ToolStripKoordinat1 As Object, _
    ByRef ToplamEnt As Integer)
        ' Set before any section writer runs.
        Context = myMainForm1
        _document = MyActivedoc1
        ' FileMode.Create overwrites an existing file.
        Dim Stream As New StreamWriter(File.Open(FileName, FileMode.Create))
        Try



        ' Sections follow the DXF order: header, classes, tables, blocks, entities, objects, then
        ' the end-of-file marker.
        DxfSaveHeader(Stream)

        dxfsaveClasses(Stream)

        dxfsaveTables(Stream)

        dxfsaveBlocks(Stream)

        dxfsaveEntities(Stream)

        dxfsaveobjects(Stream)

        WriteEof(Stream)
        Finally
            ' Runs even if a writer throws, so a partial file can remain.
            Stream.Close()
            Stream = Nothing
        End Try
    End Sub

    '    Rotates a point about an axis.
    '    @param Pt Point to be rotated.
    '    @param Vec Axis vector (normalized).
    '    @param RotationAngle Rotation angle in radians.
    '    @return Rotated point.

    Function RotateVectorEksende(ByVal Pt As Vector, ByVal Vec As Vector, ByVal RotationAngle As Double) As Vector
        ' Rodrigues' formula: axis part (v·p)v, plus the perpendicular part times cos, plus v×p
        ' times sin; Pt=(1,0,0), axis (0,0,1), angle π/2 gives (0,1,0).
        Dim vSi As Double = Math.Sin(RotationAngle)
        Dim vCo As Double = System.Math.Cos(RotationAngle)
        RotateVectorEksende = New Vector(Vec.X * (Vec.X * Pt.X + Vec.Y * Pt.Y + Vec.Z * Pt.Z) + (Pt.X * (Vec.Y * Vec.Y + Vec.Z * Vec.Z) - Vec.X * (Vec.Y * Pt.Y + Vec.Z * Pt.Z)) * vCo + (-Vec.Z * Pt.Y + Vec.Y * Pt.Z) * vSi,
            Vec.Y * (Vec.X * Pt.X + Vec.Y * Pt.Y + Vec.Z * Pt.Z) + (Pt.Y * (Vec.X * Vec.X + Vec.Z * Vec.Z) - Vec.Y * (Vec.X * Pt.X + Vec.Z * Pt.Z)) * vCo + (Vec.Z * Pt.X - Vec.X * Pt.Z) * vSi,
            Vec.Z * (Vec.X * Pt.X + Vec.Y * Pt.Y + Vec.Z * Pt.Z) + (Pt.Z * (Vec.X * Vec.X + Vec.Y * Vec.Y) - Vec.Z * (Vec.X * Pt.X + Vec.Y * Pt.Y)) * vCo + (-Vec.Y * Pt.X + Vec.X * Pt.Y) * vSi)

    End Function

#End Region
End Class
