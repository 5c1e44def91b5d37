' Stand-in for the GMap.NET library (no registry here serves it): the members that LANBENO
' calls, written from its callers. The map providers serve no tiles, because their servers can't
' be reached from here.
Namespace GMap.NET
    ''' <summary>
    ''' A point on the earth in decimal degrees.
    ''' </summary>
    Public Structure PointLatLng
        Public Lat As Double
        Public Lng As Double
        Public Sub New(ByVal lat As Double, ByVal lng As Double)
            Me.Lat = lat
            Me.Lng = lng
        End Sub
    End Structure

    Public Enum AccessMode
        ServerOnly
        ServerAndCache
    End Enum

    Public Enum MouseWheelZoomType
        MousePositionAndCenter
    End Enum

    ''' <summary>
    ''' The tile manager; with no tile server it only keeps the access mode.
    ''' </summary>
    Public Class GMaps
        Public Mode As AccessMode = AccessMode.ServerAndCache
    End Class

    Public Class Singleton(Of T As New)
        Public Shared ReadOnly Instance As New T
    End Class
End Namespace

Namespace GMap.NET.MapProviders
    ''' <summary>
    ''' A map source. Every provider here is a plain stand-in that serves no tiles.
    ''' </summary>
    Public MustInherit Class GMapProvider
    End Class

    Public Class BingMapProvider
        Inherits GMapProvider
        Public Shared ReadOnly Instance As New BingMapProvider
    End Class

    Public Class BingHybridMapProvider
        Inherits GMapProvider
        Public Shared ReadOnly Instance As New BingHybridMapProvider
    End Class

    Public Class BingSatelliteMapProvider
        Inherits GMapProvider
        Public Shared ReadOnly Instance As New BingSatelliteMapProvider
    End Class

    Public Class GoogleMapProvider
        Inherits GMapProvider
        Public Shared ReadOnly Instance As New GoogleMapProvider
    End Class

    Public Class GoogleTerrainMapProvider
        Inherits GMapProvider
        Public Shared ReadOnly Instance As New GoogleTerrainMapProvider
    End Class
End Namespace
