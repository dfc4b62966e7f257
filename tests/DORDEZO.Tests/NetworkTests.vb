Imports System.Windows.Forms
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' Route location and the flowline network, through the add-in's routines. The network is three
''' flowlines digitized west to east along y = 0, each 100 long and measured the NHD way (100 at
''' the from end, 0 at the to end): R1 from x 0 to 100, R2 from 100 to 200, R3 from 200 to 300.
''' </summary>
Public Class NetworkTests

    ''' <summary>The three flowlines; returns the OIDs of R1, R2, R3.</summary>
    Private Shared Function AddFlowlines(ByVal ws As IWorkspace, ByRef fc As IFeatureClass) As Integer()
        fc = NewClass(ws, "NHDFlowline", esriGeometryType.esriGeometryPolyline, "ReachCode", "Permanent_Identifier")
        Dim lOIDs(2) As Integer
        For i As Integer = 0 To 2
            Dim f As IFeature = fc.CreateFeature()
            f.Shape = Line(i * 100, 0, 100, i * 100 + 100, 0, 0)
            f.Value(fc.FindField("ReachCode")) = "R" & (i + 1)
            f.Value(fc.FindField("Permanent_Identifier")) = "P" & (i + 1)
            f.Store()
            lOIDs(i) = f.OID
        Next
        Return lOIDs
    End Function

    ''' <summary>The reaches of the last trace as "reach from-to", sorted.</summary>
    Private Shared Function TracedReaches() As String()
        Dim pFound As New List(Of String)
        For Each pReach As DORDEZO.clsReach In DORDEZO.mdlShared.GetFinalReachColl
            pFound.Add(pReach.ReachCode & " " & Math.Round(pReach.FMeas, 6) & "-" & Math.Round(pReach.TMeas, 6))
        Next
        pFound.Sort()
        Return pFound.ToArray()
    End Function

    <Fact>
    Public Sub GetRouteGeom_GivesThePointAtAMeasureAndTheLineBetweenTwo()
        Dim fc As IFeatureClass = Nothing
        AddFlowlines(NewWorkspace(), fc)

        ' Measure 40 on R2 lies 60 past its from end at x 100.
        Dim pPoint As IPoint = CType(DORDEZO.mdlShared.GetRouteGeom(fc, "R2", "ReachCode", 40), IPoint)
        Assert.Equal(160, pPoint.X, 6)
        Assert.Equal(0, pPoint.Y, 6)
        Assert.Equal(40, pPoint.M, 6)

        ' Measures 75 to 25 run from x 125 to x 175, in the route's direction.
        Dim pLine As IPolyline = CType(DORDEZO.mdlShared.GetRouteGeom(fc, "R2", "ReachCode", 75, 25), IPolyline)
        Assert.Equal(50, pLine.Length, 6)
        Assert.Equal(125, pLine.FromPoint.X, 6)
        Assert.Equal(75, pLine.FromPoint.M, 6)
        Assert.Equal(175, pLine.ToPoint.X, 6)
        Assert.Equal(25, pLine.ToPoint.M, 6)

        ' An unknown reach locates nothing.
        Assert.Null(DORDEZO.mdlShared.GetRouteGeom(fc, "R9", "ReachCode", 40))
    End Sub

    <Fact>
    Public Sub MakeFlag_PutsTheFlagOnTheNearestFlowlineAtItsMeasure()
        Dim ws As IWorkspace = NewWorkspace()
        Dim fc As IFeatureClass = Nothing
        Dim lOIDs() As Integer = AddFlowlines(ws, fc)
        Dim pApp As ESRI.ArcGIS.ArcMap.Application = NewArcMap(ws)

        Dim pFlag As DORDEZO.clsEMFlag
        Dim pNone As Object
        Using d As New DialogAnswerer()
            ' (130, 3) is 3 off R2, 30 along it: measure 70, 30 % of the edge.
            pFlag = CType(DORDEZO.mdlShared.MakeFlag(fc, Pt(130, 3), 5, pApp, 0, -1), DORDEZO.clsEMFlag)
            ' Nothing within 5 of (150, 50): no flag.
            pNone = DORDEZO.mdlShared.MakeFlag(fc, Pt(150, 50), 5, pApp, 0, -1)
            Assert.Empty(Errors(d))
        End Using

        Assert.Null(pNone)
        Assert.Equal(fc.FeatureClassID, pFlag.FeatureClassID)
        Assert.Equal(lOIDs(1), pFlag.FID)
        Assert.Equal(0, pFlag.SubID)
        Assert.Equal(0.3, pFlag.Percentage, 6)
        Assert.Equal("R2", pFlag.Route)
        Dim pAt As IPoint = CType(pFlag.Geometry, IPoint)
        Assert.Equal(130, pAt.X, 6)
        Assert.Equal(0, pAt.Y, 6)
        Assert.Equal(70, pAt.M, 6)
    End Sub

    <Fact>
    Public Sub SolveNHDTrace_FindPathGivesTheReachesBetweenTwoFlags()
        Dim ws As IWorkspace = NewWorkspace()
        Dim fc As IFeatureClass = Nothing
        AddFlowlines(ws, fc)
        Dim pApp As ESRI.ArcGIS.ArcMap.Application = NewArcMap(ws)
        Dim pExt As New ESRI.ArcGIS.EditorExt.UtilityNetworkAnalysisExt(pApp)
        DORDEZO.mdlShared.DrawHEMElements = True

        Dim pLine As IPolyline
        Using d As New DialogAnswerer()
            ' Flags half way along R1 (x 50) and R3 (x 250).
            pExt.AddEdgeFlag(DORDEZO.mdlShared.MakeFlag(fc, Pt(50, 2), 5, pApp, 0, -1))
            pExt.AddEdgeFlag(DORDEZO.mdlShared.MakeFlag(fc, Pt(250, 2), 5, pApp, 0, -1))
            ' The drawn flags recorded their measures.
            Assert.Equal(50, CType(pExt.EdgeFlag(0), DORDEZO.clsEMFlag).GetPointMeas, 6)
            pLine = DORDEZO.mdlShared.SolveNHDTrace(1)
            Assert.Empty(Errors(d))
        End Using

        ' R1 from the flag to its to end (measures 0 to 50), R2 whole, R3 from its from end to the
        ' flag (50 to 100): 50 + 100 + 50 long.
        Assert.Equal(New String() {"R1 0-50", "R2 0-100", "R3 50-100"}, TracedReaches())
        Assert.Equal(200, pLine.Length, 6)
    End Sub

    <Fact>
    Public Sub SolveNHDTrace_DownstreamFollowsTheDigitizedDirection()
        Dim ws As IWorkspace = NewWorkspace()
        Dim fc As IFeatureClass = Nothing
        AddFlowlines(ws, fc)
        Dim pApp As ESRI.ArcGIS.ArcMap.Application = NewArcMap(ws)
        Dim pExt As New ESRI.ArcGIS.EditorExt.UtilityNetworkAnalysisExt(pApp)
        DORDEZO.mdlShared.DrawHEMElements = True

        Using d As New DialogAnswerer()
            ' One flag 30 along R2 (measure 70); downstream is east, towards R3.
            pExt.AddEdgeFlag(DORDEZO.mdlShared.MakeFlag(fc, Pt(130, 2), 5, pApp, 0, -1))
            DORDEZO.mdlShared.SolveNHDTrace(3)
            Assert.Empty(Errors(d))
        End Using

        Assert.Equal(New String() {"R2 0-70", "R3 0-100"}, TracedReaches())
    End Sub

    <Fact>
    Public Sub SolveNHDTrace_WithoutFlagsFindsNoResults()
        Dim ws As IWorkspace = NewWorkspace()
        Dim fc As IFeatureClass = Nothing
        AddFlowlines(ws, fc)
        Dim pApp As ESRI.ArcGIS.ArcMap.Application = NewArcMap(ws)
        Dim pExt As New ESRI.ArcGIS.EditorExt.UtilityNetworkAnalysisExt(pApp)
        DORDEZO.mdlShared.GetHEMApp = pApp

        Using d As New DialogAnswerer()
            Assert.Null(DORDEZO.mdlShared.SolveNHDTrace(1))
            Assert.Equal(New String() {"HEM Event Tool: No Trace Results found. No Event will be created."}, d.Seen.ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub ConvPtToFlag_TurnsThePointsOfTheSelectedLayerIntoEdgeFlags()
        Dim ws As IWorkspace = NewWorkspace()
        Dim fc As IFeatureClass = Nothing
        Dim lOIDs() As Integer = AddFlowlines(ws, fc)
        Dim pPoints As IFeatureClass = NewClass(ws, "Stations", esriGeometryType.esriGeometryPoint)
        For Each p As IPoint In New IPoint() {Pt(150, 2), Pt(20, -1), Pt(150, 500)}
            Dim f As IFeature = pPoints.CreateFeature()
            f.Shape = p
            f.Store()
        Next
        Dim pApp As ESRI.ArcGIS.ArcMap.Application = NewArcMap(ws)
        Dim pExt As New ESRI.ArcGIS.EditorExt.UtilityNetworkAnalysisExt(pApp)
        Dim pDoc As ESRI.ArcGIS.ArcMapUI.MxDocument = CType(pApp.Document, ESRI.ArcGIS.ArcMapUI.MxDocument)
        Dim pLayers As IEnumLayer = pDoc.FocusMap.Layers(Nothing, False)
        Dim pLayer As ILayer = pLayers.Next()
        Do Until CType(pLayer, IFeatureLayer).FeatureClass Is pPoints
            pLayer = pLayers.Next()
        Loop
        pDoc.SelectedItem = pLayer

        Dim pCmd As New DORDEZO.clsConvPtToFlag
        pCmd.OnCreate(pApp)
        Using d As New DialogAnswerer()
            d.Answer(Function(f As Form)
                         CType(f, DORDEZO.frmFlagBarrier).FlagOrBarrier = "Flag"
                         Return DialogResult.OK
                     End Function)
            pCmd.OnClick()
            ' The point 500 off the network is too far from every edge.
            Assert.Equal("HEM: Convert Points to Flag/Barrier: Could not create network flag or barrier from 1 of the points.", d.Seen(1))
            Assert.Equal(2, d.Seen.Count)
        End Using

        Assert.Equal(2, pExt.EdgeFlagCount)
        Assert.Equal(lOIDs(1), pExt.EdgeFlag(0).FID)
        Assert.Equal(0.5, pExt.EdgeFlag(0).Percentage, 6)
        Assert.Equal(lOIDs(0), pExt.EdgeFlag(1).FID)
        Assert.Equal(0.2, pExt.EdgeFlag(1).Percentage, 6)
        Assert.Equal(80, CType(pExt.EdgeFlag(1).Geometry, IPoint).M, 6)
    End Sub

End Class
