' Stand-in for the ArcGIS host: relational, proximity and topological operators handed to NetTopologySuite (not the host's code).
Imports NG = NetTopologySuite.Geometries

Namespace ESRI.ArcGIS.Geometry

    ''' <summary>
    ''' Converts the stand-in's geometries to NetTopologySuite's (X and Y only) and back. Z and M of a
    ''' result are taken from the inputs: a result vertex lying on an input segment gets the values
    ''' interpolated there, and a result line runs in the direction of the input it lies on.
    ''' </summary>
    Friend Module GeometryOps

        Private ReadOnly s_Factory As New NG.GeometryFactory()

        ' ------------------------------------------------------------ to NetTopologySuite

        Friend Function ToNts(ByVal g As IGeometry) As NG.Geometry
            If g Is Nothing Then Throw New ArgumentNullException("other", "A geometry is needed.")
            If TypeOf g Is Point Then
                Dim p As Point = DirectCast(g, Point)
                If p.Empty Then Return s_Factory.CreatePoint(CType(Nothing, NG.Coordinate))
                Return s_Factory.CreatePoint(New NG.Coordinate(p.V.X, p.V.Y))
            ElseIf TypeOf g Is Multipoint Then
                Dim coords As New List(Of NG.Coordinate)
                For Each v As Vtx In DirectCast(g, Multipoint).AllVertices()
                    coords.Add(New NG.Coordinate(v.X, v.Y))
                Next
                Return s_Factory.CreateMultiPointFromCoords(coords.ToArray())
            ElseIf TypeOf g Is Polyline Then
                Dim lines As New List(Of NG.LineString)
                For Each part As List(Of Vtx) In DirectCast(g, Polyline).Parts
                    If part.Count >= 2 Then lines.Add(s_Factory.CreateLineString(Coords(part)))
                Next
                Return s_Factory.CreateMultiLineString(lines.ToArray())
            ElseIf TypeOf g Is Polygon Then
                Return PolygonToNts(DirectCast(g, Polygon).Parts)
            ElseIf TypeOf g Is Envelope Then
                Dim e As Envelope = DirectCast(g, Envelope)
                If e.Empty Then Return s_Factory.CreatePolygon()
                Return s_Factory.ToGeometry(New NG.Envelope(e.XMin, e.XMax, e.YMin, e.YMax))
            ElseIf TypeOf g Is GeometryBag Then
                Dim items As New List(Of NG.Geometry)
                For Each item As IGeometry In DirectCast(g, GeometryBag).Items
                    items.Add(ToNts(item))
                Next
                Return s_Factory.CreateGeometryCollection(items.ToArray())
            End If
            Throw New ArgumentException("Geometry operators: a " & TypeName(g) & " is not a geometry of the stand-in.")
        End Function

        Private Function Coords(ByVal part As List(Of Vtx)) As NG.Coordinate()
            Dim c(part.Count - 1) As NG.Coordinate
            For i As Integer = 0 To part.Count - 1
                c(i) = New NG.Coordinate(part(i).X, part(i).Y)
            Next
            Return c
        End Function

        ''' <summary>
        ''' Rings become polygons whatever their orientation: a ring inside an odd number of other rings
        ''' is a hole of the smallest outer ring holding it. An invalid result is mended by GeometryFixer.
        ''' </summary>
        Private Function PolygonToNts(ByVal rings As List(Of List(Of Vtx))) As NG.Geometry
            Dim lr As New List(Of NG.LinearRing)
            For Each ring As List(Of Vtx) In rings
                Dim c As New List(Of NG.Coordinate)
                For Each v As Vtx In ring
                    If c.Count = 0 OrElse Not (c(c.Count - 1).X = v.X AndAlso c(c.Count - 1).Y = v.Y) Then c.Add(New NG.Coordinate(v.X, v.Y))
                Next
                If c.Count >= 1 AndAlso Not c(0).Equals2D(c(c.Count - 1)) Then c.Add(c(0).Copy())
                If c.Count >= 4 Then lr.Add(s_Factory.CreateLinearRing(c.ToArray()))
            Next
            Dim polys(lr.Count - 1) As NG.Polygon
            Dim areas(lr.Count - 1) As Double
            For i As Integer = 0 To lr.Count - 1
                polys(i) = s_Factory.CreatePolygon(lr(i))
                areas(i) = polys(i).Area
            Next
            Dim depth(lr.Count - 1) As Integer
            Dim holder(lr.Count - 1) As Integer
            For i As Integer = 0 To lr.Count - 1
                holder(i) = -1
                For j As Integer = 0 To lr.Count - 1
                    If i <> j AndAlso areas(j) > areas(i) AndAlso polys(j).Covers(lr(i)) Then
                        depth(i) += 1
                    End If
                Next
            Next
            For i As Integer = 0 To lr.Count - 1
                If depth(i) Mod 2 = 1 Then
                    For j As Integer = 0 To lr.Count - 1
                        If i <> j AndAlso depth(j) Mod 2 = 0 AndAlso areas(j) > areas(i) AndAlso polys(j).Covers(lr(i)) Then
                            If holder(i) < 0 OrElse areas(j) < areas(holder(i)) Then holder(i) = j
                        End If
                    Next
                End If
            Next
            Dim result As New List(Of NG.Polygon)
            For j As Integer = 0 To lr.Count - 1
                If depth(j) Mod 2 = 0 Then
                    Dim holes As New List(Of NG.LinearRing)
                    For i As Integer = 0 To lr.Count - 1
                        If holder(i) = j Then holes.Add(lr(i))
                    Next
                    result.Add(s_Factory.CreatePolygon(lr(j), holes.ToArray()))
                End If
            Next
            Dim g As NG.Geometry = s_Factory.CreateMultiPolygon(result.ToArray())
            If Not g.IsValid Then g = NetTopologySuite.Geometries.Utilities.GeometryFixer.Fix(g)
            Return g
        End Function

        ' ------------------------------------------------------------ back from NetTopologySuite

        ''' <summary>Every component of g of the given dimension (0 points, 1 lines, 2 polygons).</summary>
        Private Sub Collect(ByVal g As NG.Geometry, ByVal dimension As Integer, ByVal found As List(Of NG.Geometry))
            If g Is Nothing OrElse g.IsEmpty Then Return
            If TypeOf g Is NG.GeometryCollection Then
                For i As Integer = 0 To g.NumGeometries - 1
                    Collect(g.GetGeometryN(i), dimension, found)
                Next
            ElseIf dimension = 0 AndAlso TypeOf g Is NG.Point Then
                found.Add(g)
            ElseIf dimension = 1 AndAlso TypeOf g Is NG.LineString Then
                found.Add(g)
            ElseIf dimension = 2 AndAlso TypeOf g Is NG.Polygon Then
                found.Add(g)
            End If
        End Sub

        Private Function ToVtx(ByVal c As NG.Coordinate) As Vtx
            Return New Vtx(c.X, c.Y, Double.NaN, Double.NaN)
        End Function

        ''' <summary>
        ''' A stand-in geometry of the given kind holding the components of g of its dimension, with the
        ''' spatial reference and awareness of owner and Z/M taken from sources.
        ''' </summary>
        Friend Function FromNts(ByVal g As NG.Geometry, ByVal kind As esriGeometryType, ByVal owner As GeometryBase, ByVal sources As IEnumerable(Of IGeometry)) As GeometryBase
            Dim res As GeometryBase
            Dim found As New List(Of NG.Geometry)
            Select Case kind
                Case esriGeometryType.esriGeometryPolygon
                    Dim pPoly As New Polygon
                    Collect(g, 2, found)
                    For Each pNtsPoly As NG.Polygon In found
                        pPoly.Parts.Add(RingPart(pNtsPoly.ExteriorRing.Coordinates, True))
                        For Each hole As NG.LineString In pNtsPoly.InteriorRings
                            pPoly.Parts.Add(RingPart(hole.Coordinates, False))
                        Next
                    Next
                    pPoly.m_KnownSimple = True
                    res = pPoly
                Case esriGeometryType.esriGeometryPolyline
                    Dim pLine As New Polyline
                    Collect(g, 1, found)
                    For Each ls As NG.LineString In found
                        Dim part As New List(Of Vtx)
                        For Each c As NG.Coordinate In ls.Coordinates
                            part.Add(ToVtx(c))
                        Next
                        pLine.Parts.Add(part)
                    Next
                    res = pLine
                Case esriGeometryType.esriGeometryMultipoint
                    Dim pMP As New Multipoint
                    Collect(g, 0, found)
                    For Each p As NG.Point In found
                        pMP.Parts.Add(New List(Of Vtx) From {ToVtx(p.Coordinate)})
                    Next
                    res = pMP
                Case esriGeometryType.esriGeometryPoint
                    Dim pPt As New Point
                    Collect(g, 0, found)
                    If found.Count > 0 Then pPt.V = ToVtx(found(0).Coordinate)
                    res = pPt
                Case Else
                    Throw New ArgumentException("Geometry operators: no result of kind " & kind.ToString() & ".")
            End Select
            If owner IsNot Nothing Then
                res.m_SR = owner.m_SR
                res.m_MAware = owner.m_MAware
                res.m_ZAware = owner.m_ZAware
            End If
            TakeZM(res, sources)
            Return res
        End Function

        ''' <summary>Outer rings clockwise, holes anticlockwise.</summary>
        Private Function RingPart(ByVal c() As NG.Coordinate, ByVal bOuter As Boolean) As List(Of Vtx)
            Dim part As New List(Of Vtx)
            For Each co As NG.Coordinate In c
                part.Add(ToVtx(co))
            Next
            Dim bCCW As Boolean = NetTopologySuite.Algorithm.Orientation.IsCCW(c)
            If bCCW = bOuter Then part.Reverse()
            Return part
        End Function

        ''' <summary>
        ''' Gives each vertex of res the Z and M of the first source it lies on (interpolated along the
        ''' source segment; only from a source aware of them); a polyline's parts are turned to run the way their source runs, put in the
        ''' order of the source and joined where one ends at the start of the next.
        ''' </summary>
        Private Sub TakeZM(ByVal res As GeometryBase, ByVal sources As IEnumerable(Of IGeometry))
            Dim lSources As New List(Of GeometryBase)
            If sources IsNot Nothing Then
                For Each s As IGeometry In sources
                    If TypeOf s Is PartGeometry OrElse TypeOf s Is Point Then lSources.Add(DirectCast(s, GeometryBase))
                    If TypeOf s Is GeometryBag Then
                        For Each item As IGeometry In DirectCast(s, GeometryBag).Items
                            If TypeOf item Is PartGeometry OrElse TypeOf item Is Point Then lSources.Add(DirectCast(item, GeometryBase))
                        Next
                    End If
                Next
            End If
            Dim dTol As Double = Tolerance(res, lSources)
            If TypeOf res Is Point Then
                Dim p As Point = DirectCast(res, Point)
                If Not p.Empty Then
                    Dim along As Double, iSrc As Integer
                    p.V = Lookup(p.V, lSources, dTol, along, iSrc)
                End If
                Return
            End If
            Dim pg As PartGeometry = DirectCast(res, PartGeometry)
            Dim keys As New List(Of Double)
            For iPart As Integer = 0 To pg.Parts.Count - 1
                Dim part As List(Of Vtx) = pg.Parts(iPart)
                Dim alongs As New List(Of Double)
                Dim srcs As New List(Of Integer)
                For i As Integer = 0 To part.Count - 1
                    Dim along As Double, iSrc As Integer
                    part(i) = Lookup(part(i), lSources, dTol, along, iSrc)
                    alongs.Add(along)
                    srcs.Add(iSrc)
                Next
                Dim dKey As Double = Double.MaxValue
                If TypeOf res Is Polyline AndAlso part.Count >= 2 Then
                    ' A piece runs the way the source under its first segment runs.
                    Dim mid As Vtx = Vtx.Between(part(0), part(1), 0.5)
                    Dim dMid As Double, iMid As Integer
                    Lookup(mid, lSources, dTol, dMid, iMid)
                    If iMid >= 0 Then
                        Dim d0 As Double = AlongOn(part(0), lSources(iMid), dTol)
                        Dim d1 As Double = AlongOn(part(1), lSources(iMid), dTol)
                        If d0 > d1 Then
                            part.Reverse()
                            mid = Vtx.Between(part(0), part(1), 0.5)
                            Lookup(mid, lSources, dTol, dMid, iMid)
                        End If
                        dKey = iMid * 1.0E+300 / Math.Max(1, lSources.Count) + AlongOn(part(0), lSources(iMid), dTol)
                    End If
                End If
                keys.Add(dKey)
            Next
            If TypeOf res Is Polyline AndAlso pg.Parts.Count > 1 AndAlso lSources.Count > 0 Then
                ' Order the pieces along their sources, then join touching ends.
                Dim idx As New List(Of Integer)
                For i As Integer = 0 To pg.Parts.Count - 1
                    idx.Add(i)
                Next
                idx.Sort(Function(a, b)
                             Dim c As Integer = keys(a).CompareTo(keys(b))
                             If c = 0 Then c = a.CompareTo(b)
                             Return c
                         End Function)
                Dim ordered As New List(Of List(Of Vtx))
                For Each i As Integer In idx
                    ordered.Add(pg.Parts(i))
                Next
                pg.Parts.Clear()
                For Each part As List(Of Vtx) In ordered
                    If pg.Parts.Count > 0 Then
                        Dim prev As List(Of Vtx) = pg.Parts(pg.Parts.Count - 1)
                        If prev.Count > 0 AndAlso part.Count > 0 AndAlso prev(prev.Count - 1).SameXY(part(0)) Then
                            prev.AddRange(part.GetRange(1, part.Count - 1))
                            Continue For
                        End If
                    End If
                    pg.Parts.Add(part)
                Next
            End If
        End Sub

        ''' <summary>The distance along src of its first point within dTol of v (0 when none).</summary>
        Private Function AlongOn(ByVal v As Vtx, ByVal src As GeometryBase, ByVal dTol As Double) As Double
            Dim along As Double, iSrc As Integer
            Lookup(v, New List(Of GeometryBase) From {src}, dTol, along, iSrc)
            Return along
        End Function

        Private Function Tolerance(ByVal res As GeometryBase, ByVal sources As List(Of GeometryBase)) As Double
            Dim e As Envelope = res.GetEnvelope()
            For Each s As GeometryBase In sources
                e.Union(s.GetEnvelope())
            Next
            If e.Empty Then Return 0.000000000001
            Dim scale As Double = Math.Max(Math.Max(Math.Abs(e.XMin), Math.Abs(e.XMax)), Math.Max(Math.Abs(e.YMin), Math.Abs(e.YMax)))
            Return scale * 0.000000001 + 0.000000000001
        End Function

        ''' <summary>v with the Z and M found at its place on the first source within dTol; along is its distance along that source.</summary>
        Private Function Lookup(ByVal v As Vtx, ByVal sources As List(Of GeometryBase), ByVal dTol As Double, ByRef along As Double, ByRef iSrc As Integer) As Vtx
            along = 0
            iSrc = -1
            For s As Integer = 0 To sources.Count - 1
                If TypeOf sources(s) Is Point Then
                    Dim p As Point = DirectCast(sources(s), Point)
                    If Not p.Empty AndAlso Segments.Length(p.V, v) <= dTol Then
                        iSrc = s
                        Return New Vtx(v.X, v.Y, If(p.m_ZAware, p.V.Z, Double.NaN), If(p.m_MAware, p.V.M, Double.NaN))
                    End If
                    Continue For
                End If
                Dim walked As Double = 0
                For Each part As List(Of Vtx) In DirectCast(sources(s), PartGeometry).Parts
                    If part.Count = 1 AndAlso Segments.Length(part(0), v) <= dTol Then
                        iSrc = s : along = walked
                        Return Carried(v, part(0), sources(s))
                    End If
                    For i As Integer = 0 To part.Count - 2
                        Dim l As Double = Segments.Length(part(i), part(i + 1))
                        Dim t As Double = Segments.Project(part(i), part(i + 1), v)
                        Dim w As Vtx = Vtx.Between(part(i), part(i + 1), t)
                        If Segments.Length(w, v) <= dTol Then
                            iSrc = s : along = walked + t * l
                            ' An exact vertex keeps its own values (a NaN neighbour does not spoil them).
                            If t = 0 Then w = part(i)
                            If t = 1 Then w = part(i + 1)
                            Return Carried(v, w, sources(s))
                        End If
                        walked += l
                    Next
                Next
            Next
            Return New Vtx(v.X, v.Y, Double.NaN, Double.NaN)
        End Function

        ''' <summary>v with the Z and M of w, each only when src is aware of it.</summary>
        Private Function Carried(ByVal v As Vtx, ByVal w As Vtx, ByVal src As GeometryBase) As Vtx
            Return New Vtx(v.X, v.Y, If(src.m_ZAware, w.Z, Double.NaN), If(src.m_MAware, w.M, Double.NaN))
        End Function

        Private Function Srcs(ByVal ParamArray g() As IGeometry) As IEnumerable(Of IGeometry)
            Return g
        End Function

        ' ------------------------------------------------------------ operators

        Friend Function Relate(ByVal a As GeometryBase, ByVal b As IGeometry, ByVal sRelation As String) As Boolean
            ' Relations here are exact tests on X and Y that ignore the spatial reference, unlike
            ' ArcObjects, whose relational operators apply the XY tolerance of the spatial
            ' reference.
            Dim ga As NG.Geometry = ToNts(a), gb As NG.Geometry = ToNts(b)
            Select Case sRelation
                Case "Disjoint" : Return ga.Disjoint(gb)
                Case "Touches" : Return ga.Touches(gb)
                Case "Within" : Return ga.Within(gb)
                Case "Equals"
                    If ga.IsEmpty AndAlso gb.IsEmpty Then Return True
                    Return ga.EqualsTopologically(gb)
            End Select
            Throw New ArgumentException("Relate: unknown relation " & sRelation)
        End Function

        Friend Function Distance(ByVal a As GeometryBase, ByVal b As IGeometry) As Double
            Return ToNts(a).Distance(ToNts(b))
        End Function

        Friend Function Buffer(ByVal a As GeometryBase, ByVal d As Double) As IGeometry
            Dim res As GeometryBase = FromNts(ToNts(a).Buffer(d), esriGeometryType.esriGeometryPolygon, a, Nothing)
            res.m_MAware = False : res.m_ZAware = False
            Return res
        End Function

        ''' <summary>Polygons as their boundary lines, anything else as it is.</summary>
        Private Function AsLines(ByVal g As NG.Geometry) As NG.Geometry
            If g.Dimension = NG.Dimension.Surface Then Return g.Boundary
            Return g
        End Function

        Friend Function Intersect(ByVal a As GeometryBase, ByVal b As IGeometry, ByVal dimension As esriGeometryDimension) As IGeometry
            Dim ga As NG.Geometry = ToNts(a), gb As NG.Geometry = ToNts(b)
            Dim x As NG.Geometry
            Dim kind As esriGeometryType
            Select Case dimension
                Case esriGeometryDimension.esriGeometry2Dimension
                    x = ga.Intersection(gb)
                    kind = esriGeometryType.esriGeometryPolygon
                Case esriGeometryDimension.esriGeometry1Dimension
                    If ga.Dimension = NG.Dimension.Surface AndAlso gb.Dimension = NG.Dimension.Surface Then
                        x = ga.Boundary.Intersection(gb.Boundary)
                    Else
                        x = ga.Intersection(gb)
                    End If
                    kind = esriGeometryType.esriGeometryPolyline
                Case Else
                    x = AsLines(ga).Intersection(AsLines(gb))
                    If ga.Dimension = NG.Dimension.Point OrElse gb.Dimension = NG.Dimension.Point Then x = ga.Intersection(gb)
                    kind = esriGeometryType.esriGeometryMultipoint
            End Select
            Return FromNts(x, kind, a, Srcs(a, b))
        End Function

        Private Function KindOf(ByVal a As GeometryBase) As esriGeometryType
            If a.Kind = esriGeometryType.esriGeometryPoint Then Return esriGeometryType.esriGeometryMultipoint
            Return a.Kind
        End Function

        Friend Function Union(ByVal a As GeometryBase, ByVal b As IGeometry) As IGeometry
            Return FromNts(ToNts(a).Union(ToNts(b)), KindOf(a), a, Srcs(a, b))
        End Function

        ''' <summary>target becomes the union of every geometry the enumeration gives.</summary>
        Friend Sub ConstructUnion(ByVal target As TopologicalGeometry, ByVal geometries As IEnumGeometry)
            Dim items As New List(Of IGeometry)
            Dim ntsItems As New List(Of NG.Geometry)
            Dim pBag As GeometryBag = TryCast(geometries, GeometryBag)
            ' Only a GeometryBag is accepted as the enumeration in this stub, unlike ArcObjects,
            ' which takes any IEnumGeometry.
            If pBag Is Nothing Then Throw New ArgumentException("ConstructUnion: the geometries must be a GeometryBag of the stand-in.")
            For Each g As IGeometry In pBag.Items
                items.Add(g)
                ntsItems.Add(ToNts(g))
            Next
            Dim u As NG.Geometry = NetTopologySuite.Operation.Union.UnaryUnionOp.Union(ntsItems)
            If items.Count > 0 AndAlso TypeOf items(0) Is GeometryBase Then
                Dim first As GeometryBase = DirectCast(items(0), GeometryBase)
                If target.m_SR Is Nothing Then target.m_SR = first.m_SR
                target.m_MAware = target.m_MAware OrElse first.m_MAware
                target.m_ZAware = target.m_ZAware OrElse first.m_ZAware
            End If
            Replace(target, FromNts(u, KindOf(target), target, items))
        End Sub

        Private Sub Replace(ByVal target As GeometryBase, ByVal res As GeometryBase)
            If TypeOf target Is Point Then
                DirectCast(target, Point).V = DirectCast(res, Point).V
            Else
                Dim pg As PartGeometry = DirectCast(target, PartGeometry)
                pg.Parts.Clear()
                pg.Parts.AddRange(DirectCast(res, PartGeometry).Parts)
            End If
        End Sub

        ''' <summary>
        ''' Polygons: made valid (NetTopologySuite), outer rings clockwise and holes anticlockwise.
        ''' Polylines: repeated vertices and parts shorter than two vertices dropped. Multipoints:
        ''' repeated points dropped. Z and M kept.
        ''' </summary>
        Friend Sub Simplify(ByVal g As TopologicalGeometry)
            ' Vertices are not snapped to the spatial reference's resolution or tolerance in this
            ' stub, unlike ArcObjects, whose Simplify works to them.
            If TypeOf g Is Polygon Then
                Dim pOld As GeometryBase = g.CopyAll()
                Replace(g, FromNts(ToNts(g), esriGeometryType.esriGeometryPolygon, g, Srcs(pOld)))
            ElseIf TypeOf g Is Polyline Then
                Dim pg As PartGeometry = DirectCast(g, PartGeometry)
                Dim newParts As New List(Of List(Of Vtx))
                For Each part As List(Of Vtx) In pg.Parts
                    Dim np As New List(Of Vtx)
                    For Each v As Vtx In part
                        If np.Count = 0 OrElse Not np(np.Count - 1).SameXY(v) Then np.Add(v)
                    Next
                    If np.Count >= 2 Then newParts.Add(np)
                Next
                pg.Parts.Clear()
                pg.Parts.AddRange(newParts)
            ElseIf TypeOf g Is Multipoint Then
                Dim pg As PartGeometry = DirectCast(g, PartGeometry)
                Dim newParts As New List(Of List(Of Vtx))
                For Each v As Vtx In pg.AllVertices()
                    If Not newParts.Exists(Function(p) p(0).SameXY(v)) Then newParts.Add(New List(Of Vtx) From {v})
                Next
                pg.Parts.Clear()
                pg.Parts.AddRange(newParts)
            End If
        End Sub

    End Module

End Namespace
