' Stand-in for the ArcGIS host's ESRI.ArcGIS.Geodatabase library, geometric network part (not the host's code).
Namespace ESRI.ArcGIS.Geodatabase

    Public Interface IGeometricNetwork
        ReadOnly Property Network() As INetwork
        Function GeometryForEdgeEID(ByVal edgeEID As Integer) As ESRI.ArcGIS.Geometry.IGeometry
    End Interface

    Public Interface INetwork
        Function CreateForwardStar(ByVal isDirected As Boolean, ByVal junctionWeight As INetWeight, ByVal fromToEdgeWeight As INetWeight, ByVal toFromEdgeWeight As INetWeight, ByVal edgeFilterWeight As INetWeight) As IForwardStar
    End Interface

    Public Interface INetElements
        Function IsValidElement(ByVal EID As Integer, ByVal elementType As esriElementType) As Boolean
        Sub QueryIDs(ByVal EID As Integer, ByVal elementType As esriElementType, ByRef userClassID As Integer, ByRef userID As Integer, ByRef userSubID As Integer)
    End Interface

    Public Interface IForwardStar
        Sub FindAdjacent(ByVal parentEdgeEID As Integer, ByVal junctionEID As Integer, ByRef adjacentEdgeCount As Integer)
        Sub QueryAdjacentEdge(ByVal index As Integer, ByRef adjacentEdgeEID As Integer, ByRef reverseOrientation As Boolean, ByRef adjacentEdgeWeightValue As Object)
        Sub QueryAdjacentJunction(ByVal index As Integer, ByRef adjacentJunctionEID As Integer, ByRef adjacentJunctionWeightValue As Object)
    End Interface

    Public Interface IEnumNetEID
        Function [Next]() As Integer
        Sub Reset()
    End Interface

    Public Interface IEnumNetEIDBuilder
        Property Network() As INetwork
        Property ElementType() As esriElementType
        Sub Add(ByVal EID As Integer)
    End Interface

    Public Interface IEIDHelper
        Property GeometricNetwork() As IGeometricNetwork
        Property ReturnFeatures() As Boolean
        Property ReturnGeometries() As Boolean
        Function CreateEnumEIDInfo(ByVal enumNetEID As IEnumNetEID) As IEnumEIDInfo
    End Interface

    Public Interface IEIDInfo
        ReadOnly Property Feature() As IFeature
    End Interface

    Public Interface IEnumEIDInfo
        Function [Next]() As IEIDInfo
        Sub Reset()
    End Interface

    Public Interface INetworkFeature
        ReadOnly Property GeometricNetwork() As IGeometricNetwork
    End Interface

    Public Interface IEdgeFeature
        ReadOnly Property FromJunctionEID() As Integer
        ReadOnly Property ToJunctionEID() As Integer
        ReadOnly Property GeometryForEdgeElement(ByVal subID As Integer) As ESRI.ArcGIS.Geometry.IGeometry
    End Interface

    Public Interface ISimpleEdgeFeature
        ReadOnly Property EID() As Integer
    End Interface

    Public Interface IComplexEdgeFeature
        ReadOnly Property GeometryForEID(ByVal EID As Integer) As ESRI.ArcGIS.Geometry.IGeometry
    End Interface

    Public Interface IComplexNetworkFeature
        Function FindEdgeEID(ByVal point As ESRI.ArcGIS.Geometry.IPoint) As Integer
    End Interface

    Public Interface ISimpleNetworkFeature
    End Interface

    Public Interface INetWeight
    End Interface

    ''' <summary>
    ''' The geometric network over one flowline feature class: every feature with a line of two or
    ''' more vertices is one edge, and the end points that coincide are one junction. Edge EIDs run
    ''' 1, 2, ... in OID order; junction EIDs 1, 2, ... in the order the end points are met (from
    ''' point, then to point, of each edge in OID order), so the EIDs stay the same as long as the
    ''' data does. Flow runs along the digitized direction, from-point to to-point. The network is
    ''' read again from the feature class each time it is asked for, so edits are seen.
    ''' </summary>
    Public Class GeometricNetwork
        Implements IGeometricNetwork, INetwork, INetElements, IFeatureClassContainer

        ''' <summary>End points closer than this (in map units, on each axis) are one junction.</summary>
        Friend Const JunctionTolerance As Double = 0.000001

        Private Shared ReadOnly s_networks As New System.Runtime.CompilerServices.ConditionalWeakTable(Of IFeatureClass, GeometricNetwork)

        Private ReadOnly m_edgeOIDs As New List(Of Integer)
        Private ReadOnly m_edgeFrom As New List(Of Integer)
        Private ReadOnly m_edgeTo As New List(Of Integer)
        Private ReadOnly m_edgeLength As New List(Of Double)
        Private ReadOnly m_edgeVertices As New List(Of List(Of NetVertex))
        Private ReadOnly m_edgeByOID As New Dictionary(Of Integer, Integer)
        Private ReadOnly m_junctionByKey As New Dictionary(Of String, Integer)
        Private ReadOnly m_incident As New List(Of List(Of Integer))

        Private Sub New(ByVal pClass As IFeatureClass)
            Me.FeatureClass = pClass
        End Sub

        ''' <summary>True for the classes that take part in a network: polyline classes whose name ends
        ''' with "Flowline" (any case, any owner prefix), as the add-in tells flowlines apart.</summary>
        Friend Shared Function IsNetworkClass(ByVal pClass As IFeatureClass) As Boolean
            If pClass Is Nothing Then Return False
            If pClass.ShapeType <> ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline Then Return False
            Dim pDataset As IDataset = TryCast(pClass, IDataset)
            If pDataset Is Nothing Then Return False
            Return pDataset.Name.EndsWith("FLOWLINE", StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>The network of a flowline class (one object per class), read afresh from its
        ''' features; Nothing for a class that is not in a network.</summary>
        Friend Shared Function ForClass(ByVal pClass As IFeatureClass) As GeometricNetwork
            If Not IsNetworkClass(pClass) Then Return Nothing
            Dim pNet As GeometricNetwork
            SyncLock s_networks
                pNet = s_networks.GetValue(pClass, Function(k) New GeometricNetwork(k))
            End SyncLock
            pNet.Build()
            Return pNet
        End Function

        Friend Shared Function IsEdgeType(ByVal elementType As esriElementType) As Boolean
            Return elementType = esriElementType.esriETEdge
        End Function

        Private Sub Build()
            m_edgeOIDs.Clear() : m_edgeFrom.Clear() : m_edgeTo.Clear() : m_edgeLength.Clear()
            m_edgeVertices.Clear() : m_edgeByOID.Clear() : m_junctionByKey.Clear() : m_incident.Clear()
            Dim pShapes As New SortedDictionary(Of Integer, ESRI.ArcGIS.Geometry.IGeometry)
            Dim pCursor As IFeatureCursor = FeatureClass.Search(Nothing, False)
            Dim pFeature As IFeature = pCursor.NextFeature
            Do Until pFeature Is Nothing
                pShapes(pFeature.OID) = pFeature.Shape
                pFeature = pCursor.NextFeature
            Loop
            For Each kv As KeyValuePair(Of Integer, ESRI.ArcGIS.Geometry.IGeometry) In pShapes
                Dim pVertices As List(Of NetVertex) = NetworkGeometry.Vertices(kv.Value)
                If pVertices.Count < 2 Then Continue For
                Dim lFrom As Integer = JunctionAt(pVertices(0))
                Dim lTo As Integer = JunctionAt(pVertices(pVertices.Count - 1))
                m_edgeOIDs.Add(kv.Key)
                m_edgeFrom.Add(lFrom)
                m_edgeTo.Add(lTo)
                m_edgeLength.Add(NetworkGeometry.Length(pVertices))
                m_edgeVertices.Add(pVertices)
                Dim lEID As Integer = m_edgeOIDs.Count
                m_edgeByOID(kv.Key) = lEID
                m_incident(lFrom - 1).Add(lEID)
                If lTo <> lFrom Then m_incident(lTo - 1).Add(lEID)
            Next
        End Sub

        Private Function JunctionAt(ByVal v As NetVertex) As Integer
            Dim sKey As String = Math.Round(v.X / JunctionTolerance).ToString(Globalization.CultureInfo.InvariantCulture) & "," & _
                                 Math.Round(v.Y / JunctionTolerance).ToString(Globalization.CultureInfo.InvariantCulture)
            Dim lEID As Integer
            If m_junctionByKey.TryGetValue(sKey, lEID) Then Return lEID
            m_incident.Add(New List(Of Integer))
            lEID = m_incident.Count
            m_junctionByKey(sKey) = lEID
            Return lEID
        End Function

#Region "Friend plumbing (PointToEID, the network features, the Utility Network Analyst)"
        Friend ReadOnly Property FeatureClass() As IFeatureClass

        Friend ReadOnly Property JunctionCount() As Integer
            Get
                Return m_incident.Count
            End Get
        End Property

        Private Sub CheckEdge(ByVal lEID As Integer)
            If lEID < 1 OrElse lEID > m_edgeOIDs.Count Then Throw New ArgumentException("EID " & lEID & " is not an edge of the network.")
        End Sub

        Friend Function EdgeFromJunction(ByVal lEID As Integer) As Integer
            CheckEdge(lEID)
            Return m_edgeFrom(lEID - 1)
        End Function

        Friend Function EdgeToJunction(ByVal lEID As Integer) As Integer
            CheckEdge(lEID)
            Return m_edgeTo(lEID - 1)
        End Function

        Friend Function EdgeLength(ByVal lEID As Integer) As Double
            CheckEdge(lEID)
            Return m_edgeLength(lEID - 1)
        End Function

        Friend Function EdgeOID(ByVal lEID As Integer) As Integer
            CheckEdge(lEID)
            Return m_edgeOIDs(lEID - 1)
        End Function

        Friend Function EdgeFeature(ByVal lEID As Integer) As IFeature
            Return FeatureClass.GetFeature(EdgeOID(lEID))
        End Function

        ''' <summary>The edge EID of a feature of the class; 0 when the feature is no edge.</summary>
        Friend Function EdgeOfOID(ByVal lOID As Integer) As Integer
            Dim lEID As Integer
            If m_edgeByOID.TryGetValue(lOID, lEID) Then Return lEID
            Return 0
        End Function

        ''' <summary>The edges that end at a junction.</summary>
        Friend Function IncidentEdges(ByVal lJunctionEID As Integer) As List(Of Integer)
            If lJunctionEID < 1 OrElse lJunctionEID > m_incident.Count Then Throw New ArgumentException("EID " & lJunctionEID & " is not a junction of the network.")
            Return m_incident(lJunctionEID - 1)
        End Function

        ''' <summary>
        ''' The edge nearest (x, y) within the tolerance: its EID (0 if none is that near), the nearest
        ''' point on it (with the M there) and the fraction (0 to 1) of the edge's length before it.
        ''' On equal distances the lower EID wins.
        ''' </summary>
        Friend Function NearestEdge(ByVal x As Double, ByVal y As Double, ByVal dTolerance As Double, ByRef nearest As NetVertex, ByRef dRatio As Double) As Integer
            Dim lBest As Integer = 0
            Dim dBest As Double = Double.PositiveInfinity
            For i As Integer = 0 To m_edgeVertices.Count - 1
                Dim dAlong, dFrom As Double
                Dim v As NetVertex = NetworkGeometry.Nearest(m_edgeVertices(i), x, y, dAlong, dFrom)
                If dFrom <= dTolerance AndAlso dFrom < dBest Then
                    dBest = dFrom
                    lBest = i + 1
                    nearest = v
                    dRatio = If(m_edgeLength(i) > 0, dAlong / m_edgeLength(i), 0)
                End If
            Next
            Return lBest
        End Function
#End Region

        Public ReadOnly Property Network() As INetwork Implements IGeometricNetwork.Network
            Get
                Return Me
            End Get
        End Property

        ''' <summary>A copy of the edge's flowline shape.</summary>
        Public Function GeometryForEdgeEID(ByVal edgeEID As Integer) As ESRI.ArcGIS.Geometry.IGeometry Implements IGeometricNetwork.GeometryForEdgeEID
            Return EdgeFeature(edgeEID).ShapeCopy
        End Function

        Public Function CreateForwardStar(ByVal isDirected As Boolean, ByVal junctionWeight As INetWeight, ByVal fromToEdgeWeight As INetWeight, ByVal toFromEdgeWeight As INetWeight, ByVal edgeFilterWeight As INetWeight) As IForwardStar Implements INetwork.CreateForwardStar
            If junctionWeight IsNot Nothing OrElse fromToEdgeWeight IsNot Nothing OrElse toFromEdgeWeight IsNot Nothing OrElse edgeFilterWeight IsNot Nothing Then
                Throw New NotSupportedException("The network of the stand-in has no weights.")
            End If
            Return New ForwardStar(Me, isDirected)
        End Function

        Public Function IsValidElement(ByVal EID As Integer, ByVal elementType As esriElementType) As Boolean Implements INetElements.IsValidElement
            If IsEdgeType(elementType) Then Return EID >= 1 AndAlso EID <= m_edgeOIDs.Count
            Return EID >= 1 AndAlso EID <= m_incident.Count
        End Function

        ''' <summary>An edge's feature class ID, its feature's OID and sub ID 0 (one edge per feature).
        ''' Junctions have no feature here, so asking for one is an error.</summary>
        Public Sub QueryIDs(ByVal EID As Integer, ByVal elementType As esriElementType, ByRef userClassID As Integer, ByRef userID As Integer, ByRef userSubID As Integer) Implements INetElements.QueryIDs
            If Not IsEdgeType(elementType) Then Throw New ArgumentException("Junction " & EID & " has no feature in the stand-in's network.")
            userID = EdgeOID(EID)
            userClassID = FeatureClass.FeatureClassID
            userSubID = 0
        End Sub

        Public ReadOnly Property ClassByID(ByVal ClassID As Integer) As IFeatureClass Implements IFeatureClassContainer.ClassByID
            Get
                If ClassID = FeatureClass.FeatureClassID Then Return FeatureClass
                Return Nothing
            End Get
        End Property
    End Class

    ''' <summary>The edges at a junction, as the network's forward star walks them. Directed, only the
    ''' edges whose flow leaves the junction; undirected, all of them. The parent edge is left out.</summary>
    Friend Class ForwardStar
        Implements IForwardStar

        Private ReadOnly m_network As GeometricNetwork
        Private ReadOnly m_directed As Boolean
        Private ReadOnly m_edges As New List(Of Integer)
        Private ReadOnly m_reversed As New List(Of Boolean)
        Private ReadOnly m_junctions As New List(Of Integer)

        Friend Sub New(ByVal pNetwork As GeometricNetwork, ByVal bDirected As Boolean)
            m_network = pNetwork
            m_directed = bDirected
        End Sub

        Public Sub FindAdjacent(ByVal parentEdgeEID As Integer, ByVal junctionEID As Integer, ByRef adjacentEdgeCount As Integer) Implements IForwardStar.FindAdjacent
            m_edges.Clear() : m_reversed.Clear() : m_junctions.Clear()
            For Each lEdge As Integer In m_network.IncidentEdges(junctionEID)
                If lEdge = parentEdgeEID Then Continue For
                Dim lFrom As Integer = m_network.EdgeFromJunction(lEdge)
                Dim lTo As Integer = m_network.EdgeToJunction(lEdge)
                ' Leaving the junction against the digitized direction means the junction is the
                ' edge's to-junction.
                Dim bReversed As Boolean = (lFrom <> junctionEID)
                If m_directed AndAlso bReversed Then Continue For
                m_edges.Add(lEdge)
                m_reversed.Add(bReversed)
                m_junctions.Add(If(bReversed, lFrom, lTo))
            Next
            adjacentEdgeCount = m_edges.Count
        End Sub

        Public Sub QueryAdjacentEdge(ByVal index As Integer, ByRef adjacentEdgeEID As Integer, ByRef reverseOrientation As Boolean, ByRef adjacentEdgeWeightValue As Object) Implements IForwardStar.QueryAdjacentEdge
            adjacentEdgeEID = m_edges(index)
            reverseOrientation = m_reversed(index)
            adjacentEdgeWeightValue = Nothing
        End Sub

        Public Sub QueryAdjacentJunction(ByVal index As Integer, ByRef adjacentJunctionEID As Integer, ByRef adjacentJunctionWeightValue As Object) Implements IForwardStar.QueryAdjacentJunction
            adjacentJunctionEID = m_junctions(index)
            adjacentJunctionWeightValue = Nothing
        End Sub
    End Class

    ''' <summary>
    ''' A feature of a flowline class is a complex edge feature of the class's network, with one
    ''' edge element (sub ID 0) over its whole shape. Features of other classes belong to no network.
    ''' (This part of the geodatabase's Feature class lives with the network.)
    ''' </summary>
    Partial Class Feature
        Implements INetworkFeature, IEdgeFeature, IComplexEdgeFeature, IComplexNetworkFeature

        Private Function NetworkOfFeature() As GeometricNetwork
            Return GeometricNetwork.ForClass(TryCast(Me.Class, IFeatureClass))
        End Function

        Private Function EdgeOfFeature(ByRef pNet As GeometricNetwork) As Integer
            pNet = NetworkOfFeature()
            If pNet Is Nothing Then Throw New InvalidOperationException("The feature is not in a geometric network.")
            Dim lEID As Integer = pNet.EdgeOfOID(Me.OID)
            If lEID = 0 Then Throw New InvalidOperationException("The feature has no edge in the network (its shape has fewer than two vertices).")
            Return lEID
        End Function

        Private ReadOnly Property NetworkFeature_GeometricNetwork() As IGeometricNetwork Implements INetworkFeature.GeometricNetwork
            Get
                Return NetworkOfFeature()
            End Get
        End Property

        Private ReadOnly Property EdgeFeature_FromJunctionEID() As Integer Implements IEdgeFeature.FromJunctionEID
            Get
                Dim pNet As GeometricNetwork = Nothing
                Dim lEID As Integer = EdgeOfFeature(pNet)
                Return pNet.EdgeFromJunction(lEID)
            End Get
        End Property

        Private ReadOnly Property EdgeFeature_ToJunctionEID() As Integer Implements IEdgeFeature.ToJunctionEID
            Get
                Dim pNet As GeometricNetwork = Nothing
                Dim lEID As Integer = EdgeOfFeature(pNet)
                Return pNet.EdgeToJunction(lEID)
            End Get
        End Property

        Private ReadOnly Property EdgeFeature_GeometryForEdgeElement(ByVal subID As Integer) As ESRI.ArcGIS.Geometry.IGeometry Implements IEdgeFeature.GeometryForEdgeElement
            Get
                Dim pNet As GeometricNetwork = Nothing
                EdgeOfFeature(pNet)
                If subID <> 0 Then Throw New ArgumentException("The feature has one edge element, sub ID 0.")
                Return Me.ShapeCopy
            End Get
        End Property

        Private ReadOnly Property ComplexEdgeFeature_GeometryForEID(ByVal EID As Integer) As ESRI.ArcGIS.Geometry.IGeometry Implements IComplexEdgeFeature.GeometryForEID
            Get
                Dim pNet As GeometricNetwork = Nothing
                If EdgeOfFeature(pNet) <> EID Then Throw New ArgumentException("EID " & EID & " is not an edge element of the feature.")
                Return Me.ShapeCopy
            End Get
        End Property

        ''' <summary>The feature's one edge element lies under every point of it.</summary>
        Private Function ComplexNetworkFeature_FindEdgeEID(ByVal point As ESRI.ArcGIS.Geometry.IPoint) As Integer Implements IComplexNetworkFeature.FindEdgeEID
            Dim pNet As GeometricNetwork = Nothing
            Return EdgeOfFeature(pNet)
        End Function
    End Class

    ''' <summary>A vertex of a line: X, Y and M.</summary>
    Friend Structure NetVertex
        Friend X As Double
        Friend Y As Double
        Friend M As Double

        Friend Sub New(ByVal dX As Double, ByVal dY As Double, ByVal dM As Double)
            X = dX : Y = dY : M = dM
        End Sub
    End Structure

    ''' <summary>Measures and distances along a line's vertices, for the network and route location.
    ''' A line is taken as one path through all its points.</summary>
    Friend Module NetworkGeometry

        Friend Function Vertices(ByVal pGeometry As ESRI.ArcGIS.Geometry.IGeometry) As List(Of NetVertex)
            Dim pList As New List(Of NetVertex)
            Dim pPoints As ESRI.ArcGIS.Geometry.IPointCollection = TryCast(pGeometry, ESRI.ArcGIS.Geometry.IPointCollection)
            If pPoints Is Nothing Then Return pList
            For i As Integer = 0 To pPoints.PointCount - 1
                Dim p As ESRI.ArcGIS.Geometry.IPoint = pPoints.Point(i)
                pList.Add(New NetVertex(p.X, p.Y, p.M))
            Next
            Return pList
        End Function

        Private Function SegmentLength(ByVal a As NetVertex, ByVal b As NetVertex) As Double
            Return Math.Sqrt((b.X - a.X) ^ 2 + (b.Y - a.Y) ^ 2)
        End Function

        Friend Function Length(ByVal v As List(Of NetVertex)) As Double
            Dim d As Double = 0
            For i As Integer = 1 To v.Count - 1
                d += SegmentLength(v(i - 1), v(i))
            Next
            Return d
        End Function

        ''' <summary>The point of the line nearest (x, y), with the M interpolated there; dAlong is the
        ''' distance along the line before it, dFrom the distance from (x, y) to it.</summary>
        Friend Function Nearest(ByVal v As List(Of NetVertex), ByVal x As Double, ByVal y As Double, ByRef dAlong As Double, ByRef dFrom As Double) As NetVertex
            Dim pBest As New NetVertex(Double.NaN, Double.NaN, Double.NaN)
            dFrom = Double.PositiveInfinity
            dAlong = 0
            If v.Count = 1 Then
                dFrom = Math.Sqrt((x - v(0).X) ^ 2 + (y - v(0).Y) ^ 2)
                Return v(0)
            End If
            Dim dCum As Double = 0
            For i As Integer = 1 To v.Count - 1
                Dim a As NetVertex = v(i - 1), b As NetVertex = v(i)
                Dim dLen As Double = SegmentLength(a, b)
                Dim t As Double = 0
                If dLen > 0 Then t = Math.Max(0, Math.Min(1, ((x - a.X) * (b.X - a.X) + (y - a.Y) * (b.Y - a.Y)) / (dLen * dLen)))
                Dim p As NetVertex = Between(a, b, t)
                Dim d As Double = Math.Sqrt((x - p.X) ^ 2 + (y - p.Y) ^ 2)
                If d < dFrom Then
                    dFrom = d
                    dAlong = dCum + t * dLen
                    pBest = p
                End If
                dCum += dLen
            Next
            Return pBest
        End Function

        Private Function Between(ByVal a As NetVertex, ByVal b As NetVertex, ByVal t As Double) As NetVertex
            Return New NetVertex(a.X + t * (b.X - a.X), a.Y + t * (b.Y - a.Y), a.M + t * (b.M - a.M))
        End Function

        ''' <summary>The distance along the line to the first place where its M equals dM (Ms are
        ''' interpolated between vertices); False when no part of the line has that measure.</summary>
        Friend Function DistanceAtMeasure(ByVal v As List(Of NetVertex), ByVal dM As Double, ByRef dAlong As Double) As Boolean
            Dim dCum As Double = 0
            For i As Integer = 1 To v.Count - 1
                Dim a As NetVertex = v(i - 1), b As NetVertex = v(i)
                Dim dLen As Double = SegmentLength(a, b)
                If Not Double.IsNaN(a.M) AndAlso Not Double.IsNaN(b.M) AndAlso dM >= Math.Min(a.M, b.M) AndAlso dM <= Math.Max(a.M, b.M) Then
                    Dim t As Double = If(a.M = b.M, 0, (dM - a.M) / (b.M - a.M))
                    dAlong = dCum + t * dLen
                    Return True
                End If
                dCum += dLen
            Next
            Return False
        End Function

        ''' <summary>The point at a distance along the line (clamped to its ends), M interpolated.</summary>
        Friend Function PointAtDistance(ByVal v As List(Of NetVertex), ByVal dAlong As Double) As NetVertex
            If v.Count = 0 Then Throw New ArgumentException("The line has no vertices.")
            If dAlong <= 0 Then Return v(0)
            Dim dCum As Double = 0
            For i As Integer = 1 To v.Count - 1
                Dim dLen As Double = SegmentLength(v(i - 1), v(i))
                If dAlong <= dCum + dLen Then Return Between(v(i - 1), v(i), If(dLen > 0, (dAlong - dCum) / dLen, 0))
                dCum += dLen
            Next
            Return v(v.Count - 1)
        End Function

        ''' <summary>The smallest and largest M of the line's vertices (NaN when none has an M).</summary>
        Friend Sub MeasureRange(ByVal v As List(Of NetVertex), ByRef dMin As Double, ByRef dMax As Double)
            dMin = Double.NaN : dMax = Double.NaN
            For Each p As NetVertex In v
                If Double.IsNaN(p.M) Then Continue For
                If Double.IsNaN(dMin) OrElse p.M < dMin Then dMin = p.M
                If Double.IsNaN(dMax) OrElse p.M > dMax Then dMax = p.M
            Next
        End Sub

        Friend Function MakePoint(ByVal v As NetVertex, ByVal pSR As ESRI.ArcGIS.Geometry.ISpatialReference) As ESRI.ArcGIS.Geometry.IPoint
            Dim p As ESRI.ArcGIS.Geometry.IPoint = New ESRI.ArcGIS.Geometry.Point
            p.X = v.X
            p.Y = v.Y
            p.M = v.M
            If pSR IsNot Nothing Then p.SpatialReference = pSR
            Return p
        End Function
    End Module

    ''' <summary>Turns element IDs of the network into their features (an edge's feature is its
    ''' flowline; junctions have no feature in this stand-in).</summary>
    Public Class EIDHelper
        Implements IEIDHelper

        Public Property GeometricNetwork() As IGeometricNetwork Implements IEIDHelper.GeometricNetwork
        Public Property ReturnFeatures() As Boolean Implements IEIDHelper.ReturnFeatures
        Public Property ReturnGeometries() As Boolean Implements IEIDHelper.ReturnGeometries

        ''' <summary>One info per EID of the enumeration, in its order. The element type is the one the
        ''' enumeration was built with.</summary>
        Public Function CreateEnumEIDInfo(ByVal enumNetEID As IEnumNetEID) As IEnumEIDInfo Implements IEIDHelper.CreateEnumEIDInfo
            If enumNetEID Is Nothing Then Throw New ArgumentNullException("enumNetEID")
            Dim pNet As ESRI.ArcGIS.Geodatabase.GeometricNetwork = TryCast(GeometricNetwork, ESRI.ArcGIS.Geodatabase.GeometricNetwork)
            If pNet Is Nothing Then Throw New InvalidOperationException("EIDHelper.GeometricNetwork is not set to a geometric network.")
            Dim eType As esriElementType = esriElementType.esriETEdge
            Dim pArray As EnumNetEIDArray = TryCast(enumNetEID, EnumNetEIDArray)
            If pArray IsNot Nothing Then eType = pArray.ElementType
            Dim pInfos As New List(Of IEIDInfo)
            enumNetEID.Reset()
            Dim lEID As Integer = enumNetEID.Next()
            Do Until lEID = 0
                If Not pNet.IsValidElement(lEID, eType) Then Throw New ArgumentException("EID " & lEID & " is not an element of the network.")
                Dim pFeature As IFeature = Nothing
                If ReturnFeatures AndAlso ESRI.ArcGIS.Geodatabase.GeometricNetwork.IsEdgeType(eType) Then pFeature = pNet.EdgeFeature(lEID)
                pInfos.Add(New EIDInfo(pFeature))
                lEID = enumNetEID.Next()
            Loop
            Return New EnumEIDInfo(pInfos)
        End Function
    End Class

    Friend Class EIDInfo
        Implements IEIDInfo

        Friend Sub New(ByVal pFeature As IFeature)
            Me.Feature = pFeature
        End Sub

        Public ReadOnly Property Feature() As IFeature Implements IEIDInfo.Feature
    End Class

    Friend Class EnumEIDInfo
        Implements IEnumEIDInfo

        Private ReadOnly m_infos As ESRI.ArcGIS.esriSystem.ListCursor(Of IEIDInfo)

        Friend Sub New(ByVal pInfos As List(Of IEIDInfo))
            m_infos = New ESRI.ArcGIS.esriSystem.ListCursor(Of IEIDInfo)(pInfos)
        End Sub

        Public Function [Next]() As IEIDInfo Implements IEnumEIDInfo.Next
            Return m_infos.Next()
        End Function

        Public Sub Reset() Implements IEnumEIDInfo.Reset
            m_infos.Reset()
        End Sub
    End Class

    ''' <summary>A list of element IDs of one type, built with Add and read back with Next (0 at the end).</summary>
    Public Class EnumNetEIDArray
        Implements IEnumNetEIDBuilder, IEnumNetEID

        Private ReadOnly m_eids As New ESRI.ArcGIS.esriSystem.ListCursor(Of Integer)(New System.Collections.Generic.List(Of Integer))

        Public Property Network() As INetwork Implements IEnumNetEIDBuilder.Network
        Public Property ElementType() As esriElementType Implements IEnumNetEIDBuilder.ElementType

        Public Sub Add(ByVal EID As Integer) Implements IEnumNetEIDBuilder.Add
            m_eids.Items.Add(EID)
        End Sub

        Public Function [Next]() As Integer Implements IEnumNetEID.Next
            Return m_eids.Next()
        End Function

        Public Sub Reset() Implements IEnumNetEID.Reset
            m_eids.Reset()
        End Sub
    End Class

    ''' <summary>Junction or edge. The edge names src/ uses are one value, as are the junction names.</summary>
    Public Enum esriElementType
        esriETJunction = 1
        esriElementTypeJunction = 1
        esriETEdge = 2
        esriET_Edge = 2
        esriElementTypeEdge = 2
    End Enum

End Namespace
