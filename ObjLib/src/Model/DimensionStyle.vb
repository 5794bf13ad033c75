''' <summary>
''' A dimension style (DXF DIMSTYLE). A value type: callers fill a copy and store it back, and
''' SaveFileClass1's Ver1DimensionStyle keeps the same fields.
''' </summary>
Public Structure DimensionStyle
    Public name As String
    Public id As Integer
    Public DimLineColor As AciColor
    Public DimLineLineweight As LineWeight
    Public _DimLineKalinlik As Double
    Public BaseLineSpacing As Double
    Public ExtLineColor As AciColor
    Public ExtLineLineweight As LineWeight
    Public _ExtLineKalinlik As Double
    Public ExtLineOffset As Double
    Public ExtLineExtend As Double
    Public ArrowSize As Double
    Public CenterMarkSize As Double
    Public MarkerType As Integer
    Public LeaderArrow As Block
    Public DimArrow1 As Block
    Public DimArrow2 As Block
    Public LeaderArrow_Scale_Size As Double
    Public TextStyle As TextStylesInfo
    Public TextColor As AciColor
    Public TextHeight As Double
    ''' <summary>
    ''' These four use DXF variable names: DIMJUST is the horizontal text position, DIMTAD the
    ''' vertical text position, and DIMTIH and DIMTOH set whether text inside or outside the
    ''' extension lines stays horizontal.
    ''' </summary>
    Public DIMJUST As Integer
    Public DIMTAD As Integer
    Public TextOffset As Double
    Public DimScaleOverall As Double
    Public DIMTIH As Integer
    Public DIMTOH As Integer
    Public prefix As String
    Public suffix As String
    Public AngularPrecision As Short
    Public LengthPrecision As Short
    ''' <summary>
    ''' Held apart from prefix and suffix; nothing in this structure keeps them in step, so each
    ''' must be set on its own.
    ''' </summary>
    Public m_dimpost As String
    Public DecimalSeparator As String
    Public DimScaleLinear As Double
    ''' <summary>
    ''' The units are DXF DIMLUNIT and DIMAUNIT codes; linear units start at 1 (Scientific), angular
    ''' at 0 (decimal degrees).
    ''' </summary>
    Public DimLengthUnits As LinearUnitType
    Public DimAngularUnits As AngleUnitType
    Public FractionalType As FractionFormatType
    Public suppressLinearLeadingZeros As Boolean
    Public suppressLinearTrailingZeros As Boolean
    Public suppressAngularLeadingZeros As Boolean
    Public suppressAngularTrailingZeros As Boolean
    Public suppressZeroFeet As Boolean
    Public suppressZeroInches As Boolean
    Public DimRoundoff As Double

    ''' <summary>
    ''' Read-only alias of ArrowSize, so an arrow size is changed only through ArrowSize.
    ''' </summary>
    Public ReadOnly Property _DimArrowSize As Double
        Get
            Return ArrowSize
        End Get
    End Property

    ''' <summary>
    ''' Read-only alias of DimScaleLinear; changing DimScaleLinear changes this too.
    ''' </summary>
    Public ReadOnly Property LinearScaleFactor As Double
        Get
            Return DimScaleLinear
        End Get
    End Property
End Structure
