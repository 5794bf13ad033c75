''' <summary>
''' The form whose InitializeComponent sits in CoordinateDrawingOption.Designer.vb (coordinate and point drawing options: plane
''' of the 2D drawing, coordinate list, layers and colours of marks, tags and tables). Nothing opens it; its constructor
''' runs InitializeComponent. These are the controls that designer creates.
''' </summary>
Partial Public Class CoordinateDrawingOption
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The control fields below stay Nothing until InitializeComponent creates them, so any code
    ''' that reads them must run after this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally lets the base Form disposal run even when disposing the container throws.
        Try
            ' The container is disposed only on an explicit Dispose call and not from the
            ' finalizer, and the Nothing check covers a form where it was never created.
            If disposing AndAlso components IsNot Nothing Then components.Dispose()
        Finally
            ' The base disposal frees the form's window handle and the child controls the form
            ' contains.
            MyBase.Dispose(disposing)
        End Try
    End Sub
    ''' <summary>
    ''' WithEvents lets methods of this class bind to the control's events with Handles clauses, and
    ''' assigning a new control to the field moves those bindings to it.
    ''' </summary>
    Friend WithEvents VB As OpenTK.GLControl
    ''' <summary>
    ''' Friend fields can be read and changed from any code in the same assembly, not only from this
    ''' form.
    ''' </summary>
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents BTNXNV As System.Windows.Forms.Button
    Friend WithEvents BTNXY As System.Windows.Forms.Button
    Friend WithEvents BTNYZ As System.Windows.Forms.Button
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    ''' <summary>
    ''' TextChanged fires on each keystroke, so a handler that parses the text sees partial input
    ''' such as "1." before the full number is typed.
    ''' </summary>
    Friend WithEvents TXTPoint As System.Windows.Forms.TextBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    ''' <summary>
    ''' This is a ListBox, not a ListView: its items may be any objects and are shown through their
    ''' ToString text.
    ''' </summary>
    Friend WithEvents LVDanhSachToaDo As System.Windows.Forms.ListBox
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents TXTNCXNhapDai As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents CBBLayer As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents CBBLinetypeCoSo As System.Windows.Forms.ComboBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents CBBKieuNET As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Radio buttons that share one parent container uncheck each other, and their container is
    ''' assigned in InitializeComponent.
    ''' </summary>
    Friend WithEvents RadOpt_NizaTwo As System.Windows.Forms.RadioButton
    Friend WithEvents RadOpt_NiZaThree As System.Windows.Forms.RadioButton
    Friend WithEvents RadOpt_NiZaOne As System.Windows.Forms.RadioButton
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents TXTNhanHSDanhDau As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents Label50 As System.Windows.Forms.Label
    ''' <summary>
    ''' Text boxes such as this one hold only text, so a number must be parsed, for example with
    ''' DialogDoc.Num, which returns the old value when the text is not a number in the current
    ''' culture, as with "abc".
    ''' </summary>
    Friend WithEvents TXTLinetypeScale As System.Windows.Forms.TextBox
    Friend WithEvents Label51 As System.Windows.Forms.Label
    Friend WithEvents TXTChieuDaiNET As System.Windows.Forms.TextBox
    Friend WithEvents Label52 As System.Windows.Forms.Label
    ''' <summary>
    ''' A ComboBox gives its chosen item through SelectedItem, which is Nothing while no item is
    ''' selected, so readers must check it before use.
    ''' </summary>
    Friend WithEvents CBBNetColor As System.Windows.Forms.ComboBox
    Friend WithEvents Label53 As System.Windows.Forms.Label
    Friend WithEvents CBBNetLineweight As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents Label54 As System.Windows.Forms.Label
    Friend WithEvents CBBBotudanhdauColor As System.Windows.Forms.ComboBox
    Friend WithEvents Label55 As System.Windows.Forms.Label
    Friend WithEvents CBBDiemdirColor As System.Windows.Forms.ComboBox
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    Friend WithEvents Label66 As System.Windows.Forms.Label
    Friend WithEvents TXTKhoangCach_BangDuLieu As System.Windows.Forms.TextBox
    Friend WithEvents Label68 As System.Windows.Forms.Label
    Friend WithEvents CBBBangDuLieuColor As System.Windows.Forms.ComboBox
    Friend WithEvents Label65 As System.Windows.Forms.Label
    Friend WithEvents CBBGTXTcolor As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents Label56 As System.Windows.Forms.Label
    Friend WithEvents TXTKHOANGCACH_TOADO As System.Windows.Forms.TextBox
    Friend WithEvents Label59 As System.Windows.Forms.Label
    Friend WithEvents CBBBotuTOADOColor As System.Windows.Forms.ComboBox
    Friend WithEvents Label58 As System.Windows.Forms.Label
    Friend WithEvents CBBTOADOColor As System.Windows.Forms.ComboBox
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents Label69 As System.Windows.Forms.Label
    Friend WithEvents TXTKHOANGCACH_STT As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox17 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' CheckedChanged fires on every change of Checked, including changes made from code.
    ''' </summary>
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents Label70 As System.Windows.Forms.Label
    Friend WithEvents CBBLayerSTTCDID_COT As System.Windows.Forms.ComboBox
    Friend WithEvents Label71 As System.Windows.Forms.Label
    Friend WithEvents CBBMauchuvadinhToado As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox16 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents Label72 As System.Windows.Forms.Label
    Friend WithEvents KhoangCachChuva_Cot_Text As System.Windows.Forms.TextBox
    Friend WithEvents Label73 As System.Windows.Forms.Label
    Friend WithEvents TestDo_Chieucao_Chuva As System.Windows.Forms.TextBox
    Friend WithEvents Label74 As System.Windows.Forms.Label
    Friend WithEvents TestDO_KhoangCach_Ngang_Chuva_Cho_Cot As System.Windows.Forms.TextBox
    Friend WithEvents Label75 As System.Windows.Forms.Label
    Friend WithEvents CBBMauTextCot As System.Windows.Forms.ComboBox
    Friend WithEvents Label76 As System.Windows.Forms.Label
    Friend WithEvents TestDo_KhoangHchuva As System.Windows.Forms.TextBox
    Friend WithEvents Label77 As System.Windows.Forms.Label
    Friend WithEvents CBBMauChuoiToaDoCot As System.Windows.Forms.ComboBox
    Friend WithEvents Label78 As System.Windows.Forms.Label
    Friend WithEvents CBBMauDiemCOT As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Button Click events reach handlers of this class only through Handles clauses on these
    ''' WithEvents fields or through AddHandler.
    ''' </summary>
    Friend WithEvents BTNdelete As System.Windows.Forms.Button
    Friend WithEvents BTNUpdate As System.Windows.Forms.Button
End Class
