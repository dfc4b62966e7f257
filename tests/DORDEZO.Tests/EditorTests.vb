Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' The editor session as the add-in meets it: a workspace with event classes made by
''' CreateEventObjects (HEMPointEvents, HEMAreaEvents, NHDWaterbody, NHDFlowline,
''' HYDRO_NET_Junctions), an ArcMap showing them, the add-in's editor extension clsEditEvents
''' registered in EditorExtensions, and the Editor that creates and starts it.
''' </summary>
Public Class EditorTests
    Implements IDisposable

    Private ReadOnly m_pWS As IWorkspace
    Private ReadOnly m_pApp As ESRI.ArcGIS.ArcMap.Application
    Private ReadOnly m_pEditor As Editor

    Public Sub New()
        ToggleSrcFtrAutoStart = False
        MetadataAutoStart = False
        ImportQCIsOn = False
        PreviousTarget = ""
        mUCEditTask = New ucEditTask
        mUCEditTarget = New ucEditTarget
        m_pWS = NewWorkspace()
        CreateEventClasses(m_pWS, "HEMPointEvents:POINT", "HEMAreaEvents:AREA", "NHDWaterbody:AREA", "NHDFlowline:LINE", "HYDRO_NET_Junctions:POINT")
        m_pApp = NewArcMap(m_pWS)
        m_pEditor = NewEditorWithHEMExtension(m_pApp)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ShutDownEditorWithHEMExtension(m_pEditor)
    End Sub

    <Fact>
    Public Sub ProcessNewAreaEvent_ItsEditOperationIsUndoneByUndoOperation()
        m_pEditor.StartEditing(m_pWS)
        TaskCombo().SelectedItem = "Create Area Event - Partial Waterbody"
        AllowNullBlankReach = False
        ValidateAreaEvents = False
        CalcSrcFeatID = False
        MetadataSessionON = False
        m_Candidate = New clsCandidate
        m_Candidate.Route = "01020003000123"
        Dim pAreas As IFeatureClass = LayerNamed(m_pApp, "HEMAreaEvents").FeatureClass

        ' The built-in Sketch tool draws the area in the target layer; clsEditEvents keeps the new
        ' feature from OnCreateFeature.
        CType(m_pEditor, IEditLayers).SetCurrentLayer(LayerNamed(m_pApp, "HEMAreaEvents"), 0)
        Dim pSketch As New SketchTool
        pSketch.OnCreate(m_pApp)
        pSketch.OnClick()
        pSketch.OnMouseDown(1, 0, 0, 0)
        pSketch.OnMouseDown(1, 0, 10, 0)
        pSketch.OnMouseDown(1, 0, 10, 10)
        pSketch.OnDblClick()
        Dim pFeat As IFeature = CType(NewHEMFeat, IFeature)

        ' The workspace has no NHDReachCode_ComID table; the routine's messages are answered.
        Using d As New DialogAnswerer
            ProcessNewAreaEvent(pFeat, m_pEditor)
        End Using
        Dim iReach As Integer = pAreas.FindField("ReachCode")
        Assert.Equal("01020003000123", pAreas.GetFeature(pFeat.OID).Value(iReach))

        m_pEditor.UndoOperation()
        Assert.True(IsDBNull(pAreas.GetFeature(pFeat.OID).Value(iReach)))
    End Sub

    <Fact>
    Public Sub SnapEnvironment_SetsFlowlineAndJunctionHitTypesAndA25PixelTolerance()
        Dim pFlow As IFeature = LayerNamed(m_pApp, "NHDFlowline").FeatureClass.CreateFeature()
        pFlow.Shape = Line(0, 0, 0, 100, 0, 100)
        pFlow.Store()
        Dim pCmd As New clsToolSnapEnvironment
        pCmd.OnCreate(m_pApp)
        Assert.False(pCmd.Enabled)
        m_pEditor.StartEditing(m_pWS)
        Assert.True(pCmd.Enabled)

        pCmd.OnClick()

        Dim pEnv As ISnapEnvironment = m_pEditor
        Dim dHits As New Dictionary(Of String, esriGeometryHitPartType)
        For i As Integer = 0 To pEnv.SnapAgentCount - 1
            dHits.Add(pEnv.SnapAgent(i).Name, CType(pEnv.SnapAgent(i), IFeatureSnapAgent).HitType)
        Next
        Assert.Equal(esriGeometryHitPartType.esriGeometryPartBoundary, dHits("NHDFlowline"))
        Assert.Equal(esriGeometryHitPartType.esriGeometryPartVertex, dHits("HYDRO_NET_Junctions"))
        Assert.Equal(esriGeometryHitPartType.esriGeometryPartNone, dHits("HEMPointEvents"))
        Assert.Equal(25.0, pEnv.SnapTolerance)
        Dim frm As System.Windows.Forms.Form = System.Windows.Forms.Application.OpenForms.Cast(Of System.Windows.Forms.Form)().Single(Function(f) f.Text = "Snapping")
        Assert.True(frm.Visible)
        Assert.Contains("NHDFlowline: Boundary", Ctl(Of System.Windows.Forms.ListBox)(frm, "lstSnapAgents").Items.Cast(Of String)())

        ' A click of the add-in's sketch tool 3 pixels off the flowline lands on it.
        m_pApp.CurrentTool = CommandItem(m_pApp, "DORDEZO.clsToolHEMSketcher10")
        Dim pSketch As ESRI.ArcGIS.SystemUI.ITool = CType(m_pApp.CurrentTool, ESRI.ArcGIS.Framework.ICommandItem).Command
        pSketch.OnMouseDown(1, 0, 40, 3)
        Assert.Equal(40.0, CType(pSketch, ISketchTool).Location.X)
        Assert.Equal(0.0, CType(pSketch, ISketchTool).Location.Y)
    End Sub

End Class
