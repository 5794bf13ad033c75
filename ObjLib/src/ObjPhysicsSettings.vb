''' <summary>
''' Holds the physics settings of one object for editing in a property grid. The collision shape
''' type and the attached constraint are fields set from code, while margin, material, cluster,
''' static and iteration values are exposed as properties. Getters of Single values return them
''' rounded to 4 decimals, and the backing fields keep full precision. Most setters range-check and
''' silently keep the old value on bad input, so a rejected edit leaves no trace. The isStatic
''' setter also rewrites isDynamic and isKinematic, so those flags follow isStatic only when it is
''' set through the property.
''' </summary>
Public Class ObjPhysicsSettings
    Public Type As ObjShapeCollisionType
    ''' <summary>
    ''' Typed as the base class, so it can hold a hinge, gear or motor. It starts as Nothing and has
    ''' no grid property.
    ''' </summary>
    Public Constraints As ObjConstraints
    Private _Margin As Single
    <System.ComponentModel.DisplayName("Margin"),
          System.ComponentModel.Category("Collision"),
          System.ComponentModel.DefaultValue("0.04"),
          System.ComponentModel.Description("Collision margin unit between two object: (meter)"),
          System.ComponentModel.ReadOnly(False)>
    Public Property Margin() As Single
        Get
            Return Math.Round(_Margin, 4)
        End Get
        Set(ByVal value As Single)
            ' Margin is the only numeric setter here that stores any value, including negatives,
            ' without a range check.
            _Margin = value
        End Set
    End Property
    Private _Mass As Single
    <System.ComponentModel.DisplayName("Mass"),
        System.ComponentModel.Category("Material"),
        System.ComponentModel.DefaultValue("100"),
        System.ComponentModel.Description("The density of the object in SI-units (kg / m^3) If value is 0, it is static."),
        System.ComponentModel.ReadOnly(False)>
    Public Property Mass() As Single
        Get
            Return Math.Round(_Mass, 4)
        End Get
        Set(ByVal value As Single)
            ' Negative values are ignored without an error and the previous mass is kept. Setting
            ' 0 does not change isStatic here.
            If value >= 0 Then
                _Mass = value

            End If

        End Set
    End Property
    Private _Friction As Single
    <System.ComponentModel.DisplayName("Friction"),
        System.ComponentModel.Category("Material"),
        System.ComponentModel.DefaultValue("0.5"),
        System.ComponentModel.Description("Friction coefficient(typically in the range 0--1, but values higher than 1 are possible) used When the Object is sliding On a surface"),
        System.ComponentModel.ReadOnly(False)>
    Public Property Friction() As Single
        Get
            Return Math.Round(_Friction, 4)
        End Get
        Set(ByVal value As Single)
            ' Accepts 0 up to but not including 100; anything else leaves the old friction.
            If value >= 0 And value < 100 Then
                _Friction = value
            End If

        End Set
    End Property
    Private _Restitution As Single
    <System.ComponentModel.DisplayName("Restitution"),
        System.ComponentModel.Category("Material"),
        System.ComponentModel.DefaultValue("0"),
         System.ComponentModel.Description("Restitution (in range 0--1) specifies the bounciness Of the Object. To be specific, it specifies how much Of its current velocity the Object retains after bouncing. "),
    System.ComponentModel.ReadOnly(False)>
    Public Property Restitution() As Single
        Get
            Return Math.Round(_Restitution, 4)
        End Get
        Set(ByVal value As Single)
            ' Accepts only 0..1 inclusive; other values are dropped silently.
            If value >= 0 And value <= 1 Then
                _Restitution = value

            End If

        End Set
    End Property
    Private _Cluster As Integer
    <System.ComponentModel.DisplayName("Cluster"),
       System.ComponentModel.Category("Material"),
       System.ComponentModel.DefaultValue("0"),
       System.ComponentModel.Description("if the value higher then 0, It make enable collision between soft and rigit bodies."),
       System.ComponentModel.ReadOnly(False)>
    Public Property Cluster() As Single
        Get
            ' Rounding an Integer to 4 decimals cannot change it, and the Decimal result is
            ' converted back to Single on return, so a stored 7 reads as 7.
            Return Math.Round(CDec(_Cluster), 4)
        End Get
        Set(ByVal value As Single)
            ' The Single is converted into an Integer field with banker's rounding: 2.5 stores 2,
            ' 3.5 stores 4. Values outside 0..1000 are ignored.
            If value >= 0 And value <= 1000 Then
                ' The range check uses the unconverted Single, so 1000.4 passes and stores 1000,
                ' while 1000.6 fails and is dropped.
                _Cluster = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' A new instance has _isStatic, isDynamic and isKinematic all False, a state the isStatic
    ''' setter never produces.
    ''' </summary>
    Private _isStatic As Boolean

    <System.ComponentModel.DisplayName("IsStatic"),
        System.ComponentModel.Category("General"),
        System.ComponentModel.DefaultValue("0"),
        System.ComponentModel.Description("Static."),
        System.ComponentModel.ReadOnly(False)>
    Public Property isStatic() As Boolean
        Get
            Return _isStatic
        End Get
        Set(ByVal value As Boolean)
            ' The field is written before the flags below, and every call rewrites both flags even
            ' if the value is unchanged.
            _isStatic = value
            ' Clearing isStatic always makes the object dynamic, never kinematic; isKinematic only
            ' becomes True through its field.
            If value Then
                isDynamic = False
                isKinematic = False
            Else
                isDynamic = True
                isKinematic = False
            End If

        End Set
    End Property
    ''' <summary>
    ''' Writing these fields directly does not update isStatic.
    ''' </summary>
    Public isDynamic, isKinematic As Boolean

    Private _Iteration As Integer
    <System.ComponentModel.DisplayName("Iteration"),
   System.ComponentModel.Category("Render"),
   System.ComponentModel.DefaultValue("0"),
   System.ComponentModel.Description("The number of iteration in simulation."),
   System.ComponentModel.ReadOnly(False)>
    Public Property Iteration() As Integer
        Get
            ' This is an Integer, so unlike the Single getters nothing is rounded.
            Return _Iteration
        End Get
        Set(ByVal value As Integer)
            ' Values outside 0..100 are ignored.
            If value >= 0 And value <= 100 Then
                _Iteration = value
            End If
        End Set
    End Property

End Class
