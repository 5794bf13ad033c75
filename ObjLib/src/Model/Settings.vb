''' <summary>Drawing-wide settings of a document; the native file keeps LTscale, back colour and iso.</summary>
<Serializable()>
Public Structure DrawingProperties
    ''' <summary>
    ''' DrawingProperties is a Structure, so assigning it copies the fields, and setting a field on
    ''' the copy leaves the document's own settings unchanged.
    ''' </summary>
    Public BackColor As AciColor
    Public DrawingUnits_LTscale As Double
    Public DrawingUnits_iso As Integer
    Public DrawingUnits_LengtType As LinearUnitType
    Public DrawingUnits_LenghtPrecision As Integer
    Public DrawingUnits_AngleType As AngleUnitType
    Public DrawingUnits_AnglePrecision As Integer
    Public DrawingUnits_AngleClockwise As Integer
    Public DrawingUnits_insertionScale As DrawingUnits
End Structure

''' <summary>DXF HEADER variables as read from the file, each kept as its text value.</summary>
<Serializable()>
Public Class MyHeaderVariables
    ''' <summary>
    ''' Every variable is a String field of a class, so one the file did not contain stays Nothing,
    ''' and numeric ones such as AUprec or LUprec must be parsed by the code that reads them.
    ''' </summary>
    Public AcadVer, HandleSeed, Angbase, Angdir, AttMode, AUnits, AUprec, CeColor, CeLtScale, CeLweight, CeLtype As String
    Public CLayer, CMLJust, CMLScale, CMLStyle, DimStyle, TextSize, TextStyle, LUnits, LUprec, DwgCodePage, Extnames As String
    Public InsBase, InsUnits, LastSavedBy, LwDisplay, LtScale, PdMode, PdSize, PLineGen, PsLtScale As String
    Public TdCreate, TduCreate, TdUpdate, TduUpdate, TdinDwg, Measurement As String
End Class

''' <summary>Colours (0 to 1 per channel) of one drawing window.</summary>
<Serializable()>
Public Class GlobalSettingColors
    ''' <summary>
    ''' Each colour is a Vector, so a colour that was never assigned reads as (0, 0, 0), which is
    ''' black.
    ''' </summary>
    Public background, Paperbackground, crosshair, GridMajorLine, GridMinorLine, GridAxisLine As Vector
    Public AutoTrackVector, SnapMarker, DynamicDimLines, DraftingTooltip, DraftingTooltipBackground As Vector
End Class

''' <summary>Colours (0 to 1 per channel) of the command line.</summary>
<Serializable()>
Public Class GlobalSettingColorsCommand
    ''' <summary>
    ''' These are plain Vector fields with no alpha channel, and nothing here limits a channel to
    ''' the range 0 to 1.
    ''' </summary>
    Public Historybackground, HistoryText, ActiveTextBackground, ActiveText, TemporaryInfoBackground, TemporaryInfoText As Vector
    Public CommandOptionKeyword, CommandOptionBackground, CommandOptionHighlight As Vector
End Class

''' <summary>One user profile of the options; the profiles file binary-serializes a collection of these.</summary>
<Serializable()>
Public Structure GlobalSettingsStructure
    ''' <summary>
    ''' Binary serialization matches fields by name, so renaming or retyping a field here leaves it
    ''' unfilled when profiles saved under the old name are read back.
    ''' </summary>
    Public Name As String
    Public Window_ColorScheme As Integer
    ''' <summary>
    ''' These are class references inside a Structure: a New GlobalSettingsStructure holds them as
    ''' Nothing until they are assigned, and copying the structure shares the same colour objects,
    ''' so editing one copy's colours edits both.
    ''' </summary>
    Public Window_2D_Model_Space, Window_Layout, Window_BlockEditor As GlobalSettingColors
    Public Window_CommandLine As GlobalSettingColorsCommand
    ''' <summary>
    ''' This is a single Vector rather than a class, so it is copied with the structure and defaults
    ''' to black.
    ''' </summary>
    Public Window_PrinterPreview As Vector
    Public Window_LayoutDisplayPageTab, Window_LayoutDisplayPrintableArea, Window_LayoutDisplayPaperBackground As Boolean
    Public Window_Cursor_CrosshairSize, Window_DisplayResArcSegment, Window_DisplayResPolyCurveSegment As Integer
    Public Window_DisplayResAppearanceThreshold As Double
    Public Window_DisplayPerformPanZoomRaster, Window_DisplayPerformHighlightRasterFrame, Window_DisplayPerformApplySolidFill, Window_DisplayShowTextBoundary As Boolean
    Public Selection_PickboxSize As Integer
    Public Selection_Modes_SelectAfterCommand, Selection_Modes_UseShiftToAdd, Selection_Modes_ObjectGroup, Selection_Modes_SelectOnlyCurrentLayer, Selection_Modes_UnselectEntityAfterEdit As Boolean
    Public Selection_Modes_ObjectLimitPropPalette As Integer
    Public Selection_Modes_SelectionColor As Vector
    Public Selection_GripSize As Integer
    Public Selection_Grips_showGrip, Selection_Grips_showTips, Selection_Grips_showSingleGripOnGroup, Selection_Grips_showBoundaryboxOnGroup As Boolean
    Public Selection_Grips_ObjectSelectionLimitofGrip As Integer
    Public Selection_GripUnselectedColor, Selection_GripSelectedColor, Selection_GripHoverColor, Selection_GripBorderColor As Vector
    Public Selection_Window_SelectionColor, Selection_Window_CrossingSelectionColor As Vector
    Public Selection_Window_SelectionAreaOpacity As Integer
    Public File_AlnorenSaveAs, File_ExportSaveAs, File_NumberOfRecentlyOpenFile, File_Safety_EverMinutes As Integer
    Public File_ExportExplodeBlock, File_ExplodeDimention, File_Safety_AutomaticSave, File_Safety_CreateBackupEverySave As Boolean
    ''' <summary>
    ''' These strings are Nothing in a New structure, so code reading BackupPath or ConverterPath
    ''' has to handle Nothing.
    ''' </summary>
    Public File_Safety_BackupExtention, File_Safety_BackupPath, File_ConverterPath As String
    Public Drafting_SnapBoxSize, Drafting_SnapApertureSize As Integer
    Public Drafting_SnapSetting_Marker, Drafting_SnapSetting_Magnet, Drafting_SnapSetting_DisplaySnapAperture As Boolean
    Public Drafting_Autotrack_DispPolarTracVec, Drafting_Autotrack_DispFullScreenVec, Drafting_Autotrack_DispAutoTrackInfo As Boolean
End Structure
