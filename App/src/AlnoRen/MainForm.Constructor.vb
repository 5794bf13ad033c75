' Declares the main form's shared state: public flags, collections and position values, private
' command and cursor state, and a set of CustomPanel instances created together with the form. The
' constructor builds the designer-made controls, and Dispose releases the designer component
' container before disposing the base form.
Imports Tao.OpenGl
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports ObjLib
Imports Microsoft.VisualBasic.CallType
Imports WeifenLuo.WinFormsUI.Docking
Imports System.ComponentModel

Namespace AlnoRen
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Typed as Object, so member calls made through this field bind at run time.
    ''' </summary>
    Dim _lateTarget As Object = New VisualStudioToolStripExtender

    Public plugincollection As New Microsoft.VisualBasic.Collection
    Public DegisiklikYapma As Boolean = False

    Public ribbongizlemode As Boolean = False


    Public KomutMyLocation As New Point
    Public KomutMySize As New Size


    Public GizlenenLayerler As New Collections.ArrayList



    Dim _isReady As Boolean = True

    Dim _ribbonHeight As Integer = 0

    Dim _commandState As Integer = 0


    Public SilmeSorusuSorma As Boolean = False

    Public TaslakForm As New Form

    ''' <summary>
    ''' Starts at -1 rather than the 0 used by the other integer state fields.
    ''' </summary>
    Dim _cursorState As Integer = -1
    Dim _highlightEnabled As Boolean = False
    Dim _contextMenu As New ContextMenu




    Public Sub New()

        ' Bu çağrı Windows Form Tasarımcısı için de gereklidir.
        InitializeComponent()

        ' InitializeComponent() çağrısından sonra Initialize kodu ekleyin.

    End Sub

    'Form, temizleyen dispose geçersiz kılmasıdır bileşen listesi.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base form is still disposed if disposing the container throws.
        Try
            ' The container is released only on explicit disposal, not during finalization.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows Form Tasarımcısı için gerekli

    Public PanelDrawing As New CustomPanel
    ''' <summary>
    ''' Field initializers run before the constructor body, so every panel already exists when
    ''' InitializeComponent runs.
    ''' </summary>
    Public PanelModify As New CustomPanel
    Public PanelLayer As New CustomPanel
    Public PanelProperties As New CustomPanel
    Public PanelAnnotation As New CustomPanel
    Public PanelInsert As New CustomPanel
    Public PanelClipboard As New CustomPanel
    Public PanelMap As New CustomPanel
    Public PanelInsertInsert As New CustomPanel
    Public PanelInsertReference As New CustomPanel

    Public PanelInsertBlockDef As New CustomPanel
    Public PanelInsertDesignCenter As New CustomPanel
    Public PanelInsertPlugin As New CustomPanel

    Public PanelViewPalettes As New CustomPanel
    Public PanelForms As New CustomPanel
    Public PanelFormatFormat As New CustomPanel
    Public PanelOutputPrint As New CustomPanel
    Public PanelOutputExport As New CustomPanel


End Class
End Namespace
