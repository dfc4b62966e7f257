Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' The add-in's geometry routines on shapes with M values (measures) worked out by hand. Shapes are
''' written as the stand-in's WKT (x y m; see GeometryWkt).
''' </summary>
Public Class GeometryTests

    Private Shared Function Shape(ByVal sWkt As String) As IGeometry
        Return GeometryWkt.FromWkt(sWkt)
    End Function

    Private Shared Function NewLink(ByVal sWkt As String, ByVal sReach As String, ByVal dFrom As Double, ByVal dTo As Double) As clsLink
        Dim pLink As New clsLink
        pLink.m_Polyline = CType(Shape(sWkt), IPolyline)
        pLink.ReachCode = sReach
        pLink.FMeasure = dFrom
        pLink.TMeasure = dTo
        Return pLink
    End Function

    <Fact>
    Public Sub ReachMerge_CopiesTheFirstLinkThenAddsThePartsOfTheNext()
        Dim pFirst As clsLink = NewLink("MULTILINESTRING M ((0 0 0, 10 0 40))", "R1", 0, 40)
        Dim pSecond As clsLink = NewLink("MULTILINESTRING M ((10 0 40, 10 15 100))", "R2", 40, 100)
        Dim pReach As New clsReach
        pReach.Merge(pSecond)
        pReach.Merge(pFirst)

        ' Second link first: its code stays, the range widens to 0-100, its parts come first.
        Assert.Equal("R2", pReach.ReachCode)
        Assert.Equal(0.0, pReach.FMeas)
        Assert.Equal(100.0, pReach.TMeas)
        Assert.Equal("MULTILINESTRING M ((10 0 40, 10 15 100), (0 0 0, 10 0 40))", GeometryWkt.ToWkt(pReach.Geometry))
        Assert.Equal(25.0, CType(pReach.Geometry, ICurve).Length)
        ' The reach holds a copy: the link's own line still has one part.
        Assert.Equal(1, CType(pSecond.m_Polyline, IGeometryCollection).GeometryCount)
    End Sub

    <Fact>
    Public Sub GetFinalPolyline_UnitesTouchingReachesIntoOnePathWithoutMeasures()
        Dim pReaches As New Microsoft.VisualBasic.Collection
        For Each sWkt As String In {"MULTILINESTRING M ((0 0 0, 10 0 100))", "MULTILINESTRING M ((10 0 0, 10 5 100))"}
            Dim pReach As New clsReach
            pReach.Geometry = Shape(sWkt)
            pReaches.Add(pReach)
        Next

        Dim pLine As IPolyline = DORDEZO.mdlShared.GetFinalPolyline(pReaches)

        ' One path 0,0 -> 10,0 -> 10,5 (length 15), M awareness dropped; the reaches keep theirs.
        Assert.Equal("MULTILINESTRING ((0 0, 10 0, 10 5))", GeometryWkt.ToWkt(pLine))
        Assert.True(CType(CType(pReaches(1), clsReach).Geometry, IMAware).MAware)
    End Sub

    <Fact>
    Public Sub GetMeasureAtPoint_InterpolatesTheMOfTheNearestPointAndStopsAtTheEnds()
        Dim pLine As IPolyline = CType(Shape("MULTILINESTRING M ((0 0 0, 10 0 50, 10 10 100))"), IPolyline)
        Dim pPt As IPoint = CType(Shape("POINT (12 5)"), IPoint)
        ' Nearest point 10,5: halfway along the second segment, M 50 + (100 - 50) / 2.
        Assert.Equal(75.0, DORDEZO.mdlShared.GetMeasureAtPoint(pLine, pPt))
        ' Before the start, with no extension, the measure of the start.
        Assert.Equal(0.0, DORDEZO.mdlShared.GetMeasureAtPoint(pLine, CType(Shape("POINT (-3 1)"), IPoint)))
    End Sub

    <Fact>
    Public Sub TestMultiGeom_IsTrueForOnePartOnly_AndReportsAGeometryWithoutParts()
        Assert.True(DORDEZO.mdlShared.TestMultiGeom(Shape("MULTILINESTRING ((0 0, 1 1))")))
        Assert.False(DORDEZO.mdlShared.TestMultiGeom(Shape("MULTILINESTRING ((0 0, 1 1), (2 2, 3 3))")))
        Using d As New DialogAnswerer()
            ' A point is not a geometry collection: False, and the cast error is shown.
            Assert.False(DORDEZO.mdlShared.TestMultiGeom(Shape("POINT (1 1)")))
            Assert.Single(d.Seen)
            Assert.StartsWith("HEM Error", d.Seen(0))
        End Using
    End Sub

    <Fact>
    Public Sub QueryCandidates_OffersTheEndInsideAndTheNearestPointToTheAreasCentroid()
        ' The L shape = 2x4 rectangle (area 8, centre 1,2) + 2x2 square (area 4, centre 3,1):
        ' centroid x = (8*1 + 4*3) / 12 = 5/3, y = (8*2 + 4*1) / 12 = 5/3.
        Dim pSearch As IGeometry = Shape("POLYGON ((0 0, 0 4, 2 4, 2 2, 4 2, 4 0, 0 0))")
        ' R1 runs along y = 1 from x -5 (outside) to x 3 (inside the square); R2 lies far off.
        Dim fc As IFeatureClass = NewClass("NHDFlowline", esriGeometryType.esriGeometryPolyline, "ReachCode", "Permanent_Identifier")
        AddFeature(fc, "MULTILINESTRING ((-5 1, 3 1))", "R1", "P1")
        AddFeature(fc, "MULTILINESTRING ((20 20, 30 20))", "R2", "P2")

        Dim c As New Microsoft.VisualBasic.Collection
        DORDEZO.mdlShared.QueryCandidates(pSearch, fc, c)

        ' The to end 3,1 and the point of R1 nearest the centroid: 5/3, 1.
        Assert.Equal(2, c.Count)
        Dim pTo As clsCandidate = CType(c(1), clsCandidate)
        Assert.StartsWith("TO end of Reachcode =  R1", pTo.Desc)
        Assert.Equal("POINT (3 1)", GeometryWkt.ToWkt(pTo.Point))
        Dim pNear As clsCandidate = CType(c(2), clsCandidate)
        Assert.StartsWith("Nearest point on Reachcode =  R1", pNear.Desc)
        Assert.Equal(5 / 3, pNear.Point.X, 9)
        Assert.Equal(1.0, pNear.Point.Y, 9)
    End Sub

    <Fact>
    Public Sub SyncPointToTarget_Forced_SnapsToTheRouteAndMeasuresGroundDistanceInMetres()
        Dim pSRF As ISpatialReferenceFactory = New SpatialReferenceEnvironment
        Dim pNAD83 As ISpatialReference = pSRF.CreateGeographicCoordinateSystem(esriSRGeoCSType.esriSRGeoCS_NAD1983)
        ' A route running north along 90 W from 45 N (M 0) to 46 N (M 100).
        Dim pRoute As IPolyline = CType(Shape("MULTILINESTRING M ((-90 45 0, -90 46 100))"), IPolyline)
        pRoute.SpatialReference = pNAD83
        Dim pIn As IPoint = CType(Shape("POINT (-89.99 45.5)"), IPoint)
        pIn.SpatialReference = pNAD83

        Dim pSync As New clsSyncPoint
        pSync.ForceEndMeasures = True
        pSync.FullRoutePolyline = pRoute
        pSync.OrigReach = "R1"
        pSync.InPoint = pIn
        Assert.True(pSync.SyncPointToTarget())

        ' Snapped to -90, 45.5: halfway, measure 50, on the original reach.
        Assert.Equal(-90.0, pSync.ClosestPoint.X, 9)
        Assert.Equal(45.5, pSync.ClosestPoint.Y, 9)
        Assert.Equal(50.0, pSync.NewMeasure, 9)
        Assert.Equal("R1", pSync.NewReach)
        ' 0.01 degree of longitude at 45.5 N on the sphere of radius 6371008.7714 m:
        ' 6371008.7714 * 0.01 * pi / 180 * cos(45.5 deg) = 779.3... m.
        Dim dExpected As Double = 6371008.7714 * 0.01 * Math.PI / 180 * Math.Cos(45.5 * Math.PI / 180)
        Assert.Equal(dExpected, pSync.ClosestDistance, 3)
    End Sub

    ''' <summary>A feature class of a new workspace with the given text fields.</summary>
    Private Shared Function NewClass(ByVal sName As String, ByVal eShape As esriGeometryType, ByVal ParamArray sTextFields() As String) As IFeatureClass
        Dim pFields As IFieldsEdit = New Fields
        Dim pOID As IFieldEdit = New Field
        pOID.Name = "OBJECTID" : pOID.Type = esriFieldType.esriFieldTypeOID
        pFields.AddField(pOID)
        Dim pShape As IFieldEdit = New Field
        pShape.Name = "Shape" : pShape.Type = esriFieldType.esriFieldTypeGeometry
        Dim pDef As IGeometryDefEdit = New GeometryDef
        pDef.GeometryType = eShape
        pShape.GeometryDef = pDef
        pFields.AddField(pShape)
        For Each s As String In sTextFields
            Dim pText As IFieldEdit = New Field
            pText.Name = s : pText.Type = esriFieldType.esriFieldTypeString : pText.Length = 40
            pFields.AddField(pText)
        Next
        Return CType(NewWorkspace(), IFeatureWorkspace).CreateFeatureClass(sName, pFields, Nothing, Nothing, esriFeatureType.esriFTSimple, "Shape", "")
    End Function

    ''' <summary>Stores a feature of the given shape whose text fields take the values in order.</summary>
    Private Shared Function AddFeature(ByVal fc As IFeatureClass, ByVal sWkt As String, ByVal ParamArray sValues() As String) As IFeature
        Dim f As IFeature = fc.CreateFeature()
        f.Shape = Shape(sWkt)
        For i As Integer = 0 To sValues.Length - 1
            f.Value(2 + i) = sValues(i)
        Next
        f.Store()
        Return f
    End Function

    ''' <summary>Waterbodies (reach code, shape) as the features of an array.</summary>
    Private Shared Function Waterbodies(ByVal ParamArray sCodeAndWkt() As String) As ESRI.ArcGIS.esriSystem.IArray
        Dim fc As IFeatureClass = NewClass("NHDWaterbody", esriGeometryType.esriGeometryPolygon, "ReachCode")
        Dim pArray As ESRI.ArcGIS.esriSystem.IArray = New ESRI.ArcGIS.esriSystem.ArrayClass
        For i As Integer = 0 To sCodeAndWkt.Length - 1 Step 2
            pArray.Add(AddFeature(fc, sCodeAndWkt(i + 1), sCodeAndWkt(i)))
        Next
        Return pArray
    End Function

    <Fact>
    Public Sub SyncPolygon_TakesTheOverlapWithTheWaterbodyOverlappingMost()
        ' Input: the square 0-10 (area 100). A overlaps it 5 x 10 = 50, B 8 x 8 = 64, C not at all.
        Dim pSync As New clsSyncPolygon
        pSync.InPolygon = CType(Shape("POLYGON ((0 0, 0 10, 10 10, 10 0, 0 0))"), IPolygon)
        pSync.TargetArray = Waterbodies("A", "POLYGON ((5 0, 5 10, 15 10, 15 0, 5 0))", _
                                        "B", "POLYGON ((-2 -2, -2 8, 8 8, 8 -2, -2 -2))", _
                                        "C", "POLYGON ((20 20, 20 30, 30 30, 30 20, 20 20))")
        Assert.True(pSync.SyncPolygon())

        ' B wins; the new polygon is the overlap 0-8 (area 64): 36 % less area than the input, and
        ' overlap / union = 64 / 100.
        Assert.Equal("B", pSync.NewReach)
        Assert.Equal(64.0, CType(pSync.NewPolygon, IArea).Area, 9)
        Assert.Equal("ENVELOPE (0 0, 8 8)", GeometryWkt.ToWkt(pSync.NewPolygon.Envelope))
        Assert.Equal(36.0, pSync.PercentAreaChange, 9)
        Assert.Equal(0.64, pSync.CAC, 9)

        ' With no waterbody overlapping the input there is nothing to sync to.
        pSync.TargetArray = Waterbodies("C", "POLYGON ((20 20, 20 30, 30 30, 30 20, 20 20))")
        Assert.False(pSync.SyncPolygon())
    End Sub

End Class
