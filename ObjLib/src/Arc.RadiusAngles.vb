Imports System.ComponentModel

''' <summary>Members of Arc (Arc.vb) under the names the App's hatch boundary code uses; angles in radians.</summary>
Partial Public Class Arc
    <Browsable(False)> Public Property StartAngle As Double
        Get
            Return _StartAngle
        End Get
        Set(value As Double)
            _StartAngle = value
        End Set
    End Property
    <Browsable(False)> Public Property EndAngle As Double
        Get
            Return _EndAngle
        End Get
        Set(value As Double)
            _EndAngle = value
        End Set
    End Property
    ''' <summary>The radius, under the name the PDF export and the App's hatch boundary code use.</summary>
    <System.ComponentModel.Browsable(False)> Public Property radius As Double
        Get
            Return _Radius
        End Get
        Set(value As Double)
            _Radius = value
        End Set
    End Property
End Class
