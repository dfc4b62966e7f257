' Stand-in for the ArcGIS host's geometry classes (not the host's code): vertices keep X, Y, Z and M.
Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Geometry

    ''' <summary>One vertex: X, Y, Z and M (NaN when not set).</summary>
    Friend Structure Vtx
        Friend X As Double
        Friend Y As Double
        Friend Z As Double
        Friend M As Double

        Friend Sub New(ByVal x As Double, ByVal y As Double, ByVal z As Double, ByVal m As Double)
            Me.X = x
            Me.Y = y
            Me.Z = z
            Me.M = m
        End Sub

        Friend Shared Function FromPoint(ByVal p As IPoint) As Vtx
            Return New Vtx(p.X, p.Y, p.Z, p.M)
        End Function

        ''' <summary>The vertex at ratio t (0..1) between a and b; Z and M interpolated (NaN if either end lacks one).</summary>
        Friend Shared Function Between(ByVal a As Vtx, ByVal b As Vtx, ByVal t As Double) As Vtx
            Return New Vtx(a.X + (b.X - a.X) * t, a.Y + (b.Y - a.Y) * t, a.Z + (b.Z - a.Z) * t, a.M + (b.M - a.M) * t)
        End Function

        Friend Function SameXY(ByVal o As Vtx) As Boolean
            Return X = o.X AndAlso Y = o.Y
        End Function
    End Structure

    ''' <summary>What every geometry class shares: spatial reference, awareness, clone, relational and proximity operators.</summary>
    Public MustInherit Class GeometryBase
        Implements IGeometry5, IClone, IMAware, IZAware, IRelationalOperator, IProximityOperator

        Friend m_SR As ISpatialReference
        Friend m_MAware As Boolean
        Friend m_ZAware As Boolean

        Friend MustOverride ReadOnly Property Kind As esriGeometryType
        Friend MustOverride ReadOnly Property Empty As Boolean
        Friend MustOverride Function GetEnvelope() As Envelope
        ''' <summary>A new object of the same class holding a deep copy of the coordinates.</summary>
        Friend MustOverride Function CopyShape() As GeometryBase

        Friend Function CopyAll() As GeometryBase
            Dim g As GeometryBase = CopyShape()
            g.m_SR = m_SR
            g.m_MAware = m_MAware
            g.m_ZAware = m_ZAware
            Return g
        End Function

        Public ReadOnly Property GeometryType As esriGeometryType Implements IGeometry.GeometryType
            Get
                Return Kind
            End Get
        End Property

        Public ReadOnly Property Envelope As IEnvelope Implements IGeometry.Envelope
            Get
                Dim pEnv As Envelope = GetEnvelope()
                pEnv.m_SR = m_SR
                Return pEnv
            End Get
        End Property

        Public ReadOnly Property IsEmpty As Boolean Implements IGeometry.IsEmpty
            Get
                Return Empty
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

        ''' <summary>Same system: only the reference changes. Another system: see SpatialReferences.Project.</summary>
        Public Sub Project(newReferenceSystem As ISpatialReference) Implements IGeometry.Project
            SpatialReferences.Project(Me, newReferenceSystem)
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

        Public Function Clone() As IClone Implements IClone.Clone
            Return CopyAll()
        End Function

        ''' <summary>Same class, same coordinates (with Z and M) and the same spatial reference.</summary>
        Public Function IsEqual(other As IClone) As Boolean Implements IClone.IsEqual
            Dim o As GeometryBase = TryCast(other, GeometryBase)
            If o Is Nothing OrElse o.GetType IsNot Me.GetType Then Return False
            If Not Object.Equals(o.m_SR, m_SR) Then Return False
            Return GeometryWkt.ToWkt(o) = GeometryWkt.ToWkt(Me)
        End Function

        Public Function Disjoint(other As IGeometry) As Boolean Implements IRelationalOperator.Disjoint
            Return GeometryOps.Relate(Me, other, "Disjoint")
        End Function

        Public Function Touches(other As IGeometry) As Boolean Implements IRelationalOperator.Touches
            Return GeometryOps.Relate(Me, other, "Touches")
        End Function

        Public Function Within(other As IGeometry) As Boolean Implements IRelationalOperator.Within
            Return GeometryOps.Relate(Me, other, "Within")
        End Function

        Public Function RelationalEquals(other As IGeometry) As Boolean Implements IRelationalOperator.Equals
            Return GeometryOps.Relate(Me, other, "Equals")
        End Function

        Public Function ReturnDistance(other As IGeometry) As Double Implements IProximityOperator.ReturnDistance
            Return GeometryOps.Distance(Me, other)
        End Function

    End Class

    ''' <summary>Geometries that take the topological operators (points, multipoints, polylines, polygons).</summary>
    Public MustInherit Class TopologicalGeometry
        Inherits GeometryBase
        Implements ITopologicalOperator2

        Friend m_KnownSimple As Boolean

        Public Function Buffer(distance As Double) As IGeometry Implements ITopologicalOperator.Buffer
            Return GeometryOps.Buffer(Me, distance)
        End Function

        Public Function Intersect(other As IGeometry, resultDimension As esriGeometryDimension) As IGeometry Implements ITopologicalOperator.Intersect
            Return GeometryOps.Intersect(Me, other, resultDimension)
        End Function

        Public Function Union(other As IGeometry) As IGeometry Implements ITopologicalOperator.Union
            Return GeometryOps.Union(Me, other)
        End Function

        ''' <summary>This geometry becomes the union of the geometries of the bag.</summary>
        Public Sub ConstructUnion(geometries As IEnumGeometry) Implements ITopologicalOperator.ConstructUnion
            GeometryOps.ConstructUnion(Me, geometries)
            m_KnownSimple = True
        End Sub

        Public Sub Simplify() Implements ITopologicalOperator.Simplify
            If m_KnownSimple Then Return
            GeometryOps.Simplify(Me)
            m_KnownSimple = True
        End Sub

        Public ReadOnly Property IsKnownSimple As Boolean Implements ITopologicalOperator.IsKnownSimple
            Get
                Return m_KnownSimple
            End Get
        End Property

        Public WriteOnly Property IsKnownSimple_2 As Boolean Implements ITopologicalOperator2.IsKnownSimple_2
            Set(value As Boolean)
                m_KnownSimple = value
            End Set
        End Property
    End Class

    Public Class Point
        Inherits TopologicalGeometry
        Implements IPoint

        Friend V As New Vtx(Double.NaN, Double.NaN, Double.NaN, Double.NaN)

        Public Property X As Double Implements IPoint.X
            Get
                Return V.X
            End Get
            Set(value As Double)
                V.X = value
            End Set
        End Property

        Public Property Y As Double Implements IPoint.Y
            Get
                Return V.Y
            End Get
            Set(value As Double)
                V.Y = value
            End Set
        End Property

        Public Property M As Double Implements IPoint.M
            Get
                Return V.M
            End Get
            Set(value As Double)
                V.M = value
            End Set
        End Property

        Public Property Z As Double Implements IPoint.Z
            Get
                Return V.Z
            End Get
            Set(value As Double)
                V.Z = value
            End Set
        End Property

        Public Sub PutCoords(X As Double, Y As Double) Implements IPoint.PutCoords
            V.X = X
            V.Y = Y
        End Sub

        Friend Overrides ReadOnly Property Kind As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPoint
            End Get
        End Property

        Friend Overrides ReadOnly Property Empty As Boolean
            Get
                Return Double.IsNaN(V.X) OrElse Double.IsNaN(V.Y)
            End Get
        End Property

        Friend Overrides Function GetEnvelope() As Envelope
            Dim pEnv As New Envelope
            If Not Empty Then pEnv.PutCoords(V.X, V.Y, V.X, V.Y)
            Return pEnv
        End Function

        Friend Overrides Function CopyShape() As GeometryBase
            Dim p As New Point
            p.V = V
            Return p
        End Function

    End Class

    Public Class PointClass
        Inherits Point
    End Class

    ''' <summary>Geometries made of parts of vertices: multipoints (one vertex a part), polylines (paths), polygons (rings).</summary>
    Public MustInherit Class PartGeometry
        Inherits TopologicalGeometry
        Implements IGeometryCollection, IPointCollection4, IMCollection, IHitTest

        Friend ReadOnly Parts As New List(Of List(Of Vtx))

        Friend Overrides ReadOnly Property Empty As Boolean
            Get
                For Each part As List(Of Vtx) In Parts
                    If part.Count > 0 Then Return False
                Next
                Return True
            End Get
        End Property

        Friend Overrides Function GetEnvelope() As Envelope
            Dim pEnv As New Envelope
            For Each part As List(Of Vtx) In Parts
                For Each v As Vtx In part
                    pEnv.Include(v.X, v.Y)
                Next
            Next
            Return pEnv
        End Function

        Friend MustOverride Function NewOfKind() As PartGeometry

        Friend Overrides Function CopyShape() As GeometryBase
            Dim g As PartGeometry = NewOfKind()
            For Each part As List(Of Vtx) In Parts
                g.Parts.Add(New List(Of Vtx)(part))
            Next
            Return g
        End Function

        ''' <summary>Every vertex in part order.</summary>
        Friend Iterator Function AllVertices() As IEnumerable(Of Vtx)
            For Each part As List(Of Vtx) In Parts
                For Each v As Vtx In part
                    Yield v
                Next
            Next
        End Function

        Public ReadOnly Property GeometryCount As Integer Implements IGeometryCollection.GeometryCount
            Get
                Return Parts.Count
            End Get
        End Property

        ''' <summary>Part i as a geometry of this class holding that part alone.</summary>
        Public ReadOnly Property Geometry(i As Integer) As IGeometry Implements IGeometryCollection.Geometry
            Get
                ' Part i comes back as a separate copy of this same class that holds only that
                ' part, so editing it leaves this geometry unchanged. ArcObjects instead returns
                ' the part itself (a Path for a polyline, a Ring for a polygon, a Point for a
                ' multipoint), and edits to it show in this geometry.
                Dim g As PartGeometry = CType(CopyAll(), PartGeometry)
                g.Parts.Clear()
                g.Parts.Add(New List(Of Vtx)(Parts(i)))
                Return g
            End Get
        End Property

        ''' <summary>Adds the parts of a geometry with parts (or a point, as one part of one vertex) before or after the part index given.</summary>
        Public Sub AddGeometry(inGeometry As IGeometry, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements IGeometryCollection.AddGeometry
            Dim newParts As New List(Of List(Of Vtx))
            If TypeOf inGeometry Is PartGeometry Then
                For Each part As List(Of Vtx) In DirectCast(inGeometry, PartGeometry).Parts
                    newParts.Add(New List(Of Vtx)(part))
                Next
            ElseIf TypeOf inGeometry Is Global.ESRI.ArcGIS.Geometry.Point Then
                newParts.Add(New List(Of Vtx) From {DirectCast(inGeometry, Global.ESRI.ArcGIS.Geometry.Point).V})
            Else
                Throw New ArgumentException("AddGeometry: a " & TypeName(inGeometry) & " cannot be a part of a " & TypeName(Me) & ".")
            End If
            Dim iAt As Integer = Parts.Count
            If before IsNot Nothing AndAlso Not TypeOf before Is System.Reflection.Missing Then
                iAt = CInt(before)
            ElseIf after IsNot Nothing AndAlso Not TypeOf after Is System.Reflection.Missing Then
                iAt = CInt(after) + 1
            End If
            Parts.InsertRange(iAt, newParts)
            m_KnownSimple = False
        End Sub

        Public Sub AddGeometryCollection(newGeometries As IGeometryCollection) Implements IGeometryCollection.AddGeometryCollection
            If TypeOf newGeometries Is GeometryBag Then
                For Each g As IGeometry In DirectCast(newGeometries, GeometryBag).Items
                    AddGeometry(g)
                Next
            Else
                AddGeometry(CType(newGeometries, IGeometry))
            End If
        End Sub

        Public ReadOnly Property PointCount As Integer Implements IPointCollection.PointCount
            Get
                Dim n As Integer = 0
                For Each part As List(Of Vtx) In Parts
                    n += part.Count
                Next
                Return n
            End Get
        End Property

        ''' <summary>A copy of vertex i counted over all parts.</summary>
        Public ReadOnly Property Point(i As Integer) As IPoint Implements IPointCollection.Point
            Get
                Dim iPart As Integer, iVtx As Integer
                Locate(i, iPart, iVtx)
                Return MakePoint(Parts(iPart)(iVtx), Me)
            End Get
        End Property

        ''' <summary>Adds a vertex at the end of the last part (a new part for a multipoint), or before/after the vertex index given.</summary>
        Public Sub AddPoint(inPoint As IPoint, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements IPointCollection.AddPoint
            Dim v As Vtx = Vtx.FromPoint(inPoint)
            Dim n As Integer = PointCount
            Dim iAt As Integer = n
            If before IsNot Nothing AndAlso Not TypeOf before Is System.Reflection.Missing Then
                iAt = CInt(before)
            ElseIf after IsNot Nothing AndAlso Not TypeOf after Is System.Reflection.Missing Then
                iAt = CInt(after) + 1
            End If
            If Kind = esriGeometryType.esriGeometryMultipoint Then
                Parts.Insert(iAt, New List(Of Vtx) From {v})
            ElseIf iAt >= n Then
                If Parts.Count = 0 Then Parts.Add(New List(Of Vtx))
                Parts(Parts.Count - 1).Add(v)
            Else
                Dim iPart As Integer, iVtx As Integer
                Locate(iAt, iPart, iVtx)
                Parts(iPart).Insert(iVtx, v)
            End If
            m_KnownSimple = False
        End Sub

        Friend Sub Locate(ByVal i As Integer, ByRef iPart As Integer, ByRef iVtx As Integer)
            Dim n As Integer = i
            For iPart = 0 To Parts.Count - 1
                If n < Parts(iPart).Count Then
                    iVtx = n
                    Return
                End If
                n -= Parts(iPart).Count
            Next
            Throw New ArgumentOutOfRangeException("i", "Point index " & i & " is past the last vertex.")
        End Sub

        ''' <summary>The least M of the vertices (NaN when none has one).</summary>
        Public ReadOnly Property MMin As Double Implements IMCollection.MMin
            Get
                Dim d As Double = Double.NaN
                For Each v As Vtx In AllVertices()
                    If Not Double.IsNaN(v.M) AndAlso (Double.IsNaN(d) OrElse v.M < d) Then d = v.M
                Next
                Return d
            End Get
        End Property

        Public ReadOnly Property MMax As Double Implements IMCollection.MMax
            Get
                Dim d As Double = Double.NaN
                For Each v As Vtx In AllVertices()
                    If Not Double.IsNaN(v.M) AndAlso (Double.IsNaN(d) OrElse v.M > d) Then d = v.M
                Next
                Return d
            End Get
        End Property

        ''' <summary>
        ''' Nearest vertex (esriGeometryPartVertex) or nearest point on a segment (esriGeometryPartBoundary)
        ''' within searchRadius of QueryPoint. hitSegmentIndex is the vertex or segment index within the part.
        ''' </summary>
        Public Function HitTest(QueryPoint As IPoint, searchRadius As Double, geometryPart As esriGeometryHitPartType, hitPoint As IPoint, ByRef hitDistance As Double, ByRef hitPartIndex As Integer, ByRef hitSegmentIndex As Integer, ByRef bRightSide As Boolean) As Boolean Implements IHitTest.HitTest
            Dim q As Vtx = Vtx.FromPoint(QueryPoint)
            Dim bestD As Double = Double.MaxValue
            Dim best As Vtx
            Dim bestPart As Integer = -1, bestSeg As Integer = -1
            Dim bestRight As Boolean
            For iPart As Integer = 0 To Parts.Count - 1
                Dim part As List(Of Vtx) = Parts(iPart)
                ' Any hit type other than esriGeometryPartVertex is treated here as a boundary
                ' hit. So esriGeometryPartMidpoint, esriGeometryPartEndpoint and
                ' esriGeometryPartCentroid all search for the nearest point on any segment.
                ' ArcObjects tests only segment midpoints, part ends or centroids for those types.
                If geometryPart = esriGeometryHitPartType.esriGeometryPartVertex OrElse part.Count = 1 Then
                    For i As Integer = 0 To part.Count - 1
                        Dim d As Double = Math.Sqrt((part(i).X - q.X) ^ 2 + (part(i).Y - q.Y) ^ 2)
                        If d < bestD Then
                            bestD = d : best = part(i) : bestPart = iPart : bestSeg = i : bestRight = False
                        End If
                    Next
                Else
                    For i As Integer = 0 To part.Count - 2
                        Dim t As Double = Segments.Project(part(i), part(i + 1), q)
                        Dim v As Vtx = Vtx.Between(part(i), part(i + 1), t)
                        Dim d As Double = Math.Sqrt((v.X - q.X) ^ 2 + (v.Y - q.Y) ^ 2)
                        If d < bestD Then
                            bestD = d : best = v : bestPart = iPart : bestSeg = i
                            bestRight = Segments.IsRight(part(i), part(i + 1), q)
                        End If
                    Next
                End If
            Next
            If bestPart < 0 OrElse bestD > searchRadius Then Return False
            FillPoint(hitPoint, best, Me)
            hitDistance = bestD
            hitPartIndex = bestPart
            hitSegmentIndex = bestSeg
            bRightSide = bestRight
            Return True
        End Function
    End Class

    ''' <summary>Polylines and polygons: lengths, points along, sub-curves; parts are walked in order.</summary>
    Public MustInherit Class CurveGeometry
        Inherits PartGeometry
        Implements IPolycurve

        Public Property FromPoint As IPoint Implements ICurve.FromPoint
            Get
                If Empty Then Return MakePoint(New Vtx(Double.NaN, Double.NaN, Double.NaN, Double.NaN), Me)
                Return MakePoint(FirstPart()(0), Me)
            End Get
            Set(value As IPoint)
                If Empty Then
                    Parts.Clear()
                    Parts.Add(New List(Of Vtx) From {Vtx.FromPoint(value)})
                Else
                    FirstPart()(0) = Vtx.FromPoint(value)
                End If
                m_KnownSimple = False
            End Set
        End Property

        Public Property ToPoint As IPoint Implements ICurve.ToPoint
            Get
                If Empty Then Return MakePoint(New Vtx(Double.NaN, Double.NaN, Double.NaN, Double.NaN), Me)
                Dim part As List(Of Vtx) = LastPart()
                Return MakePoint(part(part.Count - 1), Me)
            End Get
            Set(value As IPoint)
                If Empty Then
                    Parts.Clear()
                    Parts.Add(New List(Of Vtx) From {Vtx.FromPoint(value)})
                Else
                    Dim part As List(Of Vtx) = LastPart()
                    part(part.Count - 1) = Vtx.FromPoint(value)
                End If
                m_KnownSimple = False
            End Set
        End Property

        Private Function FirstPart() As List(Of Vtx)
            For Each part As List(Of Vtx) In Parts
                If part.Count > 0 Then Return part
            Next
            Return Nothing
        End Function

        Private Function LastPart() As List(Of Vtx)
            For i As Integer = Parts.Count - 1 To 0 Step -1
                If Parts(i).Count > 0 Then Return Parts(i)
            Next
            Return Nothing
        End Function

        Public ReadOnly Property Length As Double Implements ICurve.Length
            Get
                Dim d As Double = 0
                For Each part As List(Of Vtx) In Parts
                    For i As Integer = 0 To part.Count - 2
                        d += Segments.Length(part(i), part(i + 1))
                    Next
                Next
                Return d
            End Get
        End Property

        ''' <summary>The vertex at distance d along the parts in order (clamped to the ends).</summary>
        Friend Function VertexAt(ByVal d As Double) As Vtx
            Dim walked As Double = 0
            Dim lastV As Vtx
            Dim bAny As Boolean = False
            For Each part As List(Of Vtx) In Parts
                If part.Count = 0 Then Continue For
                If Not bAny AndAlso d <= 0 Then Return part(0)
                bAny = True
                For i As Integer = 0 To part.Count - 2
                    Dim l As Double = Segments.Length(part(i), part(i + 1))
                    If d <= walked + l AndAlso l > 0 Then
                        Return Vtx.Between(part(i), part(i + 1), Math.Max(0, (d - walked) / l))
                    End If
                    walked += l
                Next
                lastV = part(part.Count - 1)
            Next
            Return lastV
        End Function

        Public Sub QueryPoint(extension As esriSegmentExtension, distanceAlongCurve As Double, asRatio As Boolean, outPoint As IPoint) Implements ICurve.QueryPoint
            If Empty Then
                FillPoint(outPoint, New Vtx(Double.NaN, Double.NaN, Double.NaN, Double.NaN), Me)
                Return
            End If
            ' The extension argument is ignored. VertexAt clamps a distance below zero, or past
            ' the length, to the first or last vertex. When ArcObjects is asked for a tangent
            ' extension, it places such a point on the extended first or last segment instead.
            Dim d As Double = distanceAlongCurve
            If asRatio Then d *= Length
            FillPoint(outPoint, VertexAt(d), Me)
        End Sub

        ''' <summary>The nearest point of the curve to inPoint, its distance along (ratio if asRatio) and from the curve, and the side.</summary>
        Public Sub QueryPointAndDistance(extension As esriSegmentExtension, inPoint As IPoint, asRatio As Boolean, outPoint As IPoint, ByRef distanceAlongCurve As Double, ByRef distanceFromCurve As Double, ByRef bRightSide As Boolean) Implements ICurve.QueryPointAndDistance
            ' The extension argument is ignored here too. The nearest point always lies on the
            ' curve itself, so the distance along is never below zero or past the length.
            ' ArcObjects, with an extension set, may project onto the extended end segments.
            Dim q As Vtx = Vtx.FromPoint(inPoint)
            Dim bestD As Double = Double.MaxValue
            Dim best As Vtx
            Dim bestAlong As Double = 0
            Dim bestRight As Boolean = False
            Dim walked As Double = 0
            Dim bFound As Boolean = False
            For Each part As List(Of Vtx) In Parts
                If part.Count = 1 Then
                    Dim d As Double = Segments.Length(part(0), q)
                    If d < bestD Then bestD = d : best = part(0) : bestAlong = walked : bestRight = False : bFound = True
                End If
                For i As Integer = 0 To part.Count - 2
                    Dim l As Double = Segments.Length(part(i), part(i + 1))
                    Dim t As Double = Segments.Project(part(i), part(i + 1), q)
                    Dim v As Vtx = Vtx.Between(part(i), part(i + 1), t)
                    Dim d As Double = Segments.Length(v, q)
                    If d < bestD Then
                        bestD = d : best = v : bestAlong = walked + t * l : bFound = True
                        bestRight = Segments.IsRight(part(i), part(i + 1), q)
                    End If
                    walked += l
                Next
            Next
            If Not bFound Then Throw New InvalidOperationException("QueryPointAndDistance: the curve is empty.")
            FillPoint(outPoint, best, Me)
            distanceAlongCurve = If(asRatio, If(walked > 0, bestAlong / walked, 0), bestAlong)
            distanceFromCurve = bestD
            bRightSide = bestRight
        End Sub

        ''' <summary>Reverses the order of the parts and of the vertices in each part.</summary>
        Public Sub ReverseOrientation() Implements ICurve.ReverseOrientation
            Parts.Reverse()
            For Each part As List(Of Vtx) In Parts
                part.Reverse()
            Next
        End Sub

        ''' <summary>The polyline between two distances along the curve (ratios if asRatio), Z and M interpolated at its ends.</summary>
        Public Sub GetSubcurve(fromDistance As Double, toDistance As Double, asRatio As Boolean, ByRef outSubcurve As ICurve) Implements ICurve.GetSubcurve
            Dim dLen As Double = Length
            Dim d0 As Double = fromDistance, d1 As Double = toDistance
            If asRatio Then d0 *= dLen : d1 *= dLen
            If d0 > d1 Then
                Dim t As Double = d0 : d0 = d1 : d1 = t
            End If
            d0 = Math.Max(0, Math.Min(dLen, d0))
            d1 = Math.Max(0, Math.Min(dLen, d1))
            Dim pOut As New Polyline
            pOut.m_SR = m_SR
            pOut.m_MAware = m_MAware
            pOut.m_ZAware = m_ZAware
            If Not Empty Then
                If d1 <= d0 Then
                    Dim v As Vtx = VertexAt(d0)
                    pOut.Parts.Add(New List(Of Vtx) From {v, v})
                Else
                    Dim walked As Double = 0
                    For Each part As List(Of Vtx) In Parts
                        Dim piece As New List(Of Vtx)
                        For i As Integer = 0 To part.Count - 2
                            Dim l As Double = Segments.Length(part(i), part(i + 1))
                            Dim a As Double = walked, b As Double = walked + l
                            If b > d0 AndAlso a < d1 AndAlso l > 0 Then
                                If piece.Count = 0 Then piece.Add(If(a >= d0, part(i), Vtx.Between(part(i), part(i + 1), (d0 - a) / l)))
                                piece.Add(If(b <= d1, part(i + 1), Vtx.Between(part(i), part(i + 1), (d1 - a) / l)))
                            End If
                            walked = b
                        Next
                        If piece.Count >= 2 Then pOut.Parts.Add(piece)
                    Next
                End If
            End If
            outSubcurve = pOut
        End Sub
    End Class

    Public Class Polyline
        Inherits CurveGeometry
        Implements IPolyline6

        Friend Overrides ReadOnly Property Kind As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPolyline
            End Get
        End Property

        Friend Overrides Function NewOfKind() As PartGeometry
            Return New Polyline
        End Function
    End Class

    Public Class PolylineClass
        Inherits Polyline
    End Class

    ''' <summary>Rings closed (last vertex = first); outer rings clockwise, holes anticlockwise once simplified.</summary>
    Public Class Polygon
        Inherits CurveGeometry
        Implements IPolygon, IArea

        Friend Overrides ReadOnly Property Kind As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPolygon
            End Get
        End Property

        Friend Overrides Function NewOfKind() As PartGeometry
            Return New Polygon
        End Function

        ''' <summary>Clockwise rings count positive, anticlockwise rings (holes) negative.</summary>
        Public ReadOnly Property Area As Double Implements IArea.Area
            Get
                Dim a As Double = 0
                For Each ring As List(Of Vtx) In Parts
                    a -= Segments.SignedArea(ring)
                Next
                Return a
            End Get
        End Property

        ''' <summary>The centre of mass of the area (rings weighted by their signed areas).</summary>
        Public ReadOnly Property Centroid As IPoint Implements IArea.Centroid
            Get
                Dim a As Double = 0, cx As Double = 0, cy As Double = 0
                For Each ring As List(Of Vtx) In Parts
                    Dim ra As Double = 0, rx As Double = 0, ry As Double = 0
                    Segments.RingMoments(ring, ra, rx, ry)
                    a += ra : cx += rx : cy += ry
                Next
                If a = 0 Then Return MakePoint(New Vtx(Double.NaN, Double.NaN, Double.NaN, Double.NaN), Me)
                Return MakePoint(New Vtx(cx / a, cy / a, Double.NaN, Double.NaN), Me)
            End Get
        End Property

    End Class

    ''' <summary>Each point is one part of one vertex.</summary>
    Public Class Multipoint
        Inherits PartGeometry
        Implements IMultipoint

        Friend Overrides ReadOnly Property Kind As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryMultipoint
            End Get
        End Property

        Friend Overrides Function NewOfKind() As PartGeometry
            Return New Multipoint
        End Function
    End Class

    Public Class Envelope
        Inherits GeometryBase
        Implements IEnvelope, IArea

        Private m_XMin As Double = Double.NaN
        Private m_YMin As Double = Double.NaN
        Private m_XMax As Double = Double.NaN
        Private m_YMax As Double = Double.NaN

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

        ''' <summary>Grows the envelope to take in (x, y).</summary>
        Friend Sub Include(ByVal x As Double, ByVal y As Double)
            If Double.IsNaN(x) OrElse Double.IsNaN(y) Then Return
            If Empty Then
                PutCoords(x, y, x, y)
            Else
                m_XMin = Math.Min(m_XMin, x) : m_XMax = Math.Max(m_XMax, x)
                m_YMin = Math.Min(m_YMin, y) : m_YMax = Math.Max(m_YMax, y)
            End If
        End Sub

        ' asRatio: dx and dy scale width and height about the centre; otherwise they are added on each side.
        Public Sub Expand(dx As Double, dy As Double, asRatio As Boolean) Implements IEnvelope.Expand
            If Empty Then Return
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
            If Empty Then
                PutCoords(inEnvelope.XMin, inEnvelope.YMin, inEnvelope.XMax, inEnvelope.YMax)
            Else
                PutCoords(Math.Min(m_XMin, inEnvelope.XMin), Math.Min(m_YMin, inEnvelope.YMin), _
                          Math.Max(m_XMax, inEnvelope.XMax), Math.Max(m_YMax, inEnvelope.YMax))
            End If
        End Sub

        Friend Overrides ReadOnly Property Kind As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryEnvelope
            End Get
        End Property

        Friend Overrides ReadOnly Property Empty As Boolean
            Get
                Return Double.IsNaN(m_XMin) OrElse Double.IsNaN(m_YMin) OrElse Double.IsNaN(m_XMax) OrElse Double.IsNaN(m_YMax)
            End Get
        End Property

        Friend Overrides Function GetEnvelope() As Envelope
            Return CType(CopyShape(), Envelope)
        End Function

        Friend Overrides Function CopyShape() As GeometryBase
            Dim pEnv As New Envelope
            pEnv.m_XMin = m_XMin : pEnv.m_YMin = m_YMin : pEnv.m_XMax = m_XMax : pEnv.m_YMax = m_YMax
            Return pEnv
        End Function

        Public ReadOnly Property Area As Double Implements IArea.Area
            Get
                If Empty Then Return 0
                Return Width * Height
            End Get
        End Property

        Public ReadOnly Property Centroid As IPoint Implements IArea.Centroid
            Get
                If Empty Then Return MakePoint(New Vtx(Double.NaN, Double.NaN, Double.NaN, Double.NaN), Me)
                Return MakePoint(New Vtx((m_XMin + m_XMax) / 2, (m_YMin + m_YMax) / 2, Double.NaN, Double.NaN), Me)
            End Get
        End Property

    End Class

    Public Class EnvelopeClass
        Inherits Envelope
    End Class

    ''' <summary>A plain ordered holder of geometries.</summary>
    Public Class GeometryBag
        Inherits GeometryBase
        Implements IGeometryBag, IGeometryCollection, IEnumGeometry

        Friend ReadOnly Items As New List(Of IGeometry)

        Friend Overrides ReadOnly Property Kind As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryBag
            End Get
        End Property

        Friend Overrides ReadOnly Property Empty As Boolean
            Get
                Return Items.Count = 0
            End Get
        End Property

        Friend Overrides Function GetEnvelope() As Envelope
            Dim pEnv As New Envelope
            For Each g As IGeometry In Items
                If g IsNot Nothing AndAlso Not g.IsEmpty Then pEnv.Union(g.Envelope)
            Next
            Return pEnv
        End Function

        Friend Overrides Function CopyShape() As GeometryBase
            Dim pBag As New GeometryBag
            For Each g As IGeometry In Items
                pBag.Items.Add(If(TypeOf g Is IClone, CType(CType(g, IClone).Clone(), IGeometry), g))
            Next
            Return pBag
        End Function

        Public ReadOnly Property GeometryCount As Integer Implements IGeometryCollection.GeometryCount
            Get
                Return Items.Count
            End Get
        End Property

        Public ReadOnly Property Geometry(i As Integer) As IGeometry Implements IGeometryCollection.Geometry
            Get
                Return Items(i)
            End Get
        End Property

        Public Sub AddGeometry(inGeometry As IGeometry, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements IGeometryCollection.AddGeometry
            If before IsNot Nothing AndAlso Not TypeOf before Is System.Reflection.Missing Then
                Items.Insert(CInt(before), inGeometry)
            ElseIf after IsNot Nothing AndAlso Not TypeOf after Is System.Reflection.Missing Then
                Items.Insert(CInt(after) + 1, inGeometry)
            Else
                Items.Add(inGeometry)
            End If
        End Sub

        Public Sub AddGeometryCollection(newGeometries As IGeometryCollection) Implements IGeometryCollection.AddGeometryCollection
            If TypeOf newGeometries Is GeometryBag Then
                Items.AddRange(DirectCast(newGeometries, GeometryBag).Items.ToArray())
            Else
                Items.Add(CType(newGeometries, IGeometry))
            End If
        End Sub

    End Class

    ''' <summary>Plane arithmetic on vertices.</summary>
    Friend Module Segments
        ''' <summary>A point holding v, with the owner's awareness and spatial reference.</summary>
        Friend Function MakePoint(ByVal v As Vtx, ByVal owner As GeometryBase) As Point
            Dim p As New Point
            p.V = v
            If owner IsNot Nothing Then
                p.m_SR = owner.m_SR
                p.m_MAware = owner.m_MAware
                p.m_ZAware = owner.m_ZAware
            End If
            Return p
        End Function

        ''' <summary>Writes v into an outgoing point (of this class or any IPoint).</summary>
        Friend Sub FillPoint(ByVal target As IPoint, ByVal v As Vtx, ByVal owner As GeometryBase)
            If target Is Nothing Then Return
            Dim p As Point = TryCast(target, Point)
            If p IsNot Nothing Then
                p.V = v
                If owner IsNot Nothing Then
                    p.m_SR = owner.m_SR
                    p.m_MAware = owner.m_MAware
                    p.m_ZAware = owner.m_ZAware
                End If
            Else
                target.X = v.X
                target.Y = v.Y
                target.Z = v.Z
                target.M = v.M
            End If
        End Sub
        Friend Function Length(ByVal a As Vtx, ByVal b As Vtx) As Double
            Return Math.Sqrt((b.X - a.X) ^ 2 + (b.Y - a.Y) ^ 2)
        End Function

        ''' <summary>Ratio (0..1) along a-b of the point nearest q.</summary>
        Friend Function Project(ByVal a As Vtx, ByVal b As Vtx, ByVal q As Vtx) As Double
            Dim dx As Double = b.X - a.X, dy As Double = b.Y - a.Y
            Dim l2 As Double = dx * dx + dy * dy
            If l2 = 0 Then Return 0
            Dim t As Double = ((q.X - a.X) * dx + (q.Y - a.Y) * dy) / l2
            Return Math.Max(0, Math.Min(1, t))
        End Function

        ''' <summary>True when q lies to the right of the direction a to b.</summary>
        Friend Function IsRight(ByVal a As Vtx, ByVal b As Vtx, ByVal q As Vtx) As Boolean
            Return (b.X - a.X) * (q.Y - a.Y) - (b.Y - a.Y) * (q.X - a.X) < 0
        End Function

        ''' <summary>Shoelace area, anticlockwise positive.</summary>
        Friend Function SignedArea(ByVal ring As List(Of Vtx)) As Double
            Dim a As Double = 0
            For i As Integer = 0 To ring.Count - 1
                Dim p As Vtx = ring(i), q As Vtx = ring((i + 1) Mod ring.Count)
                a += p.X * q.Y - q.X * p.Y
            Next
            Return a / 2
        End Function

        ''' <summary>Area (clockwise positive) and first moments of a ring, for centroids.</summary>
        Friend Sub RingMoments(ByVal ring As List(Of Vtx), ByRef area As Double, ByRef mx As Double, ByRef my As Double)
            Dim a As Double = 0, cx As Double = 0, cy As Double = 0
            For i As Integer = 0 To ring.Count - 1
                Dim p As Vtx = ring(i), q As Vtx = ring((i + 1) Mod ring.Count)
                Dim c As Double = p.X * q.Y - q.X * p.Y
                a += c
                cx += (p.X + q.X) * c
                cy += (p.Y + q.Y) * c
            Next
            ' a/2 is the anticlockwise-positive area; the moments are sum/6.
            area = -a / 2
            mx = -cx / 6
            my = -cy / 6
        End Sub
    End Module

End Namespace
