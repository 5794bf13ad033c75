Option Strict On
Option Explicit On

' The part's resources in the generated-designer form: every module reads the one ObjLib.Resources manager
' (My/Resources/Resources.resx); the string modules keep their entries under their module name.
Namespace My.Resources

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager
        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("ObjLib.Resources", GetType(Resources).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = Value
            End Set
        End Property

        Friend ReadOnly Property [ArcMenuItem3]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ArcMenuItem3", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [Arcrot]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Arcrot", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [BasicEye]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("BasicEye", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [ColorMix]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ColorMix", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [element_rectangle]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("element_rectangle", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [HeaderGif]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("HeaderGif", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [Kapat]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Kapat", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [Line]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Line", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [Line_Copy]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Line_Copy", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [LineMenuItem3]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("LineMenuItem3", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [modeface]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("modeface", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [ModeEdgeBasic]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ModeEdgeBasic", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [ModeFaceBasic]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ModeFaceBasic", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [MotorBasic]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("MotorBasic", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [Rij]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Rij", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [shape_line_start_stop]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("shape_line_start_stop", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [ShadeMenuItem4]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ShadeMenuItem4", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [StartMirror]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("StartMirror", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [ViewBack]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ViewBack", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [ViewBottom]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ViewBottom", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [ViewFront]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ViewFront", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [ViewLeft]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ViewLeft", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [ViewNE]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ViewNE", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [ViewNW]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ViewNW", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [ViewportMixTheme]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ViewportMixTheme", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [ViewportRight]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ViewportRight", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [ViewRight]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ViewRight", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [ViewSE]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ViewSE", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [ViewSW]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ViewSW", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [HatchesPatterns]() As Byte()
            Get
                Return CType(ResourceManager.GetObject("HatchesPatterns", resourceCulture), Byte())
            End Get
        End Property

        Friend ReadOnly Property [ISO]() As Byte()
            Get
                Return CType(ResourceManager.GetObject("ISO", resourceCulture), Byte())
            End Get
        End Property

        Friend ReadOnly Property [None]() As String
            Get
                Return ResourceManager.GetString("None", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [resnokta]() As String
            Get
                Return ResourceManager.GetString("resnokta", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [RESMALZEME]() As String
            Get
                Return ResourceManager.GetString("RESMALZEME", resourceCulture)
            End Get
        End Property
    End Module


    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Strings

        Friend ReadOnly Property [AOUF]() As String
            Get
                Return Resources.ResourceManager.GetString("Strings.AOUF", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [BackUpExt]() As String
            Get
                Return Resources.ResourceManager.GetString("Strings.BackUpExt", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [Backslash]() As String
            Get
                Return Resources.ResourceManager.GetString("Strings.Backslash", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [Blockdefinitionsetting]() As String
            Get
                Return Resources.ResourceManager.GetString("Strings.Blockdefinitionsetting", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [ByBlock]() As String
            Get
                Return Resources.ResourceManager.GetString("Strings.ByBlock", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [Bylayer]() As String
            Get
                Return Resources.ResourceManager.GetString("Strings.Bylayer", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [ChamferTab]() As String
            Get
                Return Resources.ResourceManager.GetString("Strings.ChamferTab", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [Comma]() As String
            Get
                Return Resources.ResourceManager.GetString("Strings.Comma", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [continuous]() As String
            Get
                Return Resources.ResourceManager.GetString("Strings.continuous", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [DefaultBlack]() As String
            Get
                Return Resources.ResourceManager.GetString("Strings.DefaultBlack", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [Dot]() As String
            Get
                Return Resources.ResourceManager.GetString("Strings.Dot", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [Edit__]() As String
            Get
                Return Resources.ResourceManager.GetString("Strings.Edit__", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [EmptyString]() As String
            Get
                Return Resources.ResourceManager.GetString("Strings.EmptyString", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [FilletTab]() As String
            Get
                Return Resources.ResourceManager.GetString("Strings.FilletTab", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [Get_]() As String
            Get
                Return Resources.ResourceManager.GetString("Strings.Get_", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [Mtl]() As String
            Get
                Return Resources.ResourceManager.GetString("Strings.Mtl", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [MyDynamicType]() As String
            Get
                Return Resources.ResourceManager.GetString("Strings.MyDynamicType", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [MyModule]() As String
            Get
                Return Resources.ResourceManager.GetString("Strings.MyModule", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [MyProperty]() As String
            Get
                Return Resources.ResourceManager.GetString("Strings.MyProperty", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [name]() As String
            Get
                Return Resources.ResourceManager.GetString("Strings.name", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [NOb]() As String
            Get
                Return Resources.ResourceManager.GetString("Strings.NOb", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [ProcessorId]() As String
            Get
                Return Resources.ResourceManager.GetString("Strings.ProcessorId", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [SerialNumber]() As String
            Get
                Return Resources.ResourceManager.GetString("Strings.SerialNumber", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [Set_]() As String
            Get
                Return Resources.ResourceManager.GetString("Strings.Set_", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [Solid]() As String
            Get
                Return Resources.ResourceManager.GetString("Strings.Solid", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [Standart]() As String
            Get
                Return Resources.ResourceManager.GetString("Strings.Standart", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [TabBlockEdit]() As String
            Get
                Return Resources.ResourceManager.GetString("Strings.TabBlockEdit", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [TabHatch]() As String
            Get
                Return Resources.ResourceManager.GetString("Strings.TabHatch", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [_Field]() As String
            Get
                Return Resources.ResourceManager.GetString("Strings._Field", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [working]() As String
            Get
                Return Resources.ResourceManager.GetString("Strings.working", Resources.Culture)
            End Get
        End Property
    End Module


    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resource1

        Friend ReadOnly Property [Brightness_3]() As String
            Get
                Return Resources.ResourceManager.GetString("Resource1.Brightness_3", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [Tahoma]() As String
            Get
                Return Resources.ResourceManager.GetString("Resource1.Tahoma", Resources.Culture)
            End Get
        End Property
    End Module


    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resourcesss

        Friend ReadOnly Property [Bs]() As String
            Get
                Return Resources.ResourceManager.GetString("Resourcesss.Bs", Resources.Culture)
            End Get
        End Property
    End Module


    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module AllResources

        Friend ReadOnly Property [String]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.String", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [GroupBoxDimensionLines]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.GroupBoxDimensionLines", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [LabelDimLineColor]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.LabelDimLineColor", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [LabelDimLineWeight]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.LabelDimLineWeight", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [LabelDimLineExtend]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.LabelDimLineExtend", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [LabelBaselineSpacing]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.LabelBaselineSpacing", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [LabelPreview]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.LabelPreview", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [GroupBoxExtensionLines]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.GroupBoxExtensionLines", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [LabelExtLineColor]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.LabelExtLineColor", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [LabelExtLineWeight]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.LabelExtLineWeight", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [LabelExtLineOffset]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.LabelExtLineOffset", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [LabelExtLineSuppress]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.LabelExtLineSuppress", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [CheckBoxExtLineSuppress1]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.CheckBoxExtLineSuppress1", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [CheckBoxExtLineSuppress2]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.CheckBoxExtLineSuppress2", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [GroupBoxArrowheads]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.GroupBoxArrowheads", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [LabelArrowFirst]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.LabelArrowFirst", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [LabelArrowSecond]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.LabelArrowSecond", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [LabelArrowLeader]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.LabelArrowLeader", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [LabelArrowSize]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.LabelArrowSize", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [LabelDimLineSuppress]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.LabelDimLineSuppress", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [CheckBoxDimLineSuppress1]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.CheckBoxDimLineSuppress1", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [LabelExtentionLinesExtent]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.LabelExtentionLinesExtent", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [GroupBoxCenterMarks]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.GroupBoxCenterMarks", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [RadioButtonCenterMarkNone]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.RadioButtonCenterMarkNone", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [RadioButtonCenterMarkMark]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.RadioButtonCenterMarkMark", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [RadioButtonCenterMarkLine]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.RadioButtonCenterMarkLine", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [LabelCenterMarkSize]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.LabelCenterMarkSize", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [TabPageLines]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.TabPageLines", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [TabPageSymbols]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.TabPageSymbols", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [TabPageText]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.TabPageText", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [TabPageFit]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.TabPageFit", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [TabPagePrimaryUnits]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.TabPagePrimaryUnits", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [GroupBoxTextAppearance]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.GroupBoxTextAppearance", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [LabelTextTextStyle]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.LabelTextTextStyle", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [LabelTextTextColor]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.LabelTextTextColor", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [LabelTextTextHeight]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.LabelTextTextHeight", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [GroupBoxTextPlacement]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.GroupBoxTextPlacement", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [LabelTextVertical]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.LabelTextVertical", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [LabelTextHorizontal]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.LabelTextHorizontal", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [LabelTextOffset]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.LabelTextOffset", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [GroupBoxUnitTextAppearance]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.GroupBoxUnitTextAppearance", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [LabelUnitUnitFormat]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.LabelUnitUnitFormat", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [LabelUnitPrecision]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.LabelUnitPrecision", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [LabelUnitDecimalSeperator]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.LabelUnitDecimalSeperator", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [LabelUnitRoundOff]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.LabelUnitRoundOff", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [LabelUnitPrefix]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.LabelUnitPrefix", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [LabelUnitSuffix]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.LabelUnitSuffix", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [LabelUnitMeasurementScale]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.LabelUnitMeasurementScale", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [CheckBoxTextSupress]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.CheckBoxTextSupress", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [GroupBoxAngularDimention]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.GroupBoxAngularDimention", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [LabelAngularUnitFormat]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.LabelAngularUnitFormat", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [LabelAngularPrecision]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.LabelAngularPrecision", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [CheckBoxAngularSupress]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.CheckBoxAngularSupress", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [LabelOverallScale]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.LabelOverallScale", Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property [DimentionOption]() As String
            Get
                Return Resources.ResourceManager.GetString("AllResources.DimentionOption", Resources.Culture)
            End Get
        End Property
    End Module

End Namespace
