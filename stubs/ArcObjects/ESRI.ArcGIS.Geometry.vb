' Stand-in for the ArcGIS host's ESRI.ArcGIS.Geometry library (not the host's code).
Namespace ESRI.ArcGIS.Geometry

    ' ---------------------------------------------------------------- interfaces: geometry

    Public Interface IGeometry
        ReadOnly Property GeometryType As esriGeometryType
        ReadOnly Property Envelope As IEnvelope
        ReadOnly Property IsEmpty As Boolean
        Property SpatialReference As ISpatialReference
        Sub Project(ByVal newReferenceSystem As ISpatialReference)
    End Interface

    Public Interface IGeometry5
        Inherits IGeometry
    End Interface

    Public Interface IPoint
        Inherits IGeometry
        Property X As Double
        Property Y As Double
        Property M As Double
        Property Z As Double
        Sub PutCoords(ByVal X As Double, ByVal Y As Double)
    End Interface

    Public Interface ICurve
        Inherits IGeometry
        Property FromPoint As IPoint
        Property ToPoint As IPoint
        ReadOnly Property Length As Double
        Sub QueryPoint(ByVal extension As esriSegmentExtension, ByVal distanceAlongCurve As Double, ByVal asRatio As Boolean, ByVal outPoint As IPoint)
        Sub QueryPointAndDistance(ByVal extension As esriSegmentExtension, ByVal inPoint As IPoint, ByVal asRatio As Boolean, ByVal outPoint As IPoint, ByRef distanceAlongCurve As Double, ByRef distanceFromCurve As Double, ByRef bRightSide As Boolean)
        Sub ReverseOrientation()
        Sub GetSubcurve(ByVal fromDistance As Double, ByVal toDistance As Double, ByVal asRatio As Boolean, ByRef outSubcurve As ICurve)
    End Interface

    Public Interface IPolycurve
        Inherits ICurve
    End Interface

    Public Interface IPolyline
        Inherits IPolycurve
    End Interface

    Public Interface IPolyline6
        Inherits IPolyline
    End Interface

    Public Interface IPolygon
        Inherits IPolycurve
    End Interface

    Public Interface IMultipoint
        Inherits IGeometry
    End Interface

    Public Interface IEnvelope
        Inherits IGeometry
        Property XMin As Double
        Property YMin As Double
        Property XMax As Double
        Property YMax As Double
        Property Width As Double
        Property Height As Double
        Sub PutCoords(ByVal XMin As Double, ByVal YMin As Double, ByVal XMax As Double, ByVal YMax As Double)
        Sub Expand(ByVal dx As Double, ByVal dy As Double, ByVal asRatio As Boolean)
        Sub CenterAt(ByVal p As IPoint)
        Sub Union(ByVal inEnvelope As IEnvelope)
    End Interface

    Public Interface IGeometryBag
        Inherits IGeometry
    End Interface

    ''' <summary>
    ''' This interface is empty in the stub, unlike ArcObjects, where IEnumGeometry declares Count,
    ''' Next and Reset, so nothing typed as this interface can be walked here.
    ''' </summary>
    Public Interface IEnumGeometry
    End Interface

    Public Interface IArea
        ReadOnly Property Area As Double
        ReadOnly Property Centroid As IPoint
    End Interface

    Public Interface IGeometryCollection
        ReadOnly Property GeometryCount As Integer
        ReadOnly Property Geometry(ByVal index As Integer) As IGeometry
        Sub AddGeometry(ByVal inGeometry As IGeometry, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing)
        Sub AddGeometryCollection(ByVal newGeometries As IGeometryCollection)
    End Interface

    Public Interface IPointCollection
        ReadOnly Property PointCount As Integer
        ReadOnly Property Point(ByVal i As Integer) As IPoint
        Sub AddPoint(ByVal inPoint As IPoint, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing)
    End Interface

    Public Interface IPointCollection4
        Inherits IPointCollection
    End Interface

    Public Interface IMAware
        Property MAware As Boolean
    End Interface

    Public Interface IZAware
        Property ZAware As Boolean
    End Interface

    Public Interface IMCollection
        ReadOnly Property MMin As Double
        ReadOnly Property MMax As Double
    End Interface

    Public Interface ITopologicalOperator
        Function Buffer(ByVal distance As Double) As IGeometry
        Function Intersect(ByVal other As IGeometry, ByVal resultDimension As esriGeometryDimension) As IGeometry
        Function Union(ByVal other As IGeometry) As IGeometry
        Sub ConstructUnion(ByVal geometries As IEnumGeometry)
        Sub Simplify()
        ReadOnly Property IsKnownSimple As Boolean
    End Interface

    Public Interface ITopologicalOperator2
        Inherits ITopologicalOperator
        WriteOnly Property IsKnownSimple_2 As Boolean
    End Interface

    Public Interface IRelationalOperator
        Function Disjoint(ByVal other As IGeometry) As Boolean
        Function Touches(ByVal other As IGeometry) As Boolean
        Function Within(ByVal other As IGeometry) As Boolean
        Function Equals(ByVal other As IGeometry) As Boolean
    End Interface

    Public Interface IProximityOperator
        Function ReturnDistance(ByVal other As IGeometry) As Double
    End Interface

    Public Interface IHitTest
        Function HitTest(ByVal QueryPoint As IPoint, ByVal searchRadius As Double, ByVal geometryPart As esriGeometryHitPartType, ByVal hitPoint As IPoint, ByRef hitDistance As Double, ByRef hitPartIndex As Integer, ByRef hitSegmentIndex As Integer, ByRef bRightSide As Boolean) As Boolean
    End Interface

    ' ---------------------------------------------------------------- interfaces: spatial references

    Public Interface ISpatialReference
        ReadOnly Property FactoryCode As Integer
    End Interface

    Public Interface ISpatialReference2
        Inherits ISpatialReference
    End Interface

    Public Interface IProjectedCoordinateSystem
        Inherits ISpatialReference
    End Interface

    Public Interface IProjectedCoordinateSystemEdit
        Sub Define(Optional ByRef Name As Object = Nothing, Optional ByRef [Alias] As Object = Nothing, Optional ByRef abbreviation As Object = Nothing, Optional ByRef remarks As Object = Nothing, Optional ByRef usage As Object = Nothing, Optional ByRef geographicCoordinateSystem As Object = Nothing, Optional ByRef projectedUnit As Object = Nothing, Optional ByRef projection As Object = Nothing, Optional ByRef parameters As Object = Nothing)
    End Interface

    Public Interface IGeographicCoordinateSystem
        Inherits ISpatialReference
    End Interface

    Public Interface ILinearUnit
    End Interface

    Public Interface IControlPrecision2
        Property IsHighPrecision As Boolean
    End Interface

    Public Interface IProjection
    End Interface

    Public Interface IParameter
        Property Value As Double
    End Interface

    Public Interface ISpatialReferenceFactory
        Function CreateProjection(ByVal projectionType As Integer) As IProjection
        Function CreateUnit(ByVal unitType As Integer) As ILinearUnit
        Function CreateGeographicCoordinateSystem(ByVal gcsType As Integer) As IGeographicCoordinateSystem
        Function CreateParameter(ByVal parameterType As Integer) As IParameter
    End Interface

    Public Interface ISpatialReferenceFactory2
        Inherits ISpatialReferenceFactory
    End Interface

    ' ---------------------------------------------------------------- enums

    Public Enum esriGeometryType
        esriGeometryNull = 0
        esriGeometryPoint = 1
        esriGeometryMultipoint = 2
        esriGeometryPolyline = 3
        esriGeometryPolygon = 4
        esriGeometryEnvelope = 5
        ''' <summary>
        ''' Here esriGeometryBag is 6, unlike ArcObjects, where it is 17 and 6 is esriGeometryPath,
        ''' so a stored or compared geometry-type number does not match the host's.
        ''' </summary>
        esriGeometryBag = 6
    End Enum

    Public Enum esriGeometryDimension
        ''' <summary>
        ''' The values here are 0, 1 and 2, unlike ArcObjects, where esriGeometry0Dimension is 1,
        ''' esriGeometry1Dimension is 2 and esriGeometry2Dimension is 4, flags that can be combined.
        ''' </summary>
        esriGeometry0Dimension = 0
        esriGeometry1Dimension = 1
        esriGeometry2Dimension = 2
    End Enum

    Public Enum esriGeometryHitPartType
        esriGeometryPartNone = 0
        esriGeometryPartVertex = 1
        ''' <summary>
        ''' Here Boundary is 2, unlike ArcObjects, where 2 is esriGeometryPartMidpoint and
        ''' esriGeometryPartBoundary is 4; the host's hit-part values are bit flags combined with
        ''' Or.
        ''' </summary>
        esriGeometryPartBoundary = 2
    End Enum

    Public Enum esriSegmentExtension
        esriNoExtension = 0
    End Enum

    Public Enum esriSRGeoCSType
        esriSRGeoCS_NAD1983 = 4269 ' EPSG code
    End Enum

    Public Enum esriSRParameterType
        esriSRParameter_CentralMeridian = 100010
        esriSRParameter_LatitudeOfOrigin = 100021
    End Enum

    Public Enum esriSRProjectionType
        esriSRProjection_AzimuthalEquidistant = 0
    End Enum

    Public Enum esriSRUnitType
        esriSRUnit_Meter = 9001 ' EPSG code
    End Enum

    Public Enum esriUnits
        esriUnknownUnits = 0
        ''' <summary>
        ''' These numbers differ from ArcObjects, where esriFeet is 3, esriMeters is 9 and
        ''' esriDecimalDegrees is 11 (1 and 2 there are inches and points), so unit numbers saved
        ''' under one do not carry over to the other.
        ''' </summary>
        esriFeet = 1
        esriDecimalDegrees = 2
        esriMeters = 3
    End Enum

End Namespace
