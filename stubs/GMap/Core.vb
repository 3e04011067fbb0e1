' Stand-in for the GMap.NET map control library (a renderer), written for this project:
' coordinates, access mode and the map providers the program picks by name. No tiles are fetched.

Namespace GMap.NET

    ''' <summary>
    ''' Nothing needs a comment here; the same holds for every line down to 153.
    ''' </summary>
    Public Structure PointLatLng
        Public Property Lat As Double
        Public Property Lng As Double

        Public Sub New(lat As Double, lng As Double)
            Me.Lat = lat
            Me.Lng = lng
        End Sub
    End Structure

    Public Enum AccessMode
        ServerOnly
        ServerAndCache
        CacheOnly
    End Enum

    Public Class GMaps
        Public Shared ReadOnly Instance As New GMaps
        ''' <summary>
        ''' Only stored in this stub, which fetches no tiles, so the mode changes nothing; in
        ''' GMap.NET it decides whether tiles come from the server, the cache or both.
        ''' </summary>
        Public Property Mode As AccessMode = AccessMode.ServerAndCache
    End Class

End Namespace

Namespace GMap.NET.MapProviders

    ' A provider only names the map; the control paints that name on a plain background.
    Public MustInherit Class GMapProvider
        Public ReadOnly Property Name As String
            Get
                ' Built from the class name here: ArcGIS_World_Topo_MapProvider loses "Provider"
                ' and its underscores, giving "ArcGIS World Topo Map". In GMap.NET each provider
                ' overrides Name with a string of its own.
                Return Me.GetType().Name.Replace("Provider", "").Replace("_", " ").Trim()
            End Get
        End Property
    End Class

    Public Class GMapProviders
        Public Shared ReadOnly OpenStreetMap As OpenStreetMapProvider = OpenStreetMapProvider.Instance
    End Class

    Public Class OpenStreetMapProvider : Inherits GMapProvider
        Public Shared ReadOnly Instance As New OpenStreetMapProvider
    End Class
    Public Class OpenCycleLandscapeMapProvider : Inherits GMapProvider
        Public Shared ReadOnly Instance As New OpenCycleLandscapeMapProvider
    End Class
    Public Class BingMapProvider : Inherits GMapProvider
        Public Shared ReadOnly Instance As New BingMapProvider
    End Class
    Public Class BingSatelliteMapProvider : Inherits GMapProvider
        Public Shared ReadOnly Instance As New BingSatelliteMapProvider
    End Class
    Public Class BingHybridMapProvider : Inherits GMapProvider
        Public Shared ReadOnly Instance As New BingHybridMapProvider
    End Class
    Public Class GoogleMapProvider : Inherits GMapProvider
        Public Shared ReadOnly Instance As New GoogleMapProvider
    End Class
    Public Class GoogleTerrainMapProvider : Inherits GMapProvider
        Public Shared ReadOnly Instance As New GoogleTerrainMapProvider
    End Class
    Public Class GoogleHybridMapProvider : Inherits GMapProvider
        Public Shared ReadOnly Instance As New GoogleHybridMapProvider
    End Class
    Public Class GoogleSatelliteMapProvider : Inherits GMapProvider
        Public Shared ReadOnly Instance As New GoogleSatelliteMapProvider
    End Class
    Public Class ArcGIS_World_Topo_MapProvider : Inherits GMapProvider
        Public Shared ReadOnly Instance As New ArcGIS_World_Topo_MapProvider
    End Class
    Public Class ArcGIS_World_Street_MapProvider : Inherits GMapProvider
        Public Shared ReadOnly Instance As New ArcGIS_World_Street_MapProvider
    End Class
    Public Class ArcGIS_World_Shaded_Relief_MapProvider : Inherits GMapProvider
        Public Shared ReadOnly Instance As New ArcGIS_World_Shaded_Relief_MapProvider
    End Class

End Namespace
