' Declares the native entry points of mitab.dll and uses them to import the features of a TAB file
' as open polylines. readtab opens the file and walks feature IDs with mitab_c_next_feature_id,
' starting from -1 and stopping when it returns -1 again. For each feature it flattens the
' vertices of all parts into one list. Each vertex is scaled by 100000000, shifted by an offset
' vector read from the main form, and multiplied per axis, with the Y factor chosen from the raw Y
' value. Feature handles are destroyed after use, and the file handle is closed on both the normal
' and the read-failure paths.
Imports System.Runtime.InteropServices
Imports ObjLib
Imports App.Resources

Namespace App
Module mitab

#Region "functions"
    Public Declare Function mitab_c_getlibversion Lib "mitab.dll" () As Integer
    ''' <summary>
    ''' Natives that return C strings are declared Private with IntPtr results and exposed through
    ''' the wrappers below, which convert them with Marshal.PtrToStringAnsi.
    ''' </summary>
    Private Declare Function mitab_c_getlasterrormsg Lib "mitab.dll" () As IntPtr
    Public Declare Function mitab_c_getlasterrorno Lib "mitab.dll" () As Integer

    'FEATURE
    Public Declare Function mitab_c_open Lib "mitab.dll" (ByVal p0 As String) As IntPtr
    Public Declare Sub mitab_c_close Lib "mitab.dll" (ByVal p0 As IntPtr)
    ''' <summary>
    ''' Dataset and feature handles travel as IntPtr; readtab treats 0 as failure after mitab_c_open
    ''' and mitab_c_read_feature.
    ''' </summary>
    Public Declare Function mitab_c_create Lib "mitab.dll" (ByVal p0 As String, ByVal p1 As String, ByVal p2 As String, ByVal p3 As Double, ByVal p4 As Double, ByVal p5 As Double, ByVal p6 As Double) As IntPtr
    Public Declare Function mitab_c_add_field Lib "mitab.dll" (ByVal p0 As IntPtr, ByVal p1 As String, ByVal p2 As Integer, ByVal p3 As Integer, ByVal p4 As Integer, ByVal p5 As Integer, ByVal p6 As Integer) As IntPtr
    Public Declare Function mitab_c_write_feature Lib "mitab.dll" (ByVal p0 As IntPtr, ByVal p1 As IntPtr) As IntPtr
    ''' <summary>
    ''' Called with -1 for the first ID and with the previous ID after that; readtab stops when it
    ''' returns -1.
    ''' </summary>
    Public Declare Function mitab_c_next_feature_id Lib "mitab.dll" (ByVal p0 As IntPtr, ByVal p1 As Integer) As Integer
    Public Declare Function mitab_c_read_feature Lib "mitab.dll" (ByVal p0 As IntPtr, ByVal p1 As Integer) As IntPtr
    Public Declare Sub mitab_c_destroy_feature Lib "mitab.dll" (ByVal p0 As IntPtr)
    Public Declare Function mitab_c_get_feature_id Lib "mitab.dll" (ByVal p0 As IntPtr) As Integer
    Public Declare Function mitab_c_create_feature Lib "mitab.dll" (ByVal p0 As IntPtr, ByVal p1 As Integer) As IntPtr
    Public Declare Sub mitab_c_set_field Lib "mitab.dll" (ByVal p0 As IntPtr, ByVal p1 As Integer, ByVal p2 As String)
    Public Declare Sub mitab_c_set_text Lib "mitab.dll" (ByVal p0 As IntPtr, ByVal p1 As String)
    Public Declare Function mitab_c_get_text Lib "mitab.dll" (ByVal p0 As IntPtr) As IntPtr
    Public Declare Sub mitab_c_set_text_display Lib "mitab.dll" (ByVal p0 As IntPtr, ByVal p1 As Double, ByVal p2 As Double, ByVal p3 As Double, ByVal p4 As Integer, ByVal p5 As Integer, ByVal p6 As Integer, ByVal p7 As Integer, ByVal p8 As Integer)
    Public Declare Function mitab_c_get_text_angle Lib "mitab.dll" (ByVal p0 As IntPtr) As Double
    Public Declare Function mitab_c_get_text_height Lib "mitab.dll" (ByVal p0 As IntPtr) As Double
    Public Declare Function mitab_c_get_text_width Lib "mitab.dll" (ByVal p0 As IntPtr) As Double
    Public Declare Function mitab_c_get_text_fgcolor Lib "mitab.dll" (ByVal p0 As IntPtr) As Integer
    Public Declare Function mitab_c_get_text_bgcolor Lib "mitab.dll" (ByVal p0 As IntPtr) As Integer
    Public Declare Function mitab_c_get_text_justification Lib "mitab.dll" (ByVal p0 As IntPtr) As Integer
    Public Declare Function mitab_c_get_text_spacing Lib "mitab.dll" (ByVal p0 As IntPtr) As Integer
    Public Declare Function mitab_c_get_text_linetype Lib "mitab.dll" (ByVal p0 As IntPtr) As Integer
    Public Declare Sub mitab_c_set_pen Lib "mitab.dll" (ByVal p0 As IntPtr, ByVal p1 As Integer, ByVal p2 As Integer, ByVal p3 As Integer)
    Public Declare Function mitab_c_get_pen_color Lib "mitab.dll" (ByVal p0 As IntPtr) As Integer
    Public Declare Function mitab_c_get_pen_width Lib "mitab.dll" (ByVal p0 As IntPtr) As Integer
    Public Declare Function mitab_c_get_pen_pattern Lib "mitab.dll" (ByVal p0 As IntPtr) As Integer
    Public Declare Sub mitab_c_set_brush Lib "mitab.dll" (ByVal p0 As IntPtr, ByVal p1 As Integer, ByVal p2 As Integer, ByVal p3 As Integer, ByVal p4 As Integer)
    Public Declare Function mitab_c_get_brush_fgcolor Lib "mitab.dll" (ByVal p0 As IntPtr) As Integer
    Public Declare Function mitab_c_get_brush_bgcolor Lib "mitab.dll" (ByVal p0 As IntPtr) As Integer
    Public Declare Function mitab_c_get_brush_pattern Lib "mitab.dll" (ByVal p0 As IntPtr) As Integer
    Public Declare Function mitab_c_get_brush_transparent Lib "mitab.dll" (ByVal p0 As IntPtr) As Integer
    Public Declare Sub mitab_c_set_font Lib "mitab.dll" (ByVal p0 As IntPtr, ByVal p1 As String)
    Private Declare Function mitab_c_get_font Lib "mitab.dll" (ByVal p0 As IntPtr) As IntPtr
    Public Declare Sub mitab_c_set_symbol Lib "mitab.dll" (ByVal p0 As IntPtr, ByVal p1 As Integer, ByVal p2 As Integer, ByVal p3 As Integer)
    Public Declare Function mitab_c_get_symbol_color Lib "mitab.dll" (ByVal p0 As IntPtr) As Integer
    Public Declare Function mitab_c_get_symbol_no Lib "mitab.dll" (ByVal p0 As IntPtr) As Integer
    Public Declare Function mitab_c_get_symbol_size Lib "mitab.dll" (ByVal p0 As IntPtr) As Integer
    ''' <summary>
    ''' p3 and p4 are passed ByRef, so the native side receives addresses of Double values rather
    ''' than the values themselves.
    ''' </summary>
    Public Declare Sub mitab_c_set_points Lib "mitab.dll" (ByVal p0 As IntPtr, ByVal p1 As Integer, ByVal p2 As Integer, ByRef p3 As Double, ByRef p4 As Double)
    Public Declare Sub mitab_c_set_arc Lib "mitab.dll" (ByVal p0 As IntPtr, ByVal p1 As Double, ByVal p2 As Double, ByVal p3 As Double, ByVal p4 As Double, ByVal p5 As Double, ByVal p6 As Double)
    ''' <summary>
    ''' Returns the enum directly, so the native integer is read as TABGeomType;
    ''' mitab_c_get_field_type does the same with TABFieldType.
    ''' </summary>
    Public Declare Function mitab_c_get_type Lib "mitab.dll" (ByVal p0 As IntPtr) As TABGeomType
    Public Declare Function mitab_c_get_parts Lib "mitab.dll" (ByVal p0 As IntPtr) As Integer
    Public Declare Function mitab_c_get_vertex_count Lib "mitab.dll" (ByVal p0 As IntPtr, ByVal p1 As Integer) As Integer
    Public Declare Function mitab_c_get_vertex_x Lib "mitab.dll" (ByVal p0 As IntPtr, ByVal p1 As Integer, ByVal p2 As Integer) As Double
    Public Declare Function mitab_c_get_vertex_y Lib "mitab.dll" (ByVal p0 As IntPtr, ByVal p1 As Integer, ByVal p2 As Integer) As Double
    Public Declare Function mitab_c_get_feature_count Lib "mitab.dll" (ByVal p0 As IntPtr) As Integer
    Public Declare Function mitab_c_get_field_count Lib "mitab.dll" (ByVal p0 As IntPtr) As Integer
    Public Declare Function mitab_c_get_field_type Lib "mitab.dll" (ByVal p0 As IntPtr, ByVal p1 As Integer) As TABFieldType
    Private Declare Function mitab_c_get_field_name Lib "mitab.dll" (ByVal p0 As IntPtr, ByVal p1 As Integer) As IntPtr
    Public Declare Function mitab_c_get_field_width Lib "mitab.dll" (ByVal p0 As IntPtr, ByVal p1 As Integer) As Integer
    Public Declare Function mitab_c_get_field_precision Lib "mitab.dll" (ByVal p0 As IntPtr, ByVal p1 As Integer) As Integer
    Private Declare Function mitab_c_get_field_as_string Lib "mitab.dll" (ByVal p0 As IntPtr, ByVal p1 As Integer) As IntPtr
    Public Declare Function mitab_c_get_field_as_double Lib "mitab.dll" (ByVal p0 As IntPtr, ByVal p1 As Integer) As Double
    ''' <summary>
    ''' VectorOps is bound to the native export mitab_c_get_projinfo through Alias.
    ''' </summary>
    Public Declare Function VectorOps Lib "mitab.dll" Alias "mitab_c_get_projinfo" (ByVal p0 As IntPtr) As IntPtr
    Public Declare Function mitab_c_set_projinfo Lib "mitab.dll" (ByVal p0 As IntPtr, ByVal p1 As IntPtr) As Integer
    Private Declare Function mitab_c_get_mif_coordsys Lib "mitab.dll" (ByVal p0 As IntPtr) As IntPtr
    Private Declare Function mitab_c_get_extended_mif_coordsys Lib "mitab.dll" (ByVal p0 As IntPtr) As IntPtr
    Public Declare Function mitab_c_load_coordsys_table Lib "mitab.dll" (ByVal p0 As String) As Integer
    Public Declare Function mitab_c_is_interior_ring Lib "mitab.dll" (ByVal p0 As IntPtr, ByVal p1 As Integer) As Integer
    'enums =====================
    Enum TABGeomType
        TABUnknown = 0
        TABPoint = 1
        TABLineString = 2
        TABpolygon = 3
        TABMultiPoint = 4
        TABMultiLineString = 5
        TABMultiPolygon = 6
        TABGeometryCollection = 7
        TABNONE = 8
        TAB3DPoint = 9
        TAB3DLineString = 10
    End Enum
    Enum TABAccess
        TABAccessUnknown = 0
        TABAccessRead = 1
        TABAccessWrite = 2
    End Enum
    Enum TABVersion
        TABVersionAuto = 0
        TABVersion345 = 1
        TABVersion300 = 2
    End Enum
    ''' <summary>
    ''' Numbering starts at 1, so a native 0 matches no member.
    ''' </summary>
    Enum TABFieldType
        TABFTChar = 1
        TABFTDecimal = 2
        TABFTInteger = 3
        TABFTSmallInt = 4
        TABFTFloat = 5
        TABFTLogical = 6
        TABFTDate = 7
    End Enum
    Enum TABFCoordFormat
        TABFCNone = 0
        TABFCFirstCol = 1
        TABFCRound = 2
    End Enum

    ''' <summary>
    ''' Each wrapper converts a native ANSI string pointer into a managed String; a zero pointer
    ''' yields Nothing.
    ''' </summary>
    Function GetErrorMsg() As String
        GetErrorMsg = Marshal.PtrToStringAnsi(mitab_c_getlasterrormsg)
    End Function
    ''' <summary>
    ''' This reads the feature's text through mitab_c_get_text, not a field value; GetFieldasString
    ''' below reads fields by index.
    ''' </summary>
    Function GetField_as_String(w As IntPtr) As String
        Return Marshal.PtrToStringAnsi(mitab_c_get_text(w))
    End Function

    Function GetPenfont(w As IntPtr) As String
        Return Marshal.PtrToStringAnsi(mitab_c_get_font(w))
    End Function
    Function GetFieldName(w As IntPtr, x As Integer) As String
        Return Marshal.PtrToStringAnsi(mitab_c_get_field_name(w, x))
    End Function
    Function GetFieldasString(w As IntPtr, x As Integer) As String
        Return Marshal.PtrToStringAnsi(mitab_c_get_field_as_string(w, x))
    End Function
    Function GetMifCoordsys(w As IntPtr) As String
        Return Marshal.PtrToStringAnsi(mitab_c_get_mif_coordsys(w))
    End Function
    Function GetExtendedMifCoordsys(w As IntPtr) As String
        Return Marshal.PtrToStringAnsi(mitab_c_get_extended_mif_coordsys(w))
    End Function
