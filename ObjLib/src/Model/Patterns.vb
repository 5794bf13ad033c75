''' <summary>An installed raster image or map tile set: the GL texture is ID.</summary>
Public Class InstalledImageStructure
    Public imageName As String
    Public ID As Integer
    Public image As Image
    Public MapImage As Boolean
    Public zoom As Integer
    Public PixelCoordX As Double
    Public PixelCoordY As Double
    Public TileWidth As Integer
    Public TileHeight As Integer
    Public MapProvider As Integer
    Public MapType As Integer
End Class

''' <summary>A hatch pattern: its name and, in PatternItems, one HatcDefinitionDetailStructure per pattern line.</summary>
<Serializable()>
Public Structure HatcDefinitionStructure
    Public PatternName As String
    Public PatternItems As Collection
End Structure

''' <summary>One pattern line: angle, origin (x, y), offset (dx, dy) and dash lengths (negative for gaps).</summary>
<Serializable()>
Public Structure HatcDefinitionDetailStructure
    Public angle As Double
    Public x As Double
    Public y As Double
    Public dx As Double
    Public dy As Double
    Public dashes() As Double
End Structure
