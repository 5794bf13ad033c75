' Stands in for DotNetCoords (LatLng and UTMRef): the WGS84 latitude/longitude to UTM conversion, done by ProjNET.
Imports ProjNet.CoordinateSystems
Imports ProjNet.CoordinateSystems.Transformations

Namespace DotNetCoords
Public Class LatLng
    Public ReadOnly Property Latitude As Double
    Public ReadOnly Property Longitude As Double

    Public Sub New(latitude As Double, longitude As Double)
        Me.Latitude = latitude
        Me.Longitude = longitude
    End Sub

    ''' <summary>The UTM reference in the zone of this point (with the Norway and Svalbard exceptions), north or south by the latitude.</summary>
    Public Function ToUtmRef() As UTMRef
        Dim zone = Math.Min(CInt(Math.Floor((Longitude + 180) / 6)) + 1, 60)
        If Latitude >= 56 AndAlso Latitude < 64 AndAlso Longitude >= 3 AndAlso Longitude < 12 Then zone = 32
        If Latitude >= 72 AndAlso Latitude < 84 AndAlso Longitude >= 0 AndAlso Longitude < 42 Then
            zone = If(Longitude < 9, 31, If(Longitude < 21, 33, If(Longitude < 33, 35, 37)))
        End If
        Dim utm = ProjectedCoordinateSystem.WGS84_UTM(zone, Latitude >= 0)
        Dim t = New CoordinateTransformationFactory().CreateFromCoordinateSystems(GeographicCoordinateSystem.WGS84, utm)
        Dim p = t.MathTransform.Transform(New Double() {Longitude, Latitude})
        Return New UTMRef(p(0), p(1))
    End Function
End Class

Public Class UTMRef
    Public ReadOnly Property Easting As Double
    Public ReadOnly Property Northing As Double

    Public Sub New(easting As Double, northing As Double)
        Me.Easting = easting
        Me.Northing = northing
    End Sub
End Class
End Namespace
