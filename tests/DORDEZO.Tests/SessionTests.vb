Imports System.Windows.Forms
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.SystemUI

''' <summary>
''' The edit session as the host joins it: the toolbar's Edit Task and Edit Target items created by
''' ProgID (their hWnd is the combo the toolbar shows), the add-in's editor extension created and
''' started by the Editor, then Start Editing, the user's choices in the combos, Save and Stop.
''' </summary>
Public Class SessionTests
    Implements IDisposable

    Private ReadOnly m_pWS As IWorkspace
    Private ReadOnly m_pApp As ESRI.ArcGIS.ArcMap.Application
    Private ReadOnly m_pEditor As Editor
    Private ReadOnly m_pTaskCmd As ICommand
    Private ReadOnly m_pTargetCmd As ICommand

    Public Sub New()
        ToggleSrcFtrAutoStart = False
        MetadataAutoStart = False
        ImportQCIsOn = False
        CalcSrcFeatID = False
        SrcFeatIdIsSet = False
        PreviousTarget = ""
        ' The host makes the combos when it builds the toolbar.
        If mUCEditTask IsNot Nothing Then mUCEditTask.Dispose()
        If mUCEditTarget IsNot Nothing Then mUCEditTarget.Dispose()
        mUCEditTask = Nothing
        mUCEditTarget = Nothing

        m_pWS = NewWorkspace()
        CreateEventClasses(m_pWS, "HEMPointEvents:POINT", "HEMAreaEvents:AREA", "NHDFlowline:LINE")
        m_pApp = NewArcMap(m_pWS)
        m_pEditor = NewEditorWithHEMExtension(m_pApp)
        m_pTaskCmd = CommandItem(m_pApp, "DORDEZO.clsCmdEditTask").Command
        m_pTargetCmd = CommandItem(m_pApp, "DORDEZO.clsCmdEditTarget").Command
        Assert.NotEqual(0, CType(m_pTaskCmd, IToolControl).hWnd)
        Assert.NotEqual(0, CType(m_pTargetCmd, IToolControl).hWnd)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ShutDownEditorWithHEMExtension(m_pEditor)
        CalcSrcFeatID = False
        SrcFeatIdIsSet = False
        ToggleSrcFtrAutoStart = False
    End Sub

    Private Shared Function Items(ByVal cbo As ComboBox) As String
        Dim l As New List(Of String)
        For Each o As Object In cbo.Items
            l.Add(CStr(o))
        Next
        Return String.Join("|", l)
    End Function

    <Fact>
    Public Sub StartEditing_TheCombosFollowTheTaskAndTargetChosen()
        Assert.False(m_pTaskCmd.Enabled)
        m_pEditor.StartEditing(m_pWS)
        Assert.True(m_pTaskCmd.Enabled)
        Dim cboTask As ComboBox = TaskCombo()
        Dim cboTarget As ComboBox = TargetCombo()
        Assert.Equal(15, cboTask.Items.Count)
        Assert.Equal("HEMPointEvents", Items(cboTarget))

        ' Copy Event writes to any event layer: both, never the NHD flowlines (map order).
        SelEventComplete = True
        cboTask.SelectedItem = "Copy Event"
        Assert.False(SelEventComplete)
        Assert.Equal("HEMAreaEvents|HEMPointEvents", Items(cboTarget))

        ' An area task lists the polygon layer; choosing it sets what the area tools read.
        cboTask.SelectedItem = "Update Area Event"
        Assert.Equal("HEMAreaEvents", Items(cboTarget))
        Assert.Equal("HEMAreaEvents", cboTarget.SelectedItem)
        Assert.Equal(esriGeometryType.esriGeometryPolygon, CurrTargetShapeType)
        Assert.Equal("HEMAreaEvents", PreviousTarget)
        Assert.Equal("HEMAreaEvents", CType(m_pEditor, IEditLayers).CurrentLayer.Name)

        cboTask.SelectedItem = "Create Point Event"
        Assert.Equal("HEMPointEvents", cboTarget.SelectedItem)
        Assert.Equal(esriGeometryType.esriGeometryPoint, CurrTargetShapeType)
        Assert.Equal("HEMPointEvents", CType(m_pEditor, IEditLayers).CurrentLayer.Name)
    End Sub

    <Fact>
    Public Sub StopEditing_AfterSaveKeepsTheStartedSourceFeatureIDWithoutSaveStopsIt()
        Assert.NotNull(GetHEMTrackTable(CType(m_pWS, IFeatureWorkspace), Nothing, True))
        ToggleSrcFtrAutoStart = True
        Dim sDir As String = NewTempFolder()
        Dim sIDs As String = IO.Path.Combine(sDir, "ids.txt")
        IO.File.WriteAllText(sIDs, "NY-101" & vbLf)

        ' Start Editing runs the Source Feature ID command, which asks for the ID source.
        Using d As New DialogAnswerer()
            d.Answer(Later(Sub(f)
                               Ctl(Of TextBox)(f, "txtTextFile").Text = sIDs
                               Ctl(Of Button)(f, "cmdOK").PerformClick()
                           End Sub))
            m_pEditor.StartEditing(m_pWS)
            Assert.Equal(New String() {"HEM: Source_FeatureID Source: "}, d.Seen.ToArray())
        End Using
        Assert.True(CalcSrcFeatID)

        m_pEditor.SaveEdits()
        m_pEditor.StopEditing(True)
        Assert.True(CalcSrcFeatID)

        Using d As New DialogAnswerer()
            m_pEditor.StartEditing(m_pWS)
            m_pEditor.StopEditing(False)
            Assert.Equal(New String() {"DORDEZO: Turning off SourceFeatureID interface."}, d.Seen.ToArray())
        End Using
        Assert.False(CalcSrcFeatID)
        Assert.False(SrcFeatIdIsSet)
    End Sub

    ''' <summary>Select by Selection runs in this session: the events selected on the map become the
    ''' event the update task works on.</summary>
    <Fact>
    Public Sub SelectBySelection_TheSelectedPointEventBecomesTheEventToUpdate()
        Dim pLayer As IFeatureLayer = Nothing
        Dim pEnum As IEnumLayer = CType(m_pApp.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).FocusMap.Layers(Nothing, True)
        pEnum.Reset()
        Dim pL As ILayer = pEnum.Next()
        Do Until pL Is Nothing
            If pL.Name = "HEMPointEvents" Then pLayer = CType(pL, IFeatureLayer)
            pL = pEnum.Next()
        Loop
        Dim pFC As IFeatureClass = pLayer.FeatureClass
        Dim pPoint As IPoint = New ESRI.ArcGIS.Geometry.Point
        pPoint.PutCoords(130, 3)
        Dim pFeat As IFeature = pFC.CreateFeature()
        pFeat.Shape = pPoint
        pFeat.Value(pFC.FindField("ReachCode")) = "01020003000123"
        pFeat.Value(pFC.FindField("Measure")) = 40
        pFeat.Value(pFC.FindField("Permanent_Identifier")) = "P1"
        pFeat.Store()
        CType(pLayer, IFeatureSelection).Add(pFeat)

        Dim pCmd As New clsCmdSelectbySelection
        pCmd.OnCreate(m_pApp)
        m_pEditor.StartEditing(m_pWS)
        ' Creating tasks take no selection.
        Assert.False(pCmd.Enabled)
        TaskCombo().SelectedItem = "Update Point Event"
        Assert.True(pCmd.Enabled)
        Assert.False(SelEventComplete)

        Using d As New DialogAnswerer()
            pCmd.OnClick()
            Assert.Empty(d.Seen)
        End Using
        Assert.True(SelEventComplete)
        Assert.Equal(pFeat.OID, m_CandidateEvtSelect.Feature.OID)
        Assert.Equal("01020003000123", m_CandidateEvtSelect.Route)
    End Sub

End Class
