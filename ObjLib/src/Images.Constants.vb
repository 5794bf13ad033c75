Partial Public Class Images
    ''' <summary>
    ''' ONEMLİ takes its value from Class1.Farkli, and LayerName01 names layer "0".
    ''' </summary>
    Friend Const BOŞLUK As String = "", ONEMLİ As String = Class1.Farkli, LayerName01 As String = "0"
    ' Map settings as MapSettings saves them: application "OBJECT", section "MapSettings"; the "...Secret" value is the server URL.
    Friend Const cizimyolu As String = "OBJECT", MAPREG As String = "MapSettings"
    ''' <summary>
    ''' These are value names under the MapSettings section, a Key and Secret pair for each map
    ''' provider.
    ''' </summary>
    Friend Const GOOGLEKEYREG As String = "GoogleKey", GOOGLEURLREG As String = "GoogleSecret", BINGKEYREG As String = "BingKey"
    Friend Const BINGURLREG As String = "BingSecret", OSMKEYREG As String = "OpenStreetKey", OSMURLREG As String = "OpenStreetSecret"
    Friend Const WMSKEYREG As String = "WmsKey", WMSURLREG As String = "WmsSecret"
    ' Tile server (zoom/x/y), static imagery (Bing REST), static map (OSM, same default as MapSettings) and WMS requests.
    Friend Const GoogleMapsBaseUrl As String = "https://tile.openstreetmap.org/", KATALOGAYRACI As String = "/", GOOGLETILEEKLENTI As String = ".png"
    Friend Const BingMapsBaseUrl As String = "https://dev.virtualearth.net/REST/v1/Imagery/Map/"
    ''' <summary>
    ''' These are the imagery set names that can follow the static imagery base path.
    ''' </summary>
    Friend Const BingTileServerÜrl As String = "Road", BingTileServerÜrl2 As String = "Aerial", BingTileServerÜrl3 As String = "AerialWithLabels"
    Friend Const STATIC_IMAGERY_STYLE As String = "?mapSize=", REQUESTEKLENTI As String = "&key="
    Friend Const OpenStreetMapBaseUrl As String = "https://maps.example/", CENTERWORD As String = "?center=", ZOOMWORTD As String = "&zoom="
    Friend Const SIZEWORD As String = "&maptype=", APPID As String = "&size="
    Friend Const OpenStreetMapBaseImageOsmarenderer As String = "osmarender", OpenStreetMapBaseImageMapnik As String = "mapnik", OpenStreetMapBaseImageCyclemap As String = "cycle"
    Friend Const BaseUrlWms As String = "https://basemap.nationalmap.gov/arcgis/services/USGSTopo/MapServer/WMSServer"
    ''' <summary>
    ''' The layer constant goes after "LAYERS=", followed by the bounding box part.
    ''' </summary>
    Friend Const SERVICEWMS As String = "?SERVICE=WMS&REQUEST=GetMap&FORMAT=image/png&LAYERS=", BBOXEKLENTI As String = "&BBOX="
    Friend Const WIDTHEKLENTI As String = "&ZOOM=", HEIGHTEKLENTI As String = "&HEIGHT="
    ''' <summary>
    ''' These are WMS layer identifiers kept as strings so they can be appended straight into the
    ''' request text.
    ''' </summary>
    Friend Const WMSLAYERONEMLİ As String = "0", WMSLAYER2 As String = "1", WMSLAYERROADS As String = "2", WMSLAYERUSGS As String = "3"
    ''' <summary>
    ''' These are the display names of the map layer kinds.
    ''' </summary>
    Friend Const googlemaplayerimg As String = "Google Maps", bingmaplayerimg As String = "Bing Maps", openstreetmaplayerimg As String = "OpenStreetMap"
    ''' <summary>
    ''' The text begins with a colon, so it is written after a layer or provider name.
    ''' </summary>
    Friend Const WMSLAYERIMG As String = "WMS", GOOGLEMAPERRORURL As String = ": the map image could not be loaded. "
End Class
