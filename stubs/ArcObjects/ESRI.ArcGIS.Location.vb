' Stand-in for the ArcGIS host's ESRI.ArcGIS.Location library (not the host's code).
Namespace ESRI.ArcGIS.Location

    Public Interface IRouteLocation
        Property RouteID() As Object
        Property MeasureUnit() As ESRI.ArcGIS.Geometry.esriUnits
        Property LateralOffset() As Double
    End Interface

    Public Interface IRouteLocator2
        Sub Locate(ByVal location As IRouteLocation, ByRef result As ESRI.ArcGIS.Geometry.IGeometry, ByRef locatingError As esriLocatingError)
    End Interface

    Public Interface IRouteLocatorName
        Property RouteFeatureClassName() As ESRI.ArcGIS.Geodatabase.IName
        Property RouteIDFieldName() As String
        Property RouteIDIsUnique() As Boolean
        Property RouteMeasureUnit() As ESRI.ArcGIS.Geometry.esriUnits
        Property RouteWhereClause() As String
    End Interface

    Public Interface IRouteMeasureLineLocation
        Inherits IRouteLocation
        Property FromMeasure() As Double
        Property ToMeasure() As Double
    End Interface

    Public Interface IRouteMeasurePointLocation
        Inherits IRouteLocation
        Property Measure() As Double
    End Interface

    ''' <summary>A stretch of a route between two measures.</summary>
    Public Class RouteMeasureLineLocation
        Implements IRouteMeasureLineLocation

        Private m_routeID As Object
        Private m_measureUnit As ESRI.ArcGIS.Geometry.esriUnits
        Private m_lateralOffset As Double

        Public Property RouteID() As Object Implements IRouteLocation.RouteID
            Get
                Return m_routeID
            End Get
            Set(ByVal value As Object)
                m_routeID = value
            End Set
        End Property

        Public Property MeasureUnit() As ESRI.ArcGIS.Geometry.esriUnits Implements IRouteLocation.MeasureUnit
            Get
                Return m_measureUnit
            End Get
            Set(ByVal value As ESRI.ArcGIS.Geometry.esriUnits)
                m_measureUnit = value
            End Set
        End Property

        Public Property LateralOffset() As Double Implements IRouteLocation.LateralOffset
            Get
                Return m_lateralOffset
            End Get
            Set(ByVal value As Double)
                m_lateralOffset = value
            End Set
        End Property

        Private m_fromMeasure As Double
        Private m_toMeasure As Double

        Public Property FromMeasure() As Double Implements IRouteMeasureLineLocation.FromMeasure
            Get
                Return m_fromMeasure
            End Get
            Set(ByVal value As Double)
                m_fromMeasure = value
            End Set
        End Property

        Public Property ToMeasure() As Double Implements IRouteMeasureLineLocation.ToMeasure
            Get
                Return m_toMeasure
            End Get
            Set(ByVal value As Double)
                m_toMeasure = value
            End Set
        End Property
    End Class

    ''' <summary>One measure on a route.</summary>
    Public Class RouteMeasurePointLocation
        Implements IRouteMeasurePointLocation

        Private m_routeID As Object
        Private m_measureUnit As ESRI.ArcGIS.Geometry.esriUnits
        Private m_lateralOffset As Double

        Public Property RouteID() As Object Implements IRouteLocation.RouteID
            Get
                Return m_routeID
            End Get
            Set(ByVal value As Object)
                m_routeID = value
            End Set
        End Property

        Public Property MeasureUnit() As ESRI.ArcGIS.Geometry.esriUnits Implements IRouteLocation.MeasureUnit
            Get
                Return m_measureUnit
            End Get
            Set(ByVal value As ESRI.ArcGIS.Geometry.esriUnits)
                m_measureUnit = value
            End Set
        End Property

        Public Property LateralOffset() As Double Implements IRouteLocation.LateralOffset
            Get
                Return m_lateralOffset
            End Get
            Set(ByVal value As Double)
                m_lateralOffset = value
            End Set
        End Property

        Private m_measure As Double

        Public Property Measure() As Double Implements IRouteMeasurePointLocation.Measure
            Get
                Return m_measure
            End Get
            Set(ByVal value As Double)
                m_measure = value
            End Set
        End Property
    End Class

    ''' <summary>Names a route locator: the route feature class and how routes are identified.</summary>
    Public Class RouteMeasureLocatorName
        Implements IRouteLocatorName, ESRI.ArcGIS.Geodatabase.IName

        Private m_routeFeatureClassName As ESRI.ArcGIS.Geodatabase.IName
        Private m_routeIDFieldName As String = ""
        Private m_routeIDIsUnique As Boolean
        Private m_routeMeasureUnit As ESRI.ArcGIS.Geometry.esriUnits
        Private m_routeWhereClause As String = ""

        Public Function Open() As Object Implements ESRI.ArcGIS.Geodatabase.IName.Open
            Throw New NotImplementedException("RouteMeasureLocatorName.Open")
        End Function

        Public Property RouteFeatureClassName() As ESRI.ArcGIS.Geodatabase.IName Implements IRouteLocatorName.RouteFeatureClassName
            Get
                Return m_routeFeatureClassName
            End Get
            Set(ByVal value As ESRI.ArcGIS.Geodatabase.IName)
                m_routeFeatureClassName = value
            End Set
        End Property

        Public Property RouteIDFieldName() As String Implements IRouteLocatorName.RouteIDFieldName
            Get
                Return m_routeIDFieldName
            End Get
            Set(ByVal value As String)
                m_routeIDFieldName = value
            End Set
        End Property

        Public Property RouteIDIsUnique() As Boolean Implements IRouteLocatorName.RouteIDIsUnique
            Get
                Return m_routeIDIsUnique
            End Get
            Set(ByVal value As Boolean)
                m_routeIDIsUnique = value
            End Set
        End Property

        Public Property RouteMeasureUnit() As ESRI.ArcGIS.Geometry.esriUnits Implements IRouteLocatorName.RouteMeasureUnit
            Get
                Return m_routeMeasureUnit
            End Get
            Set(ByVal value As ESRI.ArcGIS.Geometry.esriUnits)
                m_routeMeasureUnit = value
            End Set
        End Property

        Public Property RouteWhereClause() As String Implements IRouteLocatorName.RouteWhereClause
            Get
                Return m_routeWhereClause
            End Get
            Set(ByVal value As String)
                m_routeWhereClause = value
            End Set
        End Property
    End Class

    Public Enum esriLocatingError
        esriLocatingOK = 0
    End Enum

End Namespace

