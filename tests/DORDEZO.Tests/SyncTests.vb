Imports System.Windows.Forms
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' Events made out of date on a sample reach, synchronized interactively
''' (frmSyncEvents) and in batch (frmSyncDatabase), then reviewed in QA/QC (frmQAQC).
''' The hydrography (feature dataset Hydrography, NAD83 degrees) has flowline R1 digitized east
''' from x -75.000 (M 100) to -74.990 (M 0) along y 42.0, flowing into R2 (to -74.980) and R3 (to
''' -74.970) (NHDFlow), and also into R4 (south to y 41.99); R1 is named G1, R2 and R3 G2, R4 G3;
''' waterbodies W1 (x -74.970..-74.960) and W2 (-74.960..-74.950), both y 42.00..42.01.
''' NHDReachCode_ComID dates every reach 2020-01-01. The events: a point 0.0003 north of R1 at
''' x -74.996 (measure 60; 55 on the old reach), a line 0.0002 north of R1 from x -74.998 to -74.993 (measures 80 to
''' 30), a line from x -74.995 on R1 to -74.975 on R3, an area over x -74.9615..-74.9515 filed on W1 (it overlaps W2 more), all dated 2010,
''' and a current point on R2 dated 2020.
''' </summary>
Public Class SyncTests
    Implements IDisposable

    Private ReadOnly m_pWS As IWorkspace
    Private ReadOnly m_pApp As ESRI.ArcGIS.ArcMap.Application
    Private ReadOnly m_pEditor As Editor
    Private ReadOnly m_pSR As ISpatialReference
    Private ReadOnly m_pPoints, m_pLines, m_pAreas As IFeatureClass
    Private ReadOnly m_lPoint, m_lLine, m_lLong, m_lArea, m_lCurrent As Integer

    Private ReadOnly m_sCandidateOpt As String = RouteLocationCandidateOpt
    Private ReadOnly m_sSuppMtd As String = RouteLocationSuppMtd

    Public Sub New()
        SyncQCIsOn = False
        ImportQCIsOn = False
        ' Auto-Match takes the closest flowline (Options: suppress candidates, closest).
        RouteLocationCandidateOpt = "SUPPRESS"
        RouteLocationSuppMtd = "CLOSEST"
        m_pSR = New SpatialReferenceEnvironment().CreateGeographicCoordinateSystem(esriSRGeoCSType.esriSRGeoCS_NAD1983)
        m_pWS = NewWorkspace()
        Dim pFDS As IFeatureDataset = CType(m_pWS, ESRI.ArcGIS.Geodatabase.Workspace).CreateFeatureDataset("Hydrography", m_pSR)

        Dim fl As IFeatureClass = NewClass(pFDS, "NHDFlowline", esriGeometryType.esriGeometryPolyline)
        AddFeature(fl, Line(Pt(-75.0, 42, 100), Pt(-74.99, 42, 0)), "R1", "P1")
        AddFeature(fl, Line(Pt(-74.99, 42, 100), Pt(-74.98, 42, 0)), "R2", "P2", "G2")
        AddFeature(fl, Line(Pt(-74.98, 42, 100), Pt(-74.97, 42, 0)), "R3", "P3", "G2")
        AddFeature(fl, Line(Pt(-74.99, 42, 100), Pt(-74.99, 41.99, 0)), "R4", "P4", "G3")
        Dim wb As IFeatureClass = NewClass(pFDS, "NHDWaterbody", esriGeometryType.esriGeometryPolygon)
        AddFeature(wb, Box(-74.97, -74.96), "W1", "PW1")
        AddFeature(wb, Box(-74.96, -74.95), "W2", "PW2")

        Dim pFields As IFieldsEdit = New Fields
        pFields.AddField(NewField("OBJECTID", esriFieldType.esriFieldTypeOID))
        pFields.AddField(NewField("ComID", esriFieldType.esriFieldTypeInteger))
        pFields.AddField(NewField("ReachCode", esriFieldType.esriFieldTypeString))
        pFields.AddField(NewField("ReachSMDate", esriFieldType.esriFieldTypeDate))
        Dim pRchTab As ITable = CType(m_pWS, IFeatureWorkspace).CreateTable("NHDReachCode_ComID", pFields, Nothing, Nothing, "")
        For Each sRch As String In New String() {"R1", "R2", "R3", "W1", "W2"}
            Dim r As IRow = pRchTab.CreateRow()
            r.Value(r.Fields.FindField("ReachCode")) = sRch
            r.Value(r.Fields.FindField("ReachSMDate")) = #1/1/2020#
            r.Store()
        Next

        ' Flow: R1 into R2 into R3, and R1 into R4.
        pFields = New Fields
        pFields.AddField(NewField("OBJECTID", esriFieldType.esriFieldTypeOID))
        pFields.AddField(NewField("From_Permanent_Identifier", esriFieldType.esriFieldTypeString))
        pFields.AddField(NewField("To_Permanent_Identifier", esriFieldType.esriFieldTypeString))
        Dim pFlow As ITable = CType(m_pWS, IFeatureWorkspace).CreateTable("NHDFlow", pFields, Nothing, Nothing, "")
        For Each sFlow As String In New String() {"P1P2", "P2P3", "P1P4"}
            Dim r As IRow = pFlow.CreateRow()
            r.Value(1) = sFlow.Substring(0, 2)
            r.Value(2) = sFlow.Substring(2)
            r.Store()
        Next

        Dim pSetupApp As ESRI.ArcGIS.ArcMap.Application = NewArcMap()
        m_pPoints = CreateEventObjects(pSetupApp, m_pWS, "HEMPointEvents", "POINT", False, False, m_pSR, pFDS)
        m_pLines = CreateEventObjects(pSetupApp, m_pWS, "HEMLineEvents", "LINE", False, False, m_pSR, pFDS)
        m_pAreas = CreateEventObjects(pSetupApp, m_pWS, "HEMAreaEvents", "AREA", False, False, m_pSR, pFDS)
        m_lPoint = AddEvent(m_pPoints, Pt(-74.996, 42.0003), "R1", #1/1/2010#, "EP", 55)
        m_lLine = AddEvent(m_pLines, Line(Pt(-74.998, 42.0002), Pt(-74.993, 42.0002)), "R1", #1/1/2010#, "EL", 30, 80)
        m_lLong = AddEvent(m_pLines, Line(Pt(-74.995, 42.0002), Pt(-74.975, 42.0002)), "R1", #1/1/2010#, "EM", 50, 100)
        m_lArea = AddEvent(m_pAreas, Box(-74.9615, -74.9515), "W1", #1/1/2010#, "EA")
        m_lCurrent = AddEvent(m_pPoints, Pt(-74.985, 42.0001), "R2", #1/1/2020#, "EC", 50)

        ' The map shows every class of the feature dataset (NewArcMap lists the root ones only).
        m_pApp = NewArcMap()
        For Each pFC As IFeatureClass In New IFeatureClass() {fl, wb, m_pPoints, m_pLines, m_pAreas}
            Dim pLayer As New FeatureLayer
            pLayer.FeatureClass = pFC
            pLayer.Name = CType(pFC, IDataset).Name
            CType(m_pApp.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).FocusMap.AddLayer(pLayer)
        Next
        GetHEMApp = m_pApp
        Dim pUNA As New ESRI.ArcGIS.EditorExt.UtilityNetworkAnalysisExt(m_pApp)
        m_pEditor = New Editor(m_pApp)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In System.Windows.Forms.Application.OpenForms.OfType(Of Form)().ToList()
            If TypeOf f Is frmSyncEvents Or TypeOf f Is frmSyncDatabase Or TypeOf f Is frmQAQC Then f.Close()
        Next
        If m_pEditor.EditState = esriEditState.esriStateEditing Then m_pEditor.StopEditing(False)
        m_pEditor.Shutdown()
        SyncQCIsOn = False
        MetaIDTab = Nothing
        RouteLocationCandidateOpt = m_sCandidateOpt
        RouteLocationSuppMtd = m_sSuppMtd
    End Sub

#Region "Data"
    Private Function Pt(ByVal x As Double, ByVal y As Double, Optional ByVal m As Double = Double.NaN) As IPoint
        Dim p As IPoint = New ESRI.ArcGIS.Geometry.Point
        p.X = x
        p.Y = y
        p.M = m
        p.SpatialReference = m_pSR
        Return p
    End Function

    Private Function Line(ByVal a As IPoint, ByVal b As IPoint) As IPolyline
        Dim pLine As New Polyline
        CType(pLine, IMAware).MAware = Not Double.IsNaN(a.M)
        CType(pLine, IPointCollection).AddPoint(a)
        CType(pLine, IPointCollection).AddPoint(b)
        pLine.SpatialReference = m_pSR
        Return pLine
    End Function

    Private Function Box(ByVal x0 As Double, ByVal x1 As Double) As IPolygon
        Dim pPoly As New Polygon
        For Each p As IPoint In New IPoint() {Pt(x0, 42), Pt(x0, 42.01), Pt(x1, 42.01), Pt(x1, 42), Pt(x0, 42)}
            CType(pPoly, IPointCollection).AddPoint(p)
        Next
        pPoly.SpatialReference = m_pSR
        Return pPoly
    End Function

    ''' <summary>An NHD class: ComID, Permanent_Identifier, GNIS_ID, ReachCode.</summary>
    Private Shared Function NewClass(ByVal pFDS As IFeatureDataset, ByVal sName As String, ByVal eShape As esriGeometryType) As IFeatureClass
        Dim pFields As IFieldsEdit = New Fields
        pFields.AddField(NewField("OBJECTID", esriFieldType.esriFieldTypeOID))
        pFields.AddField(NewField("Shape", esriFieldType.esriFieldTypeGeometry, eShape))
        pFields.AddField(NewField("ComID", esriFieldType.esriFieldTypeInteger))
        For Each s As String In New String() {"Permanent_Identifier", "GNIS_ID", "ReachCode"}
            pFields.AddField(NewField(s, esriFieldType.esriFieldTypeString))
        Next
        Return pFDS.CreateFeatureClass(sName, pFields, Nothing, Nothing, esriFeatureType.esriFTSimple, "Shape", "")
    End Function

    Private Shared Sub AddFeature(ByVal fc As IFeatureClass, ByVal g As IGeometry, ByVal sRch As String, ByVal sPID As String, Optional ByVal sGNIS As String = "G1")
        Dim f As IFeature = fc.CreateFeature()
        f.Shape = g
        f.Value(fc.FindField("ComID")) = fc.FeatureCount(Nothing)
        f.Value(fc.FindField("Permanent_Identifier")) = sPID
        f.Value(fc.FindField("GNIS_ID")) = sGNIS
        f.Value(fc.FindField("ReachCode")) = sRch
        f.Store()
    End Sub

    Private Shared Function AddEvent(ByVal fc As IFeatureClass, ByVal g As IGeometry, ByVal sRch As String, ByVal dDate As Date, ByVal sPID As String, Optional ByVal dF As Double = 0, Optional ByVal dT As Double = 0) As Integer
        Dim f As IFeature = fc.CreateFeature()
        f.Shape = g
        f.Value(fc.FindField("ReachCode")) = sRch
        f.Value(fc.FindField("ReachSMDate")) = dDate
        f.Value(fc.FindField("Permanent_Identifier")) = sPID
        f.Value(fc.FindField("ComID")) = Asc(sPID(1))
        If fc.FindField("Measure") > -1 Then f.Value(fc.FindField("Measure")) = dF
        If fc.FindField("FMeasure") > -1 Then
            f.Value(fc.FindField("FMeasure")) = dF
            f.Value(fc.FindField("TMeasure")) = dT
        End If
        f.Store()
        Return f.OID
    End Function

    Private Shared Function Row(ByVal fc As IFeatureClass, ByVal lOID As Integer) As IFeature
        Return fc.GetFeature(lOID)
    End Function

    ''' <summary>"reach from-to length" of each line event the where clause selects, sorted.</summary>
    Private Shared Function Pieces(ByVal fc As IFeatureClass, ByVal sWhere As String) As String
        Dim pQF As IQueryFilter = New QueryFilter
        pQF.WhereClause = sWhere
        Dim pCur As IFeatureCursor = fc.Search(pQF, False)
        Dim sPieces As New List(Of String)
        Dim pPiece As IFeature = pCur.NextFeature
        Do Until pPiece Is Nothing
            sPieces.Add(pPiece.Value(pPiece.Fields.FindField("ReachCode")) & " " & Math.Round(CDbl(pPiece.Value(pPiece.Fields.FindField("FMeasure"))), 6) & "-" & Math.Round(CDbl(pPiece.Value(pPiece.Fields.FindField("TMeasure"))), 6) & " " & Math.Round(CType(pPiece.Shape, IPolyline).Length, 9))
            pPiece = pCur.NextFeature
        Loop
        sPieces.Sort()
        Return String.Join("|", sPieces)
    End Function

    ''' <summary>The event with this Permanent_Identifier (an updated line event is written anew).</summary>
    Private Shared Function ByPID(ByVal fc As IFeatureClass, ByVal sPID As String) As IFeature
        Dim pQF As IQueryFilter = New QueryFilter
        pQF.WhereClause = "Permanent_Identifier = '" & sPID & "'"
        Return fc.Search(pQF, False).NextFeature
    End Function
#End Region

#Region "Forms"
    ''' <summary>Ticks every class offered by the modal frmSelEventTabs and returns.</summary>
    Private Shared Function CheckAllClasses(ByVal f As Form) As DialogResult
        f.BeginInvoke(New MethodInvoker(Sub()
                                            Ctl(Of Button)(f, "cmdSelectAll").PerformClick()
                                            Ctl(Of Button)(f, "cmdDone").PerformClick()
                                        End Sub))
        Return DialogResult.None
    End Function

    ''' <summary>Clicks the grid row of frmSyncEvents that lists the event sPID.</summary>
    Private Shared Sub ClickRow(ByVal grid As DataGrid, ByVal sPID As String)
        Dim cm As CurrencyManager = CType(grid.BindingContext(grid.DataSource, grid.DataMember), CurrencyManager)
        Dim dv As DataView = CType(cm.List, DataView)
        For i As Integer = 0 To dv.Count - 1
            If CStr(dv(i)("Permanent_Identifier")) = sPID Then
                cm.Position = i
                GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grid, New Object() {EventArgs.Empty})
                Return
            End If
        Next
        Throw New Xunit.Sdk.XunitException(sPID & " is not listed")
    End Sub

    Private Shared Function Listed(ByVal grid As DataGrid) As String
        Dim l As New List(Of String)
        For Each r As DataRowView In CType(grid.BindingContext(grid.DataSource, grid.DataMember), CurrencyManager).List
            l.Add(CStr(r("Permanent_Identifier")))
        Next
        l.Sort()
        Return String.Join(",", l)
    End Function

    Private Sub SelectAll()
        For Each pLayer As IFeatureLayer In New IFeatureLayer() {Layer("HEMPointEvents"), Layer("HEMLineEvents"), Layer("HEMAreaEvents")}
            CType(pLayer, IFeatureSelection).SelectFeatures(Nothing, esriSelectionResultEnum.esriSelectionResultNew, False)
        Next
    End Sub

    Private Function Layer(ByVal sName As String) As IFeatureLayer
        Return CType(getLayerByName2(sName), IFeatureLayer)
    End Function
#End Region

    <Fact>
    Public Sub InteractiveSync_ListsTheEventsOlderThanTheirReachAndAutoMatchesThem()
        m_pEditor.StartEditing(m_pWS)
        EditWorkspace = m_pWS
        SelectAll()
        Dim pTool As New clsToolSyncEvents
        pTool.OnCreate(m_pApp)
        Dim f As frmSyncEvents
        Using d As New DialogAnswerer()
            d.Answer(AddressOf CheckAllClasses)
            pTool.OnClick()
            f = OpenForm(Of frmSyncEvents)()
            Assert.Equal("Select: ", String.Join("|", d.Seen))
        End Using
        Assert.NotNull(f)
        Dim grid As DataGrid = Ctl(Of DataGrid)(f, "grdEvents")
        ' The point dated like its reach is not listed. (Rows are matched from the top: Mono's
        ' DataGrid keeps a stale current row when the row under it is removed.)
        Assert.Equal("EA,EL,EM,EP", Listed(grid))

        ' Auto-Match the area: the waterbody of its own reach W1, clipped to the event.
        Using d As New DialogAnswerer()
            ClickRow(grid, "EA")
            Ctl(Of Button)(f, "cmdAutoMatch").PerformClick()
            Assert.Empty(d.Seen)
        End Using
        Dim pArea As IFeature = Row(m_pAreas, m_lArea)
        Assert.Equal("W1", pArea.Value(pArea.Fields.FindField("ReachCode")))
        Assert.Equal(#1/1/2020#, CDate(pArea.Value(pArea.Fields.FindField("ReachSMDate"))))
        Assert.Equal(0.0015 * 0.01, CType(pArea.Shape, IArea).Area, 9)
        Assert.Equal("EL,EM,EP", Listed(grid))

        ' Preview Trace the line, then Accept Match: R1 between measures 30 and 80.
        Using d As New DialogAnswerer()
            ClickRow(grid, "EL")
            Assert.False(Ctl(Of Button)(f, "cmdAcceptMatch").Enabled)
            Ctl(Of Button)(f, "cmdPreviewTrace").PerformClick()
            Ctl(Of Button)(f, "cmdAcceptMatch").PerformClick()
            Assert.Empty(d.Seen)
        End Using
        Dim pLine As IFeature = ByPID(m_pLines, "EL")
        Assert.Equal(0.005, CType(pLine.Shape, IPolyline).Length, 9)
        Assert.Equal(30, CDbl(pLine.Value(pLine.Fields.FindField("FMeasure"))), 6)
        Assert.Equal(80, CDbl(pLine.Value(pLine.Fields.FindField("TMeasure"))), 6)
        Assert.Equal("EM,EP", Listed(grid))

        ' Auto-Match the long line: one event per reach, each new one with a new ComID.
        Assert.NotNull(GetHEMTrackTable(CType(m_pWS, IFeatureWorkspace), Nothing, True))
        MetaIDTab = GetTableByName("HEMMetadataIDs", m_pWS, "")
        Using d As New DialogAnswerer()
            ClickRow(grid, "EM")
            Ctl(Of Button)(f, "cmdAutoMatch").PerformClick()
            Assert.Equal(1, d.Seen.Count)
            Assert.StartsWith("HEM: Update Line Event: Update Event has resulted in an event that spans multiple routes.", d.Seen(0))
        End Using
        Assert.Equal("R1 0-50 0.005|R2 0-100 0.01|R3 50-100 0.005", Pieces(m_pLines, "Permanent_Identifier <> 'EL'"))
        ' EL keeps its ComID 76; EM's first piece keeps 77, the others take the counter's next.
        Assert.Equal("76|77|-200|-201", Rows(CType(m_pLines, ITable), "ComID"))
        Assert.Equal("EP", Listed(grid))

        ' Zoom to the point, then Auto-Match it: onto R1 at measure 60, with R1's date.
        Using d As New DialogAnswerer()
            ClickRow(grid, "EP")
            Ctl(Of Button)(f, "cmdZoomTo").PerformClick()
            Dim pExtent As IEnvelope = CType(m_pApp.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).ActiveView.Extent
            Assert.Equal(-74.996, (pExtent.XMin + pExtent.XMax) / 2, 9)
            Ctl(Of Button)(f, "cmdAutoMatch").PerformClick()
            Assert.Empty(d.Seen)
        End Using
        Dim pPoint As IFeature = Row(m_pPoints, m_lPoint)
        Assert.Equal(-74.996, CType(pPoint.Shape, IPoint).X, 9)
        Assert.Equal(42.0, CType(pPoint.Shape, IPoint).Y, 9)
        Assert.Equal(60, CDbl(pPoint.Value(pPoint.Fields.FindField("Measure"))), 6)
        Assert.Equal(#1/1/2020#, CDate(pPoint.Value(pPoint.Fields.FindField("ReachSMDate"))))
        Assert.Equal("", Listed(grid))

        f.Close()
        Assert.Null(OpenForm(Of frmSyncEvents)())
    End Sub

    <Fact>
    Public Sub BatchSync_RelocatesEachKindThenQAQCReviewsThem()
        Dim pCmd As New clsCmdSyncDatabase
        pCmd.OnCreate(m_pApp)
        pCmd.OnClick()
        Dim f As frmSyncDatabase = OpenForm(Of frmSyncDatabase)()
        Dim clst As CheckedListBox = Ctl(Of CheckedListBox)(f, "clstEvtFC")
        Assert.Equal(3, clst.Items.Count)
        For i As Integer = 0 To clst.Items.Count - 1
            clst.SetItemChecked(i, True)
        Next
        Ctl(Of TextBox)(f, "txtSearchTol").Text = "0.001"
        Using d As New DialogAnswerer()
            Ctl(Of Button)(f, "cmdSync").PerformClick()
            Assert.Equal(1, d.Seen.Count)
            Assert.StartsWith("HEM: Batch Synchronize Events: Events synchronized: 4", d.Seen(0))
        End Using

        ' The point: on R1 at measure 60, right below where it was.
        Dim pPoint As IFeature = Row(m_pPoints, m_lPoint)
        Dim pAt As IPoint = pPoint.Shape
        Assert.Equal(-74.996, pAt.X, 9)
        Assert.Equal(42.0, pAt.Y, 9)
        Assert.Equal(60, CDbl(pPoint.Value(pPoint.Fields.FindField("Measure"))), 6)
        Assert.Equal(#1/1/2020#, CDate(pPoint.Value(pPoint.Fields.FindField("ReachSMDate"))))
        Assert.Equal(0, CInt(pPoint.Value(pPoint.Fields.FindField("SyncApproved"))))
        ' The line: R1 between the measures of its new ends, 80 and 30.
        Dim pLine As IFeature = Row(m_pLines, m_lLine)
        Assert.Equal(0.005, CType(pLine.Shape, IPolyline).Length, 9)
        Assert.Equal(42.0, CType(pLine.Shape, IPolyline).FromPoint.Y, 9)
        Assert.Equal(30, CDbl(pLine.Value(pLine.Fields.FindField("FMeasure"))), 6)
        Assert.Equal(80, CDbl(pLine.Value(pLine.Fields.FindField("TMeasure"))), 6)
        ' The long line, traced down R1, R2, R3: it keeps R1 from measure 50 down; each further
        ' reach gets a new event (R2 whole, R3 from measure 50 up).
        Dim pLong As IFeature = Row(m_pLines, m_lLong)
        Assert.Equal("R1", pLong.Value(pLong.Fields.FindField("ReachCode")))
        Assert.Equal(0.005, CType(pLong.Shape, IPolyline).Length, 9)
        Assert.Equal(0, CDbl(pLong.Value(pLong.Fields.FindField("FMeasure"))), 6)
        Assert.Equal(50, CDbl(pLong.Value(pLong.Fields.FindField("TMeasure"))), 6)
        Assert.Equal("R2 0-100 0.01|R3 50-100 0.005", Pieces(m_pLines, "Permanent_Identifier <> 'EM' AND Permanent_Identifier <> 'EL'"))
        ' The area goes to the waterbody it overlaps most, W2, clipped to the event.
        Dim pArea As IFeature = Row(m_pAreas, m_lArea)
        Assert.Equal("W2", pArea.Value(pArea.Fields.FindField("ReachCode")))
        Assert.Equal(0.0085 * 0.01, CType(pArea.Shape, IArea).Area, 9)
        ' The current event is left alone.
        Dim pCurrent As IFeature = Row(m_pPoints, m_lCurrent)
        Assert.Equal(-74.985, CType(pCurrent.Shape, IPoint).X, 9)
        Assert.True(IsDBNull(pCurrent.Value(pCurrent.Fields.FindField("SyncApproved"))))
        f.Close()

        ' QA/QC lists the six, approves one in the edit session, and clears its flag on close.
        m_pEditor.StartEditing(m_pWS)
        Dim pQC As New clsCmdSyncQAQC
        pQC.OnCreate(m_pApp)
        pQC.OnClick()
        Dim q As frmQAQC = OpenForm(Of frmQAQC)()
        Assert.True(SyncQCIsOn)
        Dim dgv As DataGridView = Ctl(Of DataGridView)(q, "dgvReview")
        Assert.Equal(6, dgv.Rows.Count)
        For Each r As DataGridViewRow In dgv.Rows
            If CStr(r.Cells(2).Value) = "EP" Then r.Selected = True
        Next
        Ctl(Of Button)(q, "cmdApprove").PerformClick()
        Assert.Equal(1, CInt(Row(m_pPoints, m_lPoint).Value(pPoint.Fields.FindField("SyncApproved"))))
        Assert.Equal(5, dgv.Rows.Count)
        Assert.Equal("Approved: 1   Unapproved: 5", Ctl(Of Label)(q, "lblApproved").Text)
        q.Close()
        Assert.False(SyncQCIsOn)
    End Sub

End Class
