Imports DotNetCoords
Imports OpenTK.Graphics.OpenGL

''' <summary>
''' Base for hinge, gear and motor constraints. The property grid shows only properties, so the
''' public fields here and in subclasses are set from code, not edited in the grid.
''' </summary>
Public Class ObjConstraints
    ''' <summary>
    ''' Neither the empty constructor nor any subclass assigns Type, so it keeps the enum's default
    ''' value until calling code sets it to match the subclass in use.
    ''' </summary>
    Public Type As ObjConstraintsType
    ''' <summary>
    ''' No class has a grid property for this, so it can only be changed from code, and it starts at
    ''' 0.
    ''' </summary>
    Public DebugDrawSize As Single
    ''' <summary>
    ''' None of the three subclasses declares a constructor, so each gets an implicit one that calls
    ''' this empty one and leaves every field at its default.
    ''' </summary>
    Public Sub New()
    End Sub
End Class

''' <summary>
''' Hinge between Solid1 and StaticBody. Only the two pivots, the axis and the angle limits are
''' editable in the grid.
''' </summary>
Public Class ObjConstraintsHinge
    Inherits ObjConstraints
    ''' <summary>
    ''' Both object references start as Nothing, and nothing in this class checks that they are set
    ''' or that they differ.
    ''' </summary>
    Public Solid1 As ObjeYeni
    Public StaticBody As ObjeYeni
    ''' <summary>
    ''' PivotA and PivotB are the storage behind the two Pivot property groups below. Each grid
    ''' setter writes one component into these fields, so code that reads the fields directly sees
    ''' the values the grid edited, without the display rounding.
    ''' </summary>
    Public PivotA, PivotB As Vector
    ''' <summary>
    ''' Field behind the three Axis properties. Each setter changes one component and leaves the
    ''' other two as they were, so setting X to 1 on an axis of (0, 0, 1) gives (1, 0, 1).
    ''' </summary>
    Public axis As Vector
    ''' <summary>
    ''' Renaming a category here can merge two groups of identically named rows in the grid.
    ''' </summary>
    <System.ComponentModel.DisplayName("Pivot X"),
    System.ComponentModel.Category("Pivot A (Static)"),
    System.ComponentModel.DefaultValue("0"),
    System.ComponentModel.Description("Pivot x distance from object center."),
    System.ComponentModel.ReadOnly(False)>
    Public Property pivotaX() As Single
        Get
            ' Getters round to 4 decimals for display only and setters store the full value, so
            ' 0.123456 is kept but reads back as 0.1235.
            Return Math.Round(PivotA.X, 4)
        End Get
        Set(ByVal value As Single)
            ' No range check: any Single, including negative values, NaN or infinity, is written
            ' straight into PivotA.
            PivotA.X = value
        End Set
    End Property
    <System.ComponentModel.DisplayName("Pivot Y"),
      System.ComponentModel.Category("Pivot A (Static)"),
      System.ComponentModel.DefaultValue("0"),
      System.ComponentModel.Description("Pivot y distance from object center."),
      System.ComponentModel.ReadOnly(False)>
    Public Property pivotaY() As Single
        Get
            Return Math.Round(PivotA.Y, 4)
        End Get
        Set(ByVal value As Single)
            PivotA.Y = value
        End Set
    End Property
    <System.ComponentModel.DisplayName("Pivot Z"),
        System.ComponentModel.Category("Pivot A (Static)"),
        System.ComponentModel.DefaultValue("0"),
        System.ComponentModel.Description("Pivot z distance from object center."),
        System.ComponentModel.ReadOnly(False)>
    Public Property pivotaZ() As Single
        Get
            Return Math.Round(PivotA.Z, 4)
        End Get
        Set(ByVal value As Single)
            PivotA.Z = value
        End Set
    End Property
    ''' <summary>
    ''' These edit PivotB with the same display names as the PivotA set; only the category "Pivot"
    ''' versus "Pivot A (Static)" keeps the two sets apart in the grid.
    ''' </summary>
    <System.ComponentModel.DisplayName("Pivot X"),
  System.ComponentModel.Category("Pivot"),
  System.ComponentModel.DefaultValue("0"),
  System.ComponentModel.Description("Pivot x distance from object center."),
  System.ComponentModel.ReadOnly(False)>
    Public Property pivotbX() As Single
        Get
            Return Math.Round(PivotB.X, 4)
        End Get
        Set(ByVal value As Single)
            ' Same unchecked write as the PivotA setters. Changing PivotB leaves PivotA untouched,
            ' so the two pivots are independent points.
            PivotB.X = value
        End Set
    End Property
    <System.ComponentModel.DisplayName("Pivot Y"),
      System.ComponentModel.Category("Pivot"),
      System.ComponentModel.DefaultValue("0"),
      System.ComponentModel.Description("Pivot y distance from object center."),
      System.ComponentModel.ReadOnly(False)>
    Public Property pivotbY() As Single
        Get
            Return Math.Round(PivotB.Y, 4)
        End Get
        Set(ByVal value As Single)
            PivotB.Y = value
        End Set
    End Property
    <System.ComponentModel.DisplayName("Pivot Z"),
        System.ComponentModel.Category("Pivot"),
        System.ComponentModel.DefaultValue("0"),
        System.ComponentModel.Description("Pivot z distance from object center."),
        System.ComponentModel.ReadOnly(False)>
    Public Property pivotbZ() As Single
        Get
            ' Rounding happens on each read, so 2.00004 shows as 2 while the field still holds
            ' 2.00004, and code that reads PivotB directly gets the unrounded value.
            Return Math.Round(PivotB.Z, 4)
        End Get
        Set(ByVal value As Single)
            PivotB.Z = value
        End Set
    End Property
    ''' <summary>
    ''' Axis components are stored as entered; nothing here normalises the vector or rejects an
    ''' all-zero axis.
    ''' </summary>
    <System.ComponentModel.DisplayName("Axis X"),
    System.ComponentModel.Category("Axis"),
    System.ComponentModel.DefaultValue("0"),
    System.ComponentModel.Description("X value of rotation axis."),
    System.ComponentModel.ReadOnly(False)>
    Public Property AxisaX() As Single
        Get
            Return Math.Round(axis.X, 4)
        End Get
        Set(ByVal value As Single)
            ' Because the grid edits one component per row, an axis entered as (1, 1, 0) keeps its
            ' length of about 1.414 rather than becoming a unit vector.
            axis.X = value
        End Set
    End Property
    <System.ComponentModel.DisplayName("Axis Y"),
     System.ComponentModel.Category("Axis"),
     System.ComponentModel.DefaultValue("0"),
     System.ComponentModel.Description("Y value of rotation axis."),
     System.ComponentModel.ReadOnly(False)>
    Public Property AxisaY() As Single
        Get
            Return Math.Round(axis.Y, 4)
        End Get
        Set(ByVal value As Single)
            axis.Y = value
        End Set
    End Property
    <System.ComponentModel.DisplayName("Axis Z"),
    System.ComponentModel.Category("Axis"),
    System.ComponentModel.DefaultValue("0"),
    System.ComponentModel.Description("Z value of rotation axis."),
    System.ComponentModel.ReadOnly(False)>
    Public Property AxisaZ() As Single
        Get
            Return Math.Round(axis.Z, 4)
        End Get
        Set(ByVal value As Single)
            axis.Z = value
        End Set
    End Property

    ''' <summary>
    ''' HingeHigh and HingeLow are stored independently; neither setter checks or swaps their order.
    ''' </summary>
    Private _HingeHigh As Single
    <System.ComponentModel.DisplayName("Hinge high"),
  System.ComponentModel.Category("Hinge Angle"),
  System.ComponentModel.DefaultValue("0"),
  System.ComponentModel.Description("High value of hinge angle"),
  System.ComponentModel.ReadOnly(False)>
    Public Property HingeHigh() As Single
        Get
            ' Math.Round has no Single overload, so the value is widened to Double, rounded, and
            ' narrowed back to Single on return. The shown value can therefore differ from the
            ' typed decimal digits by a tiny float error.
            Return Math.Round(_HingeHigh, 4)
        End Get
        Set(ByVal value As Single)
            _HingeHigh = value
        End Set
    End Property
    ''' <summary>
    ''' Starts at 0 like _HingeHigh, so a new hinge has equal low and high limits until one of them
    ''' is edited.
    ''' </summary>
    Private _HingeLow As Single
    <System.ComponentModel.DisplayName("Hinge Low"),
      System.ComponentModel.Category("Hinge Angle"),
      System.ComponentModel.DefaultValue("0"),
      System.ComponentModel.Description("Low value of hinge angle"),
      System.ComponentModel.ReadOnly(False)>
    Public Property HingeLow() As Single
        Get
            Return Math.Round(_HingeLow, 4)
        End Get
        Set(ByVal value As Single)
            _HingeLow = value
        End Set
    End Property
End Class
''' <summary>
''' Gear between Solid1 and the object named by Gear2. Only the two axes are editable in the grid;
''' radii, linear factors and angular velocities are fields set from code.
''' </summary>
Public Class ObjConstraintsGear
    Inherits ObjConstraints
    ''' <summary>
    ''' Solid1 is held as an object reference while the second gear is only a name in Gear2. Nothing
    ''' here resolves that name or checks that it is not empty.
    ''' </summary>
    Public Solid1 As ObjeYeni
    Public Gear2 As String
    Public axisA, axisB As Vector
    Public LinearFactorA, LinearFactorB As Vector
    Public AngularVelocityA, AngularVelocityB As Vector
    ''' <summary>
    ''' Both radii start at 0 and nothing here assigns or checks them, so a gear edited only through
    ''' the grid keeps zero radii.
    ''' </summary>
    Public radiusA, radiusB As Single
    ''' <summary>
    ''' Same display names as the Axis B set below; the "Axis A" and "Axis B" categories keep them
    ''' apart.
    ''' </summary>
    <System.ComponentModel.DisplayName("Axis X"),
    System.ComponentModel.Category("Axis A"),
    System.ComponentModel.DefaultValue("0"),
    System.ComponentModel.Description("X value of rotation axis."),
    System.ComponentModel.ReadOnly(False)>
    Public Property AxisaX() As Single
        Get
            Return Math.Round(axisA.X, 4)
        End Get
        Set(ByVal value As Single)
            ' Changing one component of axisA leaves axisB as it was. Nothing keeps the two axes
            ' parallel or of equal length.
            axisA.X = value
        End Set
    End Property
    <System.ComponentModel.DisplayName("Axis Y"),
     System.ComponentModel.Category("Axis A"),
     System.ComponentModel.DefaultValue("0"),
     System.ComponentModel.Description("Y value of rotation axis."),
     System.ComponentModel.ReadOnly(False)>
    Public Property AxisaY() As Single
        Get
            Return Math.Round(axisA.Y, 4)
        End Get
        Set(ByVal value As Single)
            axisA.Y = value
        End Set
    End Property
    <System.ComponentModel.DisplayName("Axis Z"),
    System.ComponentModel.Category("Axis A"),
    System.ComponentModel.DefaultValue("0"),
    System.ComponentModel.Description("Z value of rotation axis."),
    System.ComponentModel.ReadOnly(False)>
    Public Property AxisaZ() As Single
        Get
            Return Math.Round(axisA.Z, 4)
        End Get
        Set(ByVal value As Single)
            axisA.Z = value
        End Set
    End Property
    <System.ComponentModel.DisplayName("Axis X"),
System.ComponentModel.Category("Axis B"),
System.ComponentModel.DefaultValue("0"),
System.ComponentModel.Description("X value of rotation axis."),
System.ComponentModel.ReadOnly(False)>
    Public Property AxisBX() As Single
        Get
            Return Math.Round(axisB.X, 4)
        End Get
        Set(ByVal value As Single)
            ' Unchecked like the axis A setters, so any Single is stored, including 0 for all
            ' three components.
            axisB.X = value
        End Set
    End Property
    <System.ComponentModel.DisplayName("Axis Y"),
     System.ComponentModel.Category("Axis B"),
     System.ComponentModel.DefaultValue("0"),
     System.ComponentModel.Description("Y value of rotation axis."),
     System.ComponentModel.ReadOnly(False)>
    Public Property AxisBY() As Single
        Get
            Return Math.Round(axisB.Y, 4)
        End Get
        Set(ByVal value As Single)
            axisB.Y = value
        End Set
    End Property
    <System.ComponentModel.DisplayName("Axis Z"),
    System.ComponentModel.Category("Axis B"),
    System.ComponentModel.DefaultValue("0"),
    System.ComponentModel.Description("Z value of rotation axis."),
    System.ComponentModel.ReadOnly(False)>
    Public Property axisBZ() As Single
        Get
            Return Math.Round(axisB.Z, 4)
        End Get
        Set(ByVal value As Single)
            axisB.Z = value
        End Set
    End Property
End Class
''' <summary>
''' Motor constraint; frames, limits, Anchor, EnableMotor and the cone twist limit are fields
''' outside the grid.
''' </summary>
Public Class ObjConstraintsMotor
    Inherits ObjConstraints
    ''' <summary>
    ''' Solid1 is the only body in the motor: unlike the hinge there is no second body field, and
    ''' unlike the gear there is no name of a second object.
    ''' </summary>
    Public Solid1 As ObjeYeni
    ''' <summary>
    ''' FrameA and FrameB are plain Double arrays that start as Nothing. Nothing here sets or checks
    ''' their length.
    ''' </summary>
    Public FrameA As Double()
    Public FrameB As Double()
    ''' <summary>
    ''' PivotA is the only pivot in the motor, so its grid rows sit in a category named just Pivot,
    ''' unlike the hinge, where that category holds PivotB.
    ''' </summary>
    Public PivotA As Vector
    Public axis As Vector
    ''' <summary>
    ''' EnableMotor starts False, while TargetVelocity and MaxMotorImpulse start at 1. Changing
    ''' those two grid values does not set this flag.
    ''' </summary>
    Public EnableMotor As Boolean
    Public Anchor As Vector
    Public ConeTwistLimit As ConeTwistLmitType
    ''' <summary>
    ''' The four limit vectors and useLinearReferenceFrameA have no grid properties and no checks,
    ''' so a lower limit above its upper limit is stored as given.
    ''' </summary>
    Public LinearLowerLimit, LinearUpperLimit, AngularLowerLimit, AngularUpperLimit As Vector
    Public useLinearReferenceFrameA As Boolean
    <System.ComponentModel.DisplayName("Pivot X"),
        System.ComponentModel.Category("Pivot"),
        System.ComponentModel.DefaultValue("0"),
        System.ComponentModel.Description("Pivot x distance from object center."),
        System.ComponentModel.ReadOnly(False)>
    Public Property pivotaX() As Single
        Get
            Return Math.Round(PivotA.X, 4)
        End Get
        Set(ByVal value As Single)
            ' Writes only this motor's PivotA. The hinge class has its own PivotA field behind
            ' identically named properties, and the two are unrelated.
            PivotA.X = value
        End Set
    End Property
    <System.ComponentModel.DisplayName("Pivot Y"),
      System.ComponentModel.Category("Pivot"),
      System.ComponentModel.DefaultValue("0"),
      System.ComponentModel.Description("Pivot y distance from object center."),
      System.ComponentModel.ReadOnly(False)>
    Public Property pivotaY() As Single
        Get
            Return Math.Round(PivotA.Y, 4)
        End Get
        Set(ByVal value As Single)
            PivotA.Y = value
        End Set
    End Property
    <System.ComponentModel.DisplayName("Pivot Z"),
        System.ComponentModel.Category("Pivot"),
        System.ComponentModel.DefaultValue("0"),
        System.ComponentModel.Description("Pivot z distance from object center."),
        System.ComponentModel.ReadOnly(False)>
    Public Property pivotaZ() As Single
        Get
            Return Math.Round(PivotA.Z, 4)
        End Get
        Set(ByVal value As Single)
            PivotA.Z = value
        End Set
    End Property
    <System.ComponentModel.DisplayName("Axis X"),
    System.ComponentModel.Category("Axis"),
    System.ComponentModel.DefaultValue("0"),
    System.ComponentModel.Description("X value of rotation axis."),
    System.ComponentModel.ReadOnly(False)>
    Public Property AxisaX() As Single
        Get
            Return Math.Round(axis.X, 4)
        End Get
        Set(ByVal value As Single)
            ' Same one-component write as the hinge axis: setting X leaves Y and Z unchanged, and
            ' nothing normalises the result.
            axis.X = value
        End Set
    End Property
    <System.ComponentModel.DisplayName("Axis Y"),
     System.ComponentModel.Category("Axis"),
     System.ComponentModel.DefaultValue("0"),
     System.ComponentModel.Description("Y value of rotation axis."),
     System.ComponentModel.ReadOnly(False)>
    Public Property AxisaY() As Single
        Get
            Return Math.Round(axis.Y, 4)
        End Get
        Set(ByVal value As Single)
            axis.Y = value
        End Set
    End Property
    <System.ComponentModel.DisplayName("Axis Z"),
    System.ComponentModel.Category("Axis"),
    System.ComponentModel.DefaultValue("0"),
    System.ComponentModel.Description("Z value of rotation axis."),
    System.ComponentModel.ReadOnly(False)>
    Public Property AxisaZ() As Single
        Get
            Return Math.Round(axis.Z, 4)
        End Get
        Set(ByVal value As Single)
            axis.Z = value
        End Set
    End Property
    ''' <summary>
    ''' Starts at 1, as does the max impulse, so a new motor has non-zero values before any edit.
    ''' </summary>
    Private _TargetVelocity As Single = 1
    <System.ComponentModel.DisplayName("Target Velocity"),
    System.ComponentModel.Category("Motor"),
    System.ComponentModel.DefaultValue("0"),
    System.ComponentModel.Description("Target velocity."),
    System.ComponentModel.ReadOnly(False)>
    Public Property TargetVelocity() As Single
        Get
            Return Math.Round(_TargetVelocity, 4)
        End Get
        Set(ByVal value As Single)
            ' Any Single is accepted, including 0 and negative values. Unlike the range-checked
            ' setters in ObjPhysicsSettings, nothing here rejects input.
            _TargetVelocity = value
        End Set
    End Property
    Private _MaxMotorImpulse As Single = 1
    <System.ComponentModel.DisplayName("Max Motor Impulse"),
      System.ComponentModel.Category("Motor"),
      System.ComponentModel.DefaultValue("0"),
      System.ComponentModel.Description("Max Motor Impulse."),
      System.ComponentModel.ReadOnly(False)>
    Public Property MaxMotorImpulse() As Single
        Get
            Return Math.Round(_MaxMotorImpulse, 4)
        End Get
        Set(ByVal value As Single)
            ' Stores whatever is entered, so a negative impulse is kept as it is, and the getter
            ' shows it rounded: -0.56789 reads as -0.5679.
            _MaxMotorImpulse = value
        End Set
    End Property

End Class
