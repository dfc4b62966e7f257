' Stand-in for the ArcGIS host's ESRI.ArcGIS.Location library (not the host's code).
Namespace ESRI.ArcGIS.Location

    Public Interface IRouteLocation
    End Interface

    Public Interface IRouteLocator2
    End Interface

    Public Interface IRouteLocatorName
    End Interface

    Public Interface IRouteMeasureLineLocation
    End Interface

    Public Interface IRouteMeasurePointLocation
    End Interface

    Public Class RouteMeasureLineLocation
    End Class

    Public Class RouteMeasureLocatorName
    End Class

    Public Class RouteMeasurePointLocation
    End Class

    Public Class GxFilterRoute
    End Class

    Public Enum esriLocatingError
        esriLocatingOK = 0
    End Enum

End Namespace
