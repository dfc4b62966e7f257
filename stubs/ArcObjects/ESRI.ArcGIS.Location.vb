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

        Public Property RouteID() As Object Implements IRouteLocation.RouteID
        Public Property MeasureUnit() As ESRI.ArcGIS.Geometry.esriUnits Implements IRouteLocation.MeasureUnit
        Public Property LateralOffset() As Double Implements IRouteLocation.LateralOffset

        Public Property FromMeasure() As Double Implements IRouteMeasureLineLocation.FromMeasure
        Public Property ToMeasure() As Double Implements IRouteMeasureLineLocation.ToMeasure
    End Class

    ''' <summary>One measure on a route.</summary>
    Public Class RouteMeasurePointLocation
        Implements IRouteMeasurePointLocation

        Public Property RouteID() As Object Implements IRouteLocation.RouteID
        Public Property MeasureUnit() As ESRI.ArcGIS.Geometry.esriUnits Implements IRouteLocation.MeasureUnit
        Public Property LateralOffset() As Double Implements IRouteLocation.LateralOffset

        Public Property Measure() As Double Implements IRouteMeasurePointLocation.Measure
    End Class

    ''' <summary>Names a route locator: the route feature class and how routes are identified.</summary>
    Public Class RouteMeasureLocatorName
        Implements IRouteLocatorName, ESRI.ArcGIS.Geodatabase.IName

        ''' <summary>The route locator over the named route feature class.</summary>
        Public Function Open() As Object Implements ESRI.ArcGIS.Geodatabase.IName.Open
            If RouteFeatureClassName Is Nothing Then Throw New InvalidOperationException("RouteFeatureClassName is not set.")
            Dim pRoutes As ESRI.ArcGIS.Geodatabase.IFeatureClass = TryCast(RouteFeatureClassName.Open(), ESRI.ArcGIS.Geodatabase.IFeatureClass)
            If pRoutes Is Nothing Then Throw New InvalidOperationException("RouteFeatureClassName does not name a feature class.")
            If String.IsNullOrEmpty(RouteIDFieldName) Then Throw New InvalidOperationException("RouteIDFieldName is not set.")
            ' RouteMeasureUnit is not passed to the locator, so the stub never uses it, unlike
            ' ArcObjects, whose locator converts between the route's measure unit and the
            ' location's MeasureUnit.
            Return New RouteMeasureLocator(pRoutes, RouteIDFieldName, RouteIDIsUnique, RouteWhereClause)
        End Function

        Public Property RouteFeatureClassName() As ESRI.ArcGIS.Geodatabase.IName Implements IRouteLocatorName.RouteFeatureClassName
        Public Property RouteIDFieldName() As String = "" Implements IRouteLocatorName.RouteIDFieldName
        Public Property RouteIDIsUnique() As Boolean Implements IRouteLocatorName.RouteIDIsUnique
        Public Property RouteMeasureUnit() As ESRI.ArcGIS.Geometry.esriUnits Implements IRouteLocatorName.RouteMeasureUnit
        Public Property RouteWhereClause() As String = "" Implements IRouteLocatorName.RouteWhereClause
    End Class

    ''' <summary>
    ''' Locates route locations on the routes of a feature class: the features whose route-ID field
    ''' holds the location's route ID (compared as text), their measures read from the M values of
    ''' their vertices and interpolated between them. Measure units are not converted.
    ''' </summary>
    Public Class RouteMeasureLocator
        Implements IRouteLocator2

        Private ReadOnly m_routes As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Private ReadOnly m_idField As String
        Private ReadOnly m_unique As Boolean
        Private ReadOnly m_where As String

        Friend Sub New(ByVal pRoutes As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByVal sIDField As String, ByVal bUnique As Boolean, ByVal sWhere As String)
            m_routes = pRoutes
            m_idField = sIDField
            m_unique = bUnique
            m_where = sWhere
        End Sub

        ''' <summary>The route's features in OID order (only the first when route IDs are unique).</summary>
        Private Function FindRoutes(ByVal vRouteID As Object) As List(Of ESRI.ArcGIS.Geodatabase.IFeature)
            Dim lField As Integer = m_routes.FindField(m_idField)
            If lField < 0 Then Throw New ArgumentException("The route feature class has no field " & m_idField & ".")
            Dim pFilter As ESRI.ArcGIS.Geodatabase.IQueryFilter = Nothing
            If Not String.IsNullOrEmpty(m_where) Then
                pFilter = New ESRI.ArcGIS.Geodatabase.QueryFilter
                pFilter.WhereClause = m_where
            End If
            Dim sID As String = CStr(vRouteID)
            Dim pFound As New SortedDictionary(Of Integer, ESRI.ArcGIS.Geodatabase.IFeature)
            Dim pCursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor = m_routes.Search(pFilter, False)
            Dim pFeature As ESRI.ArcGIS.Geodatabase.IFeature = pCursor.NextFeature
            Do Until pFeature Is Nothing
                Dim v As Object = pFeature.Value(lField)
                If Not IsDBNull(v) AndAlso v IsNot Nothing AndAlso String.Equals(CStr(v), sID, StringComparison.Ordinal) Then pFound(pFeature.OID) = pFeature
                pFeature = pCursor.NextFeature
            Loop
            Dim pList As New List(Of ESRI.ArcGIS.Geodatabase.IFeature)(pFound.Values)
            If m_unique AndAlso pList.Count > 1 Then pList.RemoveRange(1, pList.Count - 1)
            Return pList
        End Function

        ''' <summary>
        ''' A point location gives the point (with its M) where the route first has the measure; a
        ''' line location the part of the route between the two measures, in the route's direction.
        ''' A line reaching past the route's measures is cut at its ends (error From/ToPartialMatch);
        ''' one wholly outside, an unknown route or a measure the route does not have gives Nothing.
        ''' </summary>
        Public Sub Locate(ByVal location As IRouteLocation, ByRef result As ESRI.ArcGIS.Geometry.IGeometry, ByRef locatingError As esriLocatingError) Implements IRouteLocator2.Locate
            If location Is Nothing Then Throw New ArgumentNullException("location")
            ' The ArcObjects route locator shifts the located shape sideways by a nonzero lateral
            ' offset; this stub throws NotSupportedException instead and handles only an offset of
            ' 0.
            If location.LateralOffset <> 0 Then Throw New NotSupportedException("The stand-in locates on the route only (lateral offset 0).")
            result = Nothing
            locatingError = esriLocatingError.esriLocatingOK
            If location.RouteID Is Nothing OrElse IsDBNull(location.RouteID) Then
                locatingError = esriLocatingError.esriLocatingInvalidRID
                Return
            End If
            Dim pRoutes As List(Of ESRI.ArcGIS.Geodatabase.IFeature) = FindRoutes(location.RouteID)
            If pRoutes.Count = 0 Then
                locatingError = esriLocatingError.esriLocatingRouteNotFound
                Return
            End If
            locatingError = esriLocatingError.esriLocatingCannotFindLocation
            For Each pRoute As ESRI.ArcGIS.Geodatabase.IFeature In pRoutes
                Dim pShape As ESRI.ArcGIS.Geometry.IGeometry = pRoute.ShapeCopy
                Dim v As List(Of ESRI.ArcGIS.Geodatabase.NetVertex) = ESRI.ArcGIS.Geodatabase.NetworkGeometry.Vertices(pShape)
                Dim dMin, dMax As Double
                ESRI.ArcGIS.Geodatabase.NetworkGeometry.MeasureRange(v, dMin, dMax)
                If Double.IsNaN(dMin) Then
                    locatingError = esriLocatingError.esriLocatingRouteMeasuresNull
                    Continue For
                End If
                If TypeOf location Is IRouteMeasurePointLocation Then
                    Dim dAlong As Double
                    If ESRI.ArcGIS.Geodatabase.NetworkGeometry.DistanceAtMeasure(v, CType(location, IRouteMeasurePointLocation).Measure, dAlong) Then
                        Dim p As ESRI.ArcGIS.Geodatabase.NetVertex = ESRI.ArcGIS.Geodatabase.NetworkGeometry.PointAtDistance(v, dAlong)
                        p.M = CType(location, IRouteMeasurePointLocation).Measure
                        result = ESRI.ArcGIS.Geodatabase.NetworkGeometry.MakePoint(p, pShape.SpatialReference)
                        locatingError = esriLocatingError.esriLocatingOK
                        Return
                    End If
                ElseIf TypeOf location Is IRouteMeasureLineLocation Then
                    Dim pLine As IRouteMeasureLineLocation = CType(location, IRouteMeasureLineLocation)
                    Dim dLow As Double = Math.Min(pLine.FromMeasure, pLine.ToMeasure)
                    Dim dHigh As Double = Math.Max(pLine.FromMeasure, pLine.ToMeasure)
                    If dHigh < dMin OrElse dLow > dMax Then Continue For
                    Dim eError As esriLocatingError = esriLocatingError.esriLocatingOK
                    If dLow < dMin Then dLow = dMin : eError = If(pLine.FromMeasure <= pLine.ToMeasure, esriLocatingError.esriLocatingFromPartialMatch, esriLocatingError.esriLocatingToPartialMatch)
                    If dHigh > dMax Then dHigh = dMax : eError = If(eError <> esriLocatingError.esriLocatingOK, esriLocatingError.esriLocatingFromToPartialMatch, If(pLine.FromMeasure <= pLine.ToMeasure, esriLocatingError.esriLocatingToPartialMatch, esriLocatingError.esriLocatingFromPartialMatch))
                    Dim d1, d2 As Double
                    If Not ESRI.ArcGIS.Geodatabase.NetworkGeometry.DistanceAtMeasure(v, dLow, d1) OrElse Not ESRI.ArcGIS.Geodatabase.NetworkGeometry.DistanceAtMeasure(v, dHigh, d2) Then Continue For
                    Dim pCurve As ESRI.ArcGIS.Geometry.ICurve = CType(pShape, ESRI.ArcGIS.Geometry.ICurve)
                    Dim pPart As ESRI.ArcGIS.Geometry.ICurve = New ESRI.ArcGIS.Geometry.Polyline
                    pCurve.GetSubcurve(Math.Min(d1, d2), Math.Max(d1, d2), False, pPart)
                    result = pPart
                    locatingError = eError
                    Return
                Else
                    Throw New NotSupportedException("The stand-in locates route measure points and lines only.")
                End If
            Next
        End Sub
    End Class

    Public Enum esriLocatingError
        esriLocatingOK = 0
        esriLocatingRouteNotFound = 1
        esriLocatingInvalidRID = 2
        esriLocatingRouteMeasuresNull = 3
        esriLocatingCannotFindLocation = 4
        esriLocatingFromPartialMatch = 5
        esriLocatingToPartialMatch = 6
        esriLocatingFromToPartialMatch = 7
    End Enum

End Namespace