#End Region

    Sub readtab(w As String)
        ' The offset, X multiplier and Y multiplier come from late-bound properties of the main
        ' form, looked up by names from StringTable. A missing property therefore fails at run
        ' time rather than at compile time.
        Dim prox As Object = CallByName(CallByName(ObjLib.GeometryHelpers.ActiveMainform1, StringTable.GetString857(), CallType.Get), StringTable.GetString858(), CallType.Get)
        Dim multiplierX As Object = CallByName(CallByName(ObjLib.GeometryHelpers.ActiveMainform1, StringTable.GetString857(), CallType.Get), StringTable.GetString859(), CallType.Get)
        Dim multiplierY As Object = CallByName(CallByName(ObjLib.GeometryHelpers.ActiveMainform1, StringTable.GetString857(), CallType.Get), StringTable.GetString860(), CallType.Get)
        ' Keeps the form's Y multiplier, because multiplierY is overwritten per vertex below and
        ' the Else branch must fall back to the original value.
        Dim formMultiplierY As Object = multiplierY
        Dim selectedItems As Object = CallByName(CallByName(CallByName(ObjLib.GeometryHelpers.ActiveDoc1, StringTable.GetString861(), CallType.Get), StringTable.GetString862(), CallType.Get), StringTable.GetString863(), CallType.Get)
        Dim actlinetype As ObjLib.CizgiTipi = CType(CallByName(ObjLib.GeometryHelpers.ActiveDoc1, StringTable.GetString864(), CallType.Get, 1), ObjLib.CizgiTipi)
        Dim layerList As Dictionary(Of String, ObjLib.Layers) = CType(CallByName(CallByName(ObjLib.GeometryHelpers.ActiveDoc1, StringTable.GetString865(), CallType.Get), StringTable.GetString866(), CallType.Get), Dictionary(Of String, ObjLib.Layers))
        Dim lyr As ObjLib.Layers = Nothing
        Dim actcolor As New ObjLib.AciColor(&H100)
        Dim actlineweight As ObjLib.LineWeight = -1
        Dim tabFileHandle As Long
        ' The IntPtr handle is kept as a Long; comparing it to Nothing tests for 0, the failure
        ' value.
        tabFileHandle = CLng(mitab_c_open(w))
        If tabFileHandle = Nothing Then Space(255) : Exit Sub
        GetMifCoordsys(tabFileHandle)
        Dim intFieldCount As Long = mitab_c_get_field_count(tabFileHandle)
        ' Starting from -1 asks for the first feature ID; if -1 comes back, the file has no
        ' features and the loop never runs.
        Dim tabFeatureHandle As Long = mitab_c_next_feature_id(tabFileHandle, -1)
        Dim secnesnehandle As Long
        Dim j As Long
        Dim intPartCount As Long
        Dim intVertexCount As Long
        Dim dblX As Double
        Dim dblY As Double
        Dim pointsList As List(Of ObjLib.Vector)
        Dim polylinevertices As List(Of ObjLib.PolylineVertex)
        Dim ss As String
        Do While tabFeatureHandle <> -1
            secnesnehandle = CLng(mitab_c_read_feature(tabFileHandle, CInt(tabFeatureHandle)))
            ' A failed read closes the file before leaving; features handled earlier are not
            ' undone and the rest are skipped.
            If secnesnehandle = Nothing Then Space(255) : mitab_c_close(tabFileHandle) : Exit Sub
            mitab_c_get_type(secnesnehandle)
            intPartCount = mitab_c_get_parts(secnesnehandle)
            For j = 0 To intFieldCount - 1
                ss = Space(255)
                ss = GetFieldName(tabFileHandle, CInt(j))
                ss = Space(255)
                ss = GetFieldasString(secnesnehandle, CInt(j))
            Next
            pointsList = New List(Of ObjLib.Vector)
            ' Vertices of all parts go into one list. A feature with two rings or two line parts
            ' therefore becomes a single polyline that joins the last vertex of one part to the
            ' first of the next.
            For oPartCount = 0 To intPartCount - 1
                intVertexCount = mitab_c_get_vertex_count(secnesnehandle, CInt(oPartCount))
                For oVertexCount = 0 To intVertexCount - 1
                    dblX = mitab_c_get_vertex_x(secnesnehandle, CInt(oPartCount), CInt(oVertexCount))
                    dblY = mitab_c_get_vertex_y(secnesnehandle, CInt(oPartCount), CInt(oVertexCount))
                    pointsList.Add(New ObjLib.Vector(dblX, dblY, 0))
                Next
            Next
            ' Vectors to PolylineVertices
            polylinevertices = New List(Of ObjLib.PolylineVertex)
            For Each pt1 As ObjLib.Vector In pointsList
                Dim plvtx As ObjLib.PolylineVertex
                ' The Y scale depends on the raw Y before scaling. Above 48 it is 0.0013, from 46
                ' to 48 it is 0.00125, from 44 to 46 it is 0.0012, and from 20 to 36 it is
                ' 1050/1000000 = 0.00105. Each band excludes its lower bound and includes its
                ' upper one, so Y = 48 gets 0.00125. A Y of 20 or less takes the form's value.
                Select Case pt1.Y 'yukardaki x ile bir ilgisi olmayan değerlerdir. Çakışıyor diye yaptım. Bu sayıda başka radarlı dosyası yok şimdilik
                    Case Is > 48 : multiplierY = 0.0013
                    Case Is > 46 : multiplierY = 0.00125
                    Case Is > 44 : multiplierY = 0.0012
                    ' The bands from 36 up to 44 follow the same rule, so Y = 40 takes
                    ' 0.001080723704313767 and Y = 40.5 takes 0.001111447408627534.
                    Case Is > 42 : multiplierY = 0.00111144744
                    Case Is > 40 : multiplierY = 0.001111447408627534
                    Case Is > 38 : multiplierY = 0.001080723704313767
                    Case Is > 36 : multiplierY = 0.001050183850824416
                    Case Is > 20 : multiplierY = 1050 / 1000000
                    Case Else : multiplierY = formMultiplierY
                End Select
                ' With prox at (0,0,0) and multiplierX of 0.001, a raw vertex (0.3, 45) becomes
                ' (30000000, 4500000000). After the X factor and the 0.0012 Y band it ends at
                ' (30000, 5400000).
                Dim newpoint As ObjLib.Vector = New ObjLib.Vector(pt1.X, pt1.Y, 0) * 100000000 - CType(prox, ObjLib.Vector) 'örneğin örnekresim ile gdal yapınca altlı üstlü 1e08 oluyor
                newpoint.X *= multiplierX
                newpoint.Y *= multiplierY
                plvtx = New ObjLib.PolylineVertex
                plvtx.Location = newpoint
                polylinevertices.Add(plvtx)
            Next
            Dim [cType] As Boolean = False
            Dim cFilling As Boolean = False
            ' The polyline is built open and unfilled, with color 256 and weight -1 from above and
            ' the active document's line type; BBoxupdate runs on it before regen.
            Dim pc As New ObjLib.PolyLineObj(3, ObjLib.GeometryHelpers.GetGlID, polylinevertices.ToArray, [cType], lyr, actcolor, cFilling, actlinetype, actlineweight)
            pc.BBoxupdate()
            pc.regen()
            ' The feature handle is released here because its vertices have already been copied
            ' into managed Vectors and it is not used past this point.
            mitab_c_destroy_feature(secnesnehandle)
            ' Passing the current ID returns the next one, so features are visited in the order
            ' mitab.dll reports them.
            tabFeatureHandle = mitab_c_next_feature_id(tabFileHandle, CInt(tabFeatureHandle))
        Loop
        ' Closes the file once the ID walk ends.
        mitab_c_close(tabFileHandle)

    End Sub

End Module
End Namespace
