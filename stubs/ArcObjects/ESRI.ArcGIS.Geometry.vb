' Stand-in for the ArcGIS host's ESRI.ArcGIS.Geometry library (not the host's code).
Namespace ESRI.ArcGIS.Geometry

    Public Interface IPoint
    End Interface

    Public Interface IPolyline
    End Interface

    Public Interface IPolygon
    End Interface

    Public Interface IGeometry
    End Interface

    Public Interface IEnvelope
    End Interface

    Public Interface IArea
    End Interface

    Public Interface IGeometryCollection
    End Interface

    Public Interface IGeometryBag
    End Interface

    Public Interface IGeometry5
    End Interface

    Public Interface IMAware
    End Interface

    Public Interface IZAware
    End Interface

    Public Interface IMCollection
    End Interface

    Public Interface IMultipoint
    End Interface

    Public Interface IPointCollection
    End Interface

    Public Interface IPointCollection4
    End Interface

    Public Interface IPolyline6
    End Interface

    Public Interface ITopologicalOperator
    End Interface

    Public Interface ITopologicalOperator2
    End Interface

    Public Interface IRelationalOperator
    End Interface

    Public Interface IProximityOperator
    End Interface

    Public Interface ISpatialReference
    End Interface

    Public Interface ISpatialReference2
    End Interface

    Public Interface ISpatialReferenceFactory
    End Interface

    Public Interface ISpatialReferenceFactory2
    End Interface

    Public Interface IProjectedCoordinateSystem
    End Interface

    Public Interface IProjectedCoordinateSystemEdit
    End Interface

    Public Interface IGeographicCoordinateSystem
    End Interface

    Public Interface ILinearUnit
    End Interface

    Public Interface IControlPrecision2
    End Interface

    Public Interface IProjection
    End Interface

    Public Interface IParameter
    End Interface

    Public Interface IEnumGeometry
    End Interface

    Public Interface IHitTest
    End Interface

    Public Class Point
    End Class

    Public Class PointClass
        Inherits Point
    End Class

    Public Class Polyline
    End Class

    Public Class PolylineClass
        Inherits Polyline
    End Class

    Public Class Polygon
    End Class

    Public Class Envelope
    End Class

    Public Class EnvelopeClass
        Inherits Envelope
    End Class

    Public Class GeometryBag
    End Class

    Public Class ProjectedCoordinateSystemClass
    End Class

    Public Class SpatialReferenceEnvironment
    End Class

    Public Class SpatialReferenceEnvironmentClass
        Inherits SpatialReferenceEnvironment
    End Class

    Public Enum esriGeometryType
        esriGeometryMultipoint = 0
        esriGeometryPoint = 1
        esriGeometryPolygon = 2
        esriGeometryPolyline = 3
    End Enum

    Public Enum esriGeometryDimension
        esriGeometry1Dimension = 0
        esriGeometry2Dimension = 1
    End Enum

    Public Enum esriGeometryHitPartType
        esriGeometryPartBoundary = 0
        esriGeometryPartVertex = 1
    End Enum

    Public Enum esriSegmentExtension
        esriNoExtension = 0
    End Enum

    Public Enum esriSRGeoCSType
        esriSRGeoCS_NAD1983 = 0
    End Enum

    Public Enum esriSRParameterType
        esriSRParameter_CentralMeridian = 0
    End Enum

    Public Enum esriSRProjectionType
        esriSRProjection_AzimuthalEquidistant = 0
    End Enum

    Public Enum esriSRUnitType
        esriSRUnit_Meter = 0
    End Enum

    Public Enum esriUnits
        esriDecimalDegrees = 0
        esriFeet = 1
        esriUnknownUnits = 2
    End Enum

End Namespace
