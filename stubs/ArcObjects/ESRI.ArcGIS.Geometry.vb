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
        Sub QueryCoords(ByRef X As Double, ByRef Y As Double)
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

    Public Interface IEnumGeometry
    End Interface

    Public Interface IArea
        ReadOnly Property Area As Double
        ReadOnly Property Centroid As IPoint
    End Interface

    Public Interface IGeometryCollection
        ReadOnly Property GeometryCount As Integer
        Sub AddGeometry(ByVal inGeometry As IGeometry, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing)
        Sub AddGeometryCollection(ByVal newGeometries As IGeometryCollection)
    End Interface

    Public Interface IPointCollection
        ReadOnly Property PointCount As Integer
        ReadOnly Property Point(ByVal i As Integer) As IPoint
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
    End Interface

    Public Interface ITopologicalOperator2
        Inherits ITopologicalOperator
        Property IsKnownSimple As Boolean
    End Interface

    Public Interface IRelationalOperator
        Function Disjoint(ByVal other As IGeometry) As Boolean
        Function Touches(ByVal other As IGeometry) As Boolean
        Function Within(ByVal other As IGeometry) As Boolean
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

    ' ---------------------------------------------------------------- classes: geometry

    Public Class Point
        Implements IPoint, IGeometry5, IMAware, IZAware, ITopologicalOperator2, IRelationalOperator, IProximityOperator

        Private m_X As Double = Double.NaN
        Private m_Y As Double = Double.NaN
        Private m_M As Double = Double.NaN
        Private m_Z As Double = Double.NaN
        Private m_SR As ISpatialReference
        Private m_MAware As Boolean
        Private m_ZAware As Boolean

        Public Property X As Double Implements IPoint.X
            Get
                Return m_X
            End Get
            Set(value As Double)
                m_X = value
            End Set
        End Property

        Public Property Y As Double Implements IPoint.Y
            Get
                Return m_Y
            End Get
            Set(value As Double)
                m_Y = value
            End Set
        End Property

        Public Property M As Double Implements IPoint.M
            Get
                Return m_M
            End Get
            Set(value As Double)
                m_M = value
            End Set
        End Property

        Public Property Z As Double Implements IPoint.Z
            Get
                Return m_Z
            End Get
            Set(value As Double)
                m_Z = value
            End Set
        End Property

        Public Sub PutCoords(X As Double, Y As Double) Implements IPoint.PutCoords
            m_X = X
            m_Y = Y
        End Sub

        Public Sub QueryCoords(ByRef X As Double, ByRef Y As Double) Implements IPoint.QueryCoords
            X = m_X
            Y = m_Y
        End Sub

        Public ReadOnly Property GeometryType As esriGeometryType Implements IGeometry.GeometryType
            Get
                Return esriGeometryType.esriGeometryPoint
            End Get
        End Property

        Public ReadOnly Property Envelope As IEnvelope Implements IGeometry.Envelope
            Get
                Dim pEnv As New Envelope
                If Not IsEmpty Then pEnv.PutCoords(m_X, m_Y, m_X, m_Y)
                pEnv.SpatialReference = m_SR
                Return pEnv
            End Get
        End Property

        Public ReadOnly Property IsEmpty As Boolean Implements IGeometry.IsEmpty
            Get
                Return Double.IsNaN(m_X) OrElse Double.IsNaN(m_Y)
            End Get
        End Property

        Public Property SpatialReference As ISpatialReference Implements IGeometry.SpatialReference
            Get
                Return m_SR
            End Get
            Set(value As ISpatialReference)
                m_SR = value
            End Set
        End Property

        Public Sub Project(newReferenceSystem As ISpatialReference) Implements IGeometry.Project
            Throw New NotImplementedException("Point.Project")
        End Sub

        Public Property MAware As Boolean Implements IMAware.MAware
            Get
                Return m_MAware
            End Get
            Set(value As Boolean)
                m_MAware = value
            End Set
        End Property

        Public Property ZAware As Boolean Implements IZAware.ZAware
            Get
                Return m_ZAware
            End Get
            Set(value As Boolean)
                m_ZAware = value
            End Set
        End Property

        Public Function Buffer(distance As Double) As IGeometry Implements ITopologicalOperator.Buffer
            Throw New NotImplementedException("Point.Buffer")
        End Function

        Public Function Intersect(other As IGeometry, resultDimension As esriGeometryDimension) As IGeometry Implements ITopologicalOperator.Intersect
            Throw New NotImplementedException("Point.Intersect")
        End Function

        Public Function Union(other As IGeometry) As IGeometry Implements ITopologicalOperator.Union
            Throw New NotImplementedException("Point.Union")
        End Function

        Public Sub ConstructUnion(geometries As IEnumGeometry) Implements ITopologicalOperator.ConstructUnion
            Throw New NotImplementedException("Point.ConstructUnion")
        End Sub

        Public Sub Simplify() Implements ITopologicalOperator.Simplify
            Throw New NotImplementedException("Point.Simplify")
        End Sub

        Public Property IsKnownSimple As Boolean Implements ITopologicalOperator2.IsKnownSimple
            Get
                Throw New NotImplementedException("Point.IsKnownSimple")
            End Get
            Set(value As Boolean)
                Throw New NotImplementedException("Point.IsKnownSimple")
            End Set
        End Property

        Public Function Disjoint(other As IGeometry) As Boolean Implements IRelationalOperator.Disjoint
            Throw New NotImplementedException("Point.Disjoint")
        End Function

        Public Function Touches(other As IGeometry) As Boolean Implements IRelationalOperator.Touches
            Throw New NotImplementedException("Point.Touches")
        End Function

        Public Function Within(other As IGeometry) As Boolean Implements IRelationalOperator.Within
            Throw New NotImplementedException("Point.Within")
        End Function

        Public Function ReturnDistance(other As IGeometry) As Double Implements IProximityOperator.ReturnDistance
            Throw New NotImplementedException("Point.ReturnDistance")
        End Function
    End Class

    Public Class PointClass
        Inherits Point
    End Class

    Public Class Polyline
        Implements IPolyline6, IGeometry5, IGeometryCollection, IPointCollection4, IMAware, IZAware, IMCollection, ITopologicalOperator2, IRelationalOperator, IProximityOperator, IHitTest

        Private m_SR As ISpatialReference
        Private m_MAware As Boolean
        Private m_ZAware As Boolean

        Public ReadOnly Property GeometryType As esriGeometryType Implements IGeometry.GeometryType
            Get
                Return esriGeometryType.esriGeometryPolyline
            End Get
        End Property

        Public ReadOnly Property Envelope As IEnvelope Implements IGeometry.Envelope
            Get
                Throw New NotImplementedException("Polyline.Envelope")
            End Get
        End Property

        Public ReadOnly Property IsEmpty As Boolean Implements IGeometry.IsEmpty
            Get
                Throw New NotImplementedException("Polyline.IsEmpty")
            End Get
        End Property

        Public Property SpatialReference As ISpatialReference Implements IGeometry.SpatialReference
            Get
                Return m_SR
            End Get
            Set(value As ISpatialReference)
                m_SR = value
            End Set
        End Property

        Public Sub Project(newReferenceSystem As ISpatialReference) Implements IGeometry.Project
            Throw New NotImplementedException("Polyline.Project")
        End Sub

        Public Property FromPoint As IPoint Implements ICurve.FromPoint
            Get
                Throw New NotImplementedException("Polyline.FromPoint")
            End Get
            Set(value As IPoint)
                Throw New NotImplementedException("Polyline.FromPoint")
            End Set
        End Property

        Public Property ToPoint As IPoint Implements ICurve.ToPoint
            Get
                Throw New NotImplementedException("Polyline.ToPoint")
            End Get
            Set(value As IPoint)
                Throw New NotImplementedException("Polyline.ToPoint")
            End Set
        End Property

        Public ReadOnly Property Length As Double Implements ICurve.Length
            Get
                Throw New NotImplementedException("Polyline.Length")
            End Get
        End Property

        Public Sub QueryPoint(extension As esriSegmentExtension, distanceAlongCurve As Double, asRatio As Boolean, outPoint As IPoint) Implements ICurve.QueryPoint
            Throw New NotImplementedException("Polyline.QueryPoint")
        End Sub

        Public Sub QueryPointAndDistance(extension As esriSegmentExtension, inPoint As IPoint, asRatio As Boolean, outPoint As IPoint, ByRef distanceAlongCurve As Double, ByRef distanceFromCurve As Double, ByRef bRightSide As Boolean) Implements ICurve.QueryPointAndDistance
            Throw New NotImplementedException("Polyline.QueryPointAndDistance")
        End Sub

        Public Sub ReverseOrientation() Implements ICurve.ReverseOrientation
            Throw New NotImplementedException("Polyline.ReverseOrientation")
        End Sub

        Public Sub GetSubcurve(fromDistance As Double, toDistance As Double, asRatio As Boolean, ByRef outSubcurve As ICurve) Implements ICurve.GetSubcurve
            Throw New NotImplementedException("Polyline.GetSubcurve")
        End Sub

        Public ReadOnly Property GeometryCount As Integer Implements IGeometryCollection.GeometryCount
            Get
                Throw New NotImplementedException("Polyline.GeometryCount")
            End Get
        End Property

        Public Sub AddGeometry(inGeometry As IGeometry, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements IGeometryCollection.AddGeometry
            Throw New NotImplementedException("Polyline.AddGeometry")
        End Sub

        Public Sub AddGeometryCollection(newGeometries As IGeometryCollection) Implements IGeometryCollection.AddGeometryCollection
            Throw New NotImplementedException("Polyline.AddGeometryCollection")
        End Sub

        Public ReadOnly Property PointCount As Integer Implements IPointCollection.PointCount
            Get
                Throw New NotImplementedException("Polyline.PointCount")
            End Get
        End Property

        Public ReadOnly Property Point(i As Integer) As IPoint Implements IPointCollection.Point
            Get
                Throw New NotImplementedException("Polyline.Point")
            End Get
        End Property

        Public Property MAware As Boolean Implements IMAware.MAware
            Get
                Return m_MAware
            End Get
            Set(value As Boolean)
                m_MAware = value
            End Set
        End Property

        Public Property ZAware As Boolean Implements IZAware.ZAware
            Get
                Return m_ZAware
            End Get
            Set(value As Boolean)
                m_ZAware = value
            End Set
        End Property

        Public ReadOnly Property MMin As Double Implements IMCollection.MMin
            Get
                Throw New NotImplementedException("Polyline.MMin")
            End Get
        End Property

        Public ReadOnly Property MMax As Double Implements IMCollection.MMax
            Get
                Throw New NotImplementedException("Polyline.MMax")
            End Get
        End Property

        Public Function Buffer(distance As Double) As IGeometry Implements ITopologicalOperator.Buffer
            Throw New NotImplementedException("Polyline.Buffer")
        End Function

        Public Function Intersect(other As IGeometry, resultDimension As esriGeometryDimension) As IGeometry Implements ITopologicalOperator.Intersect
            Throw New NotImplementedException("Polyline.Intersect")
        End Function

        Public Function Union(other As IGeometry) As IGeometry Implements ITopologicalOperator.Union
            Throw New NotImplementedException("Polyline.Union")
        End Function

        Public Sub ConstructUnion(geometries As IEnumGeometry) Implements ITopologicalOperator.ConstructUnion
            Throw New NotImplementedException("Polyline.ConstructUnion")
        End Sub

        Public Sub Simplify() Implements ITopologicalOperator.Simplify
            Throw New NotImplementedException("Polyline.Simplify")
        End Sub

        Public Property IsKnownSimple As Boolean Implements ITopologicalOperator2.IsKnownSimple
            Get
                Throw New NotImplementedException("Polyline.IsKnownSimple")
            End Get
            Set(value As Boolean)
                Throw New NotImplementedException("Polyline.IsKnownSimple")
            End Set
        End Property

        Public Function Disjoint(other As IGeometry) As Boolean Implements IRelationalOperator.Disjoint
            Throw New NotImplementedException("Polyline.Disjoint")
        End Function

        Public Function Touches(other As IGeometry) As Boolean Implements IRelationalOperator.Touches
            Throw New NotImplementedException("Polyline.Touches")
        End Function

        Public Function Within(other As IGeometry) As Boolean Implements IRelationalOperator.Within
            Throw New NotImplementedException("Polyline.Within")
        End Function

        Public Function ReturnDistance(other As IGeometry) As Double Implements IProximityOperator.ReturnDistance
            Throw New NotImplementedException("Polyline.ReturnDistance")
        End Function

        Public Function HitTest(QueryPoint As IPoint, searchRadius As Double, geometryPart As esriGeometryHitPartType, hitPoint As IPoint, ByRef hitDistance As Double, ByRef hitPartIndex As Integer, ByRef hitSegmentIndex As Integer, ByRef bRightSide As Boolean) As Boolean Implements IHitTest.HitTest
            Throw New NotImplementedException("Polyline.HitTest")
        End Function
    End Class

    Public Class PolylineClass
        Inherits Polyline
    End Class

    Public Class Polygon
        Implements IPolygon, IGeometry5, IArea, IGeometryCollection, IPointCollection4, IMAware, IZAware, IMCollection, ITopologicalOperator2, IRelationalOperator, IProximityOperator, IHitTest

        Private m_SR As ISpatialReference
        Private m_MAware As Boolean
        Private m_ZAware As Boolean

        Public ReadOnly Property GeometryType As esriGeometryType Implements IGeometry.GeometryType
            Get
                Return esriGeometryType.esriGeometryPolygon
            End Get
        End Property

        Public ReadOnly Property Envelope As IEnvelope Implements IGeometry.Envelope
            Get
                Throw New NotImplementedException("Polygon.Envelope")
            End Get
        End Property

        Public ReadOnly Property IsEmpty As Boolean Implements IGeometry.IsEmpty
            Get
                Throw New NotImplementedException("Polygon.IsEmpty")
            End Get
        End Property

        Public Property SpatialReference As ISpatialReference Implements IGeometry.SpatialReference
            Get
                Return m_SR
            End Get
            Set(value As ISpatialReference)
                m_SR = value
            End Set
        End Property

        Public Sub Project(newReferenceSystem As ISpatialReference) Implements IGeometry.Project
            Throw New NotImplementedException("Polygon.Project")
        End Sub

        Public Property FromPoint As IPoint Implements ICurve.FromPoint
            Get
                Throw New NotImplementedException("Polygon.FromPoint")
            End Get
            Set(value As IPoint)
                Throw New NotImplementedException("Polygon.FromPoint")
            End Set
        End Property

        Public Property ToPoint As IPoint Implements ICurve.ToPoint
            Get
                Throw New NotImplementedException("Polygon.ToPoint")
            End Get
            Set(value As IPoint)
                Throw New NotImplementedException("Polygon.ToPoint")
            End Set
        End Property

        Public ReadOnly Property Length As Double Implements ICurve.Length
            Get
                Throw New NotImplementedException("Polygon.Length")
            End Get
        End Property

        Public Sub QueryPoint(extension As esriSegmentExtension, distanceAlongCurve As Double, asRatio As Boolean, outPoint As IPoint) Implements ICurve.QueryPoint
            Throw New NotImplementedException("Polygon.QueryPoint")
        End Sub

        Public Sub QueryPointAndDistance(extension As esriSegmentExtension, inPoint As IPoint, asRatio As Boolean, outPoint As IPoint, ByRef distanceAlongCurve As Double, ByRef distanceFromCurve As Double, ByRef bRightSide As Boolean) Implements ICurve.QueryPointAndDistance
            Throw New NotImplementedException("Polygon.QueryPointAndDistance")
        End Sub

        Public Sub ReverseOrientation() Implements ICurve.ReverseOrientation
            Throw New NotImplementedException("Polygon.ReverseOrientation")
        End Sub

        Public Sub GetSubcurve(fromDistance As Double, toDistance As Double, asRatio As Boolean, ByRef outSubcurve As ICurve) Implements ICurve.GetSubcurve
            Throw New NotImplementedException("Polygon.GetSubcurve")
        End Sub

        Public ReadOnly Property Area As Double Implements IArea.Area
            Get
                Throw New NotImplementedException("Polygon.Area")
            End Get
        End Property

        Public ReadOnly Property Centroid As IPoint Implements IArea.Centroid
            Get
                Throw New NotImplementedException("Polygon.Centroid")
            End Get
        End Property

        Public ReadOnly Property GeometryCount As Integer Implements IGeometryCollection.GeometryCount
            Get
                Throw New NotImplementedException("Polygon.GeometryCount")
            End Get
        End Property

        Public Sub AddGeometry(inGeometry As IGeometry, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements IGeometryCollection.AddGeometry
            Throw New NotImplementedException("Polygon.AddGeometry")
        End Sub

        Public Sub AddGeometryCollection(newGeometries As IGeometryCollection) Implements IGeometryCollection.AddGeometryCollection
            Throw New NotImplementedException("Polygon.AddGeometryCollection")
        End Sub

        Public ReadOnly Property PointCount As Integer Implements IPointCollection.PointCount
            Get
                Throw New NotImplementedException("Polygon.PointCount")
            End Get
        End Property

        Public ReadOnly Property Point(i As Integer) As IPoint Implements IPointCollection.Point
            Get
                Throw New NotImplementedException("Polygon.Point")
            End Get
        End Property

        Public Property MAware As Boolean Implements IMAware.MAware
            Get
                Return m_MAware
            End Get
            Set(value As Boolean)
                m_MAware = value
            End Set
        End Property

        Public Property ZAware As Boolean Implements IZAware.ZAware
            Get
                Return m_ZAware
            End Get
            Set(value As Boolean)
                m_ZAware = value
            End Set
        End Property

        Public ReadOnly Property MMin As Double Implements IMCollection.MMin
            Get
                Throw New NotImplementedException("Polygon.MMin")
            End Get
        End Property

        Public ReadOnly Property MMax As Double Implements IMCollection.MMax
            Get
                Throw New NotImplementedException("Polygon.MMax")
            End Get
        End Property

        Public Function Buffer(distance As Double) As IGeometry Implements ITopologicalOperator.Buffer
            Throw New NotImplementedException("Polygon.Buffer")
        End Function

        Public Function Intersect(other As IGeometry, resultDimension As esriGeometryDimension) As IGeometry Implements ITopologicalOperator.Intersect
            Throw New NotImplementedException("Polygon.Intersect")
        End Function

        Public Function Union(other As IGeometry) As IGeometry Implements ITopologicalOperator.Union
            Throw New NotImplementedException("Polygon.Union")
        End Function

        Public Sub ConstructUnion(geometries As IEnumGeometry) Implements ITopologicalOperator.ConstructUnion
            Throw New NotImplementedException("Polygon.ConstructUnion")
        End Sub

        Public Sub Simplify() Implements ITopologicalOperator.Simplify
            Throw New NotImplementedException("Polygon.Simplify")
        End Sub

        Public Property IsKnownSimple As Boolean Implements ITopologicalOperator2.IsKnownSimple
            Get
                Throw New NotImplementedException("Polygon.IsKnownSimple")
            End Get
            Set(value As Boolean)
                Throw New NotImplementedException("Polygon.IsKnownSimple")
            End Set
        End Property

        Public Function Disjoint(other As IGeometry) As Boolean Implements IRelationalOperator.Disjoint
            Throw New NotImplementedException("Polygon.Disjoint")
        End Function

        Public Function Touches(other As IGeometry) As Boolean Implements IRelationalOperator.Touches
            Throw New NotImplementedException("Polygon.Touches")
        End Function

        Public Function Within(other As IGeometry) As Boolean Implements IRelationalOperator.Within
            Throw New NotImplementedException("Polygon.Within")
        End Function

        Public Function ReturnDistance(other As IGeometry) As Double Implements IProximityOperator.ReturnDistance
            Throw New NotImplementedException("Polygon.ReturnDistance")
        End Function

        Public Function HitTest(QueryPoint As IPoint, searchRadius As Double, geometryPart As esriGeometryHitPartType, hitPoint As IPoint, ByRef hitDistance As Double, ByRef hitPartIndex As Integer, ByRef hitSegmentIndex As Integer, ByRef bRightSide As Boolean) As Boolean Implements IHitTest.HitTest
            Throw New NotImplementedException("Polygon.HitTest")
        End Function
    End Class

    Public Class Envelope
        Implements IEnvelope, IGeometry5, IArea, IMAware, IZAware, IRelationalOperator, IProximityOperator

        Private m_XMin As Double = Double.NaN
        Private m_YMin As Double = Double.NaN
        Private m_XMax As Double = Double.NaN
        Private m_YMax As Double = Double.NaN
        Private m_SR As ISpatialReference
        Private m_MAware As Boolean
        Private m_ZAware As Boolean

        Public Property XMin As Double Implements IEnvelope.XMin
            Get
                Return m_XMin
            End Get
            Set(value As Double)
                m_XMin = value
            End Set
        End Property

        Public Property YMin As Double Implements IEnvelope.YMin
            Get
                Return m_YMin
            End Get
            Set(value As Double)
                m_YMin = value
            End Set
        End Property

        Public Property XMax As Double Implements IEnvelope.XMax
            Get
                Return m_XMax
            End Get
            Set(value As Double)
                m_XMax = value
            End Set
        End Property

        Public Property YMax As Double Implements IEnvelope.YMax
            Get
                Return m_YMax
            End Get
            Set(value As Double)
                m_YMax = value
            End Set
        End Property

        ' Setting Width or Height keeps the centre in place.
        Public Property Width As Double Implements IEnvelope.Width
            Get
                Return m_XMax - m_XMin
            End Get
            Set(value As Double)
                Dim c As Double = (m_XMin + m_XMax) / 2
                m_XMin = c - value / 2
                m_XMax = c + value / 2
            End Set
        End Property

        Public Property Height As Double Implements IEnvelope.Height
            Get
                Return m_YMax - m_YMin
            End Get
            Set(value As Double)
                Dim c As Double = (m_YMin + m_YMax) / 2
                m_YMin = c - value / 2
                m_YMax = c + value / 2
            End Set
        End Property

        Public Sub PutCoords(XMin As Double, YMin As Double, XMax As Double, YMax As Double) Implements IEnvelope.PutCoords
            m_XMin = Math.Min(XMin, XMax)
            m_XMax = Math.Max(XMin, XMax)
            m_YMin = Math.Min(YMin, YMax)
            m_YMax = Math.Max(YMin, YMax)
        End Sub

        ' asRatio: dx and dy scale width and height about the centre; otherwise they are added on each side.
        Public Sub Expand(dx As Double, dy As Double, asRatio As Boolean) Implements IEnvelope.Expand
            If IsEmpty Then Return
            If asRatio Then
                Width = Width * dx
                Height = Height * dy
            Else
                m_XMin -= dx
                m_XMax += dx
                m_YMin -= dy
                m_YMax += dy
            End If
        End Sub

        Public Sub CenterAt(p As IPoint) Implements IEnvelope.CenterAt
            Dim w As Double = Width
            Dim h As Double = Height
            m_XMin = p.X - w / 2
            m_XMax = p.X + w / 2
            m_YMin = p.Y - h / 2
            m_YMax = p.Y + h / 2
        End Sub

        Public Sub Union(inEnvelope As IEnvelope) Implements IEnvelope.Union
            If inEnvelope Is Nothing OrElse inEnvelope.IsEmpty Then Return
            If IsEmpty Then
                PutCoords(inEnvelope.XMin, inEnvelope.YMin, inEnvelope.XMax, inEnvelope.YMax)
            Else
                PutCoords(Math.Min(m_XMin, inEnvelope.XMin), Math.Min(m_YMin, inEnvelope.YMin), _
                          Math.Max(m_XMax, inEnvelope.XMax), Math.Max(m_YMax, inEnvelope.YMax))
            End If
        End Sub

        Public ReadOnly Property GeometryType As esriGeometryType Implements IGeometry.GeometryType
            Get
                Return esriGeometryType.esriGeometryEnvelope
            End Get
        End Property

        Public ReadOnly Property Envelope As IEnvelope Implements IGeometry.Envelope
            Get
                Dim pEnv As New Envelope
                If Not IsEmpty Then pEnv.PutCoords(m_XMin, m_YMin, m_XMax, m_YMax)
                pEnv.SpatialReference = m_SR
                Return pEnv
            End Get
        End Property

        Public ReadOnly Property IsEmpty As Boolean Implements IGeometry.IsEmpty
            Get
                Return Double.IsNaN(m_XMin) OrElse Double.IsNaN(m_YMin) OrElse Double.IsNaN(m_XMax) OrElse Double.IsNaN(m_YMax)
            End Get
        End Property

        Public Property SpatialReference As ISpatialReference Implements IGeometry.SpatialReference
            Get
                Return m_SR
            End Get
            Set(value As ISpatialReference)
                m_SR = value
            End Set
        End Property

        Public Sub Project(newReferenceSystem As ISpatialReference) Implements IGeometry.Project
            Throw New NotImplementedException("Envelope.Project")
        End Sub

        Public ReadOnly Property Area As Double Implements IArea.Area
            Get
                Throw New NotImplementedException("Envelope.Area")
            End Get
        End Property

        Public ReadOnly Property Centroid As IPoint Implements IArea.Centroid
            Get
                Throw New NotImplementedException("Envelope.Centroid")
            End Get
        End Property

        Public Property MAware As Boolean Implements IMAware.MAware
            Get
                Return m_MAware
            End Get
            Set(value As Boolean)
                m_MAware = value
            End Set
        End Property

        Public Property ZAware As Boolean Implements IZAware.ZAware
            Get
                Return m_ZAware
            End Get
            Set(value As Boolean)
                m_ZAware = value
            End Set
        End Property

        Public Function Disjoint(other As IGeometry) As Boolean Implements IRelationalOperator.Disjoint
            Throw New NotImplementedException("Envelope.Disjoint")
        End Function

        Public Function Touches(other As IGeometry) As Boolean Implements IRelationalOperator.Touches
            Throw New NotImplementedException("Envelope.Touches")
        End Function

        Public Function Within(other As IGeometry) As Boolean Implements IRelationalOperator.Within
            Throw New NotImplementedException("Envelope.Within")
        End Function

        Public Function ReturnDistance(other As IGeometry) As Double Implements IProximityOperator.ReturnDistance
            Throw New NotImplementedException("Envelope.ReturnDistance")
        End Function
    End Class

    Public Class EnvelopeClass
        Inherits Envelope
    End Class

    ' A plain ordered holder of geometries.
    Public Class GeometryBag
        Implements IGeometryBag, IGeometry5, IGeometryCollection, IEnumGeometry

        Private ReadOnly m_Geometries As New System.Collections.Generic.List(Of IGeometry)
        Private m_SR As ISpatialReference

        Public ReadOnly Property GeometryType As esriGeometryType Implements IGeometry.GeometryType
            Get
                Return esriGeometryType.esriGeometryBag
            End Get
        End Property

        Public ReadOnly Property Envelope As IEnvelope Implements IGeometry.Envelope
            Get
                Throw New NotImplementedException("GeometryBag.Envelope")
            End Get
        End Property

        Public ReadOnly Property IsEmpty As Boolean Implements IGeometry.IsEmpty
            Get
                Return m_Geometries.Count = 0
            End Get
        End Property

        Public Property SpatialReference As ISpatialReference Implements IGeometry.SpatialReference
            Get
                Return m_SR
            End Get
            Set(value As ISpatialReference)
                m_SR = value
            End Set
        End Property

        Public Sub Project(newReferenceSystem As ISpatialReference) Implements IGeometry.Project
            Throw New NotImplementedException("GeometryBag.Project")
        End Sub

        Public ReadOnly Property GeometryCount As Integer Implements IGeometryCollection.GeometryCount
            Get
                Return m_Geometries.Count
            End Get
        End Property

        Public Sub AddGeometry(inGeometry As IGeometry, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements IGeometryCollection.AddGeometry
            Dim iBefore As Integer = -1
            If before IsNot Nothing AndAlso Not TypeOf before Is System.Reflection.Missing Then iBefore = CInt(before)
            Dim iAfter As Integer = -1
            If after IsNot Nothing AndAlso Not TypeOf after Is System.Reflection.Missing Then iAfter = CInt(after)
            If iBefore >= 0 Then
                m_Geometries.Insert(iBefore, inGeometry)
            ElseIf iAfter >= 0 Then
                m_Geometries.Insert(iAfter + 1, inGeometry)
            Else
                m_Geometries.Add(inGeometry)
            End If
        End Sub

        Public Sub AddGeometryCollection(newGeometries As IGeometryCollection) Implements IGeometryCollection.AddGeometryCollection
            Dim pBag As GeometryBag = TryCast(newGeometries, GeometryBag)
            If pBag Is Nothing Then Throw New NotImplementedException("GeometryBag.AddGeometryCollection")
            m_Geometries.AddRange(pBag.m_Geometries.ToArray())
        End Sub
    End Class

    ' ---------------------------------------------------------------- classes: spatial references

    Public Class ProjectedCoordinateSystemClass
        Implements IProjectedCoordinateSystem, ISpatialReference2, IProjectedCoordinateSystemEdit, IControlPrecision2

        Private m_IsHighPrecision As Boolean = True

        Public ReadOnly Property FactoryCode As Integer Implements ISpatialReference.FactoryCode
            Get
                Throw New NotImplementedException("ProjectedCoordinateSystem.FactoryCode")
            End Get
        End Property

        Public Sub Define(Optional ByRef Name As Object = Nothing, Optional ByRef [Alias] As Object = Nothing, Optional ByRef abbreviation As Object = Nothing, Optional ByRef remarks As Object = Nothing, Optional ByRef usage As Object = Nothing, Optional ByRef geographicCoordinateSystem As Object = Nothing, Optional ByRef projectedUnit As Object = Nothing, Optional ByRef projection As Object = Nothing, Optional ByRef parameters As Object = Nothing) Implements IProjectedCoordinateSystemEdit.Define
            Throw New NotImplementedException("ProjectedCoordinateSystem.Define")
        End Sub

        Public Property IsHighPrecision As Boolean Implements IControlPrecision2.IsHighPrecision
            Get
                Return m_IsHighPrecision
            End Get
            Set(value As Boolean)
                m_IsHighPrecision = value
            End Set
        End Property
    End Class

    Public Class SpatialReferenceEnvironment
        Implements ISpatialReferenceFactory2

        Public Function CreateProjection(projectionType As Integer) As IProjection Implements ISpatialReferenceFactory.CreateProjection
            Throw New NotImplementedException("SpatialReferenceEnvironment.CreateProjection")
        End Function

        Public Function CreateUnit(unitType As Integer) As ILinearUnit Implements ISpatialReferenceFactory.CreateUnit
            Throw New NotImplementedException("SpatialReferenceEnvironment.CreateUnit")
        End Function

        Public Function CreateGeographicCoordinateSystem(gcsType As Integer) As IGeographicCoordinateSystem Implements ISpatialReferenceFactory.CreateGeographicCoordinateSystem
            Throw New NotImplementedException("SpatialReferenceEnvironment.CreateGeographicCoordinateSystem")
        End Function

        Public Function CreateParameter(parameterType As Integer) As IParameter Implements ISpatialReferenceFactory.CreateParameter
            Throw New NotImplementedException("SpatialReferenceEnvironment.CreateParameter")
        End Function
    End Class

    Public Class SpatialReferenceEnvironmentClass
        Inherits SpatialReferenceEnvironment
    End Class

    ' ---------------------------------------------------------------- enums

    Public Enum esriGeometryType
        esriGeometryNull = 0
        esriGeometryPoint = 1
        esriGeometryMultipoint = 2
        esriGeometryPolyline = 3
        esriGeometryPolygon = 4
        esriGeometryEnvelope = 5
        esriGeometryBag = 6
    End Enum

    Public Enum esriGeometryDimension
        esriGeometry0Dimension = 0
        esriGeometry1Dimension = 1
        esriGeometry2Dimension = 2
    End Enum

    Public Enum esriGeometryHitPartType
        esriGeometryPartNone = 0
        esriGeometryPartVertex = 1
        esriGeometryPartBoundary = 2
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
        esriUnknownUnits = 0
        esriFeet = 1
        esriDecimalDegrees = 2
    End Enum

End Namespace
