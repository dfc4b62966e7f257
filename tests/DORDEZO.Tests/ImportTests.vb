Imports System.Windows.Forms
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.SystemUI

''' <summary>
''' The import commands as the host starts them, in an edit session on a workspace with
''' event classes made by CreateEventObjects (HEMPointEvents, HEMLineEvents, HEMAreaEvents,
''' NHDWaterbody, NHDFlowline). The flowlines run west to east along y = 0, 100 long each, measured
''' 100 at the from end: R1 x 0-100, R2 x 100-200, R3 x 200-300; NHDReachCode_ComID dates them
''' 2020-03-01..03. The waterbody W1 is the square x 0-50, y 10-60.
''' </summary>
Public Class ImportTests
    Implements IDisposable

    Private ReadOnly m_pWS As IWorkspace
    Private ReadOnly m_pApp As ESRI.ArcGIS.ArcMap.Application
    Private ReadOnly m_pEditor As Editor

    Public Sub New()
        ToggleSrcFtrAutoStart = False
        MetadataAutoStart = False
        ImportQCIsOn = False
        CalcSrcFeatID = False
        SrcFeatIdIsSet = False
        ValidateAreaEvents = False
        SuppressOutputReports = False
        UpdateWholeReachFeature = False
        MetaIDTab = Nothing
        PreviousTarget = ""
        mUCEditTask = New ucEditTask
        mUCEditTarget = New ucEditTarget
        m_pWS = NewWorkspace()
        CreateEventClasses(m_pWS, "HEMPointEvents:POINT", "HEMLineEvents:LINE", "HEMAreaEvents:AREA", "NHDWaterbody:AREA")
        Dim pFWS As IFeatureWorkspace = CType(m_pWS, IFeatureWorkspace)
        Dim pFlow As IFeatureClass = pFWS.CreateFeatureClass("NHDFlowline", NewFields(esriGeometryType.esriGeometryPolyline, "ReachCode:S", "Permanent_Identifier:S", "Resolution:I"), Nothing, Nothing, esriFeatureType.esriFTSimple, "Shape", "")
        Dim pDates As ITable = pFWS.CreateTable("NHDReachCode_ComID", NewFields(Nothing, "ReachCode:S", "ReachSMDate:D"), Nothing, Nothing, "")
        For i As Integer = 0 To 2
            AddFeature(pFlow, Line(i * 100, 0, 100, i * 100 + 100, 0, 0), "ReachCode", "R" & (i + 1), "Permanent_Identifier", "P" & (i + 1), "Resolution", 2)
            Dim pRow As IRow = pDates.CreateRow()
            pRow.Value(pDates.FindField("ReachCode")) = "R" & (i + 1)
            pRow.Value(pDates.FindField("ReachSMDate")) = New Date(2020, 3, i + 1)
            pRow.Store()
        Next
        AddFeature(pFWS.OpenFeatureClass("NHDWaterbody"), Square(0, 10, 50), "ReachCode", "W1", "Permanent_Identifier", "PW1")
        m_pApp = NewArcMap(m_pWS)
        m_pEditor = NewEditorWithHEMExtension(m_pApp)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ShutDownEditorWithHEMExtension(m_pEditor)
        MetaIDTab = Nothing
        ImportQCIsOn = False
    End Sub

#Region "Data builders"
    ''' <summary>OBJECTID, an optional shape field, then "Name:T" fields (T: S string 20, D date,
    ''' F double, I integer).</summary>
    Private Shared Function NewFields(ByVal eShape As Object, ByVal ParamArray sFields() As String) As IFields
        Dim pFields As IFieldsEdit = New Fields
        pFields.AddField(MakeField("OBJECTID", esriFieldType.esriFieldTypeOID, False))
        If eShape IsNot Nothing Then
            Dim pShape As IFieldEdit = New Field
            pShape.Name = "Shape"
            pShape.Type = esriFieldType.esriFieldTypeGeometry
            Dim pDef As IGeometryDefEdit = New GeometryDef
            pDef.GeometryType = CType(eShape, esriGeometryType)
            pShape.GeometryDef = pDef
            pFields.AddField(pShape)
        End If
        For Each s As String In sFields
            Dim a() As String = s.Split(":"c)
            Select Case a(1)
                Case "S" : pFields.AddField(MakeField(a(0), esriFieldType.esriFieldTypeString, True, 20))
                Case "D" : pFields.AddField(MakeField(a(0), esriFieldType.esriFieldTypeDate, True))
                Case "F" : pFields.AddField(MakeField(a(0), esriFieldType.esriFieldTypeDouble, True))
                Case "I" : pFields.AddField(MakeField(a(0), esriFieldType.esriFieldTypeInteger, True))
            End Select
        Next
        Return pFields
    End Function

    ''' <summary>A feature class of the test workspace, added to the map as a layer of that name.</summary>
    Private Function SourceLayer(ByVal sName As String, ByVal eShape As esriGeometryType, ByVal ParamArray sFields() As String) As IFeatureLayer
        Dim pFC As IFeatureClass = CType(m_pWS, IFeatureWorkspace).CreateFeatureClass(sName, NewFields(eShape, sFields), Nothing, Nothing, esriFeatureType.esriFTSimple, "Shape", "")
        Dim pLayer As New FeatureLayer
        pLayer.FeatureClass = pFC
        pLayer.Name = sName
        CType(m_pApp.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).FocusMap.AddLayer(pLayer)
        Return pLayer
    End Function

    ''' <summary>Stores a feature with the shape and the name/value pairs given.</summary>
    Private Shared Function AddFeature(ByVal pFC As IFeatureClass, ByVal pShape As IGeometry, ByVal ParamArray vals() As Object) As IFeature
        Dim f As IFeature = pFC.CreateFeature()
        f.Shape = pShape
        SetValues(f, vals)
        Return f
    End Function

    ''' <summary>Rows of the class as "field=value,..." per feature, in OID order.</summary>
    Private Shared Function Rows(ByVal pFC As IFeatureClass, ByVal ParamArray sFields() As String) As String
        Dim l As New List(Of String)
        Dim pCur As IFeatureCursor = pFC.Search(Nothing, False)
        Dim f As IFeature = pCur.NextFeature()
        Do Until f Is Nothing
            Dim v As New List(Of String)
            For Each s As String In sFields
                Dim o As Object = f.Value(pFC.FindField(s))
                If TypeOf o Is Date Then o = CDate(o).ToString("yyyy-MM-dd")
                If TypeOf o Is Double Then o = Math.Round(CDbl(o), 4)
                v.Add(CStr(If(IsDBNull(o), "null", o)))
            Next
            l.Add(String.Join(",", v))
            f = pCur.NextFeature()
        Loop
        Return String.Join(";", l)
    End Function
#End Region

    ''' <summary>Starts editing with the task and target chosen on the HEM toolbar.</summary>
    Private Sub StartEditing(ByVal sTask As String, ByVal sTarget As String)
        If m_pEditor.EditState <> esriEditState.esriStateEditing Then m_pEditor.StartEditing(m_pWS)
        TaskCombo().SelectedItem = sTask
        TargetCombo().SelectedItem = sTarget
    End Sub

    Private Sub SelectLayer(ByVal pLayer As ILayer)
        CType(m_pApp.Document, ESRI.ArcGIS.ArcMapUI.MxDocument).SelectedLayer = pLayer
    End Sub

    ''' <summary>Picks the link fields in frmLinkFields and presses OK.</summary>
    Private Shared Function LinkFields(ByVal sFrom As String, ByVal sTo As String) As Func(Of Form, DialogResult)
        Return Later(Sub(f)
                         Ctl(Of ComboBox)(f, "cmbFromField").SelectedItem = sFrom
                         Ctl(Of ComboBox)(f, "cmbToField").SelectedItem = sTo
                         Ctl(Of Button)(f, "cmdOK").PerformClick()
                     End Sub)
    End Function

    ''' <summary>
    ''' The three import commands are registered in MxCommands and reached from the host's
    ''' command list; each imports the source layer's features (all, when none is selected) at the
    ''' ReachCode and measures they carry, with the link field chosen copied.
    ''' </summary>
    <Fact>
    Public Sub ImportPointsLinesAreas_FeaturesBecomeEventsAtTheirReachAndMeasures()
        For Each t As Type In New Type() {GetType(clsImportPoints), GetType(clsImportLines), GetType(clsImportAreas)}
            For Each m As Reflection.MethodInfo In t.GetMethods(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static)
                If m.IsDefined(GetType(Runtime.InteropServices.ComRegisterFunctionAttribute), False) Then m.Invoke(Nothing, New Object() {t})
            Next
            Assert.Contains(t, ESRI.ArcGIS.ADF.CATIDs.ComponentCategories.RegisteredTypes("MxCommands"))
        Next
        Dim pPts As IFeatureLayer = SourceLayer("SrcPoints", esriGeometryType.esriGeometryPoint, "REACHCODE:S", "MEASURE:F", "Source_FeatureID:S")
        AddFeature(pPts.FeatureClass, Pt(999, 999), "REACHCODE", "R2", "MEASURE", 40.0, "Source_FeatureID", "S-1")
        AddFeature(pPts.FeatureClass, Pt(999, 999), "REACHCODE", "R1", "MEASURE", 75.0, "Source_FeatureID", "S-2")
        Dim pLines As IFeatureLayer = SourceLayer("SrcLines", esriGeometryType.esriGeometryPolyline, "ReachCode:S", "FMeasure:F", "TMeasure:F", "SITE_ID:S")
        AddFeature(pLines.FeatureClass, Line(0, 5, Double.NaN, 9, 5, Double.NaN), "ReachCode", "R2", "FMeasure", 20.0, "TMeasure", 60.0, "SITE_ID", "L-1")
        AddFeature(pLines.FeatureClass, Line(0, 5, Double.NaN, 9, 5, Double.NaN), "ReachCode", "R3", "FMeasure", 0.0, "TMeasure", 50.0, "SITE_ID", "L-2")
        ' A line without a shape is passed over.
        AddFeature(pLines.FeatureClass, Nothing, "ReachCode", "R1", "FMeasure", 0.0, "TMeasure", 10.0, "SITE_ID", "L-3")
        Dim pAreas As IFeatureLayer = SourceLayer("SrcAreas", esriGeometryType.esriGeometryPolygon, "ReachCode:S", "SITE_ID:S")
        AddFeature(pAreas.FeatureClass, Square(10, 20, 20), "ReachCode", "W1", "SITE_ID", "A-1")

        Using d As New DialogAnswerer()
            StartEditing("Create Point Event", "HEMPointEvents")
            SelectLayer(pPts)
            d.Answer(DialogResult.Yes)
            ' Enabled in an edit session only, as the host shows it in Commands.
            Assert.True(CommandItem(m_pApp, "DORDEZO.clsImportPoints").Command.Enabled)
            CommandItem(m_pApp, "DORDEZO.clsImportPoints").Command.OnClick()
            StartEditing("Create Line Event", "HEMLineEvents")
            SelectLayer(pLines)
            d.Answer(DialogResult.Yes)
            d.Answer(LinkFields("SITE_ID", "Source_FeatureID"))
            CommandItem(m_pApp, "DORDEZO.clsImportLines").Command.OnClick()
            StartEditing("Create Area Event - Partial Waterbody", "HEMAreaEvents")
            SelectLayer(pAreas)
            d.Answer(DialogResult.Yes)
            d.Answer(LinkFields("SITE_ID", "Source_FeatureID"))
            CommandItem(m_pApp, "DORDEZO.clsImportAreas").Command.OnClick()
            Assert.Equal(New String() {"HEM: Import Points: No selected features for layer: SrcPoints. Do you want to import all points from this layer?",
                                       "HEM: Import Points: ",
                                       "HEM: Import Lines: No selected features for layer: SrcLines. Do you want to import all lines from this layer?",
                                       "Transfer IDs: Select Link Fields: ", "HEM: Import Lines: ",
                                       "HEM: Import Areas: No selected features for layer: SrcAreas. Do you want to import all polygons from this layer?",
                                       "Transfer IDs: Select Link Fields: ", "HEM: Import Areas: "}, d.Seen.ToArray())
        End Using
        ' Measure 40 on R2 is 60 past its from end at x 100; 75 on R1 is 25 past x 0.
        Dim pFWS As IFeatureWorkspace = CType(m_pWS, IFeatureWorkspace)
        Dim pPtEvents As IFeatureClass = pFWS.OpenFeatureClass("HEMPointEvents")
        Assert.Equal("R2,40,S-1;R1,75,S-2", Rows(pPtEvents, "ReachCode", "Measure", "Source_FeatureID"))
        Assert.Equal(160.0, CType(pPtEvents.GetFeature(1).Shape, IPoint).X, 6)
        Dim pLnEvents As IFeatureClass = pFWS.OpenFeatureClass("HEMLineEvents")
        Assert.Equal("R2,20,60,L-1,2020-03-02;R3,0,50,L-2,2020-03-03", Rows(pLnEvents, "ReachCode", "FMeasure", "TMeasure", "Source_FeatureID", "ReachSMDate"))
        Assert.Equal(40.0, CType(pLnEvents.GetFeature(1).Shape, IPolyline).Length, 6)
        Assert.Equal("W1,A-1", Rows(pFWS.OpenFeatureClass("HEMAreaEvents"), "ReachCode", "Source_FeatureID"))
    End Sub

    ''' <summary>
    ''' The import commands' rules: with no target chosen nothing is imported; a source without ReachCode and
    ''' measures is located on the flowline network (Utility Network Analyst flags), a cancelled
    ''' link-field dialog imports without linking, and a point far from every flowline is reported
    ''' as failed.
    ''' </summary>
    <Fact>
    Public Sub ImportPoints_WithoutMeasuresLocatesOnTheNetworkAndReportsThoseFarFromIt()
        Dim pNA As New ESRI.ArcGIS.EditorExt.UtilityNetworkAnalysisExt(m_pApp)
        Dim pPts As IFeatureLayer = SourceLayer("SrcPoints", esriGeometryType.esriGeometryPoint, "SITE_ID:S")
        AddFeature(pPts.FeatureClass, Pt(130, 2), "SITE_ID", "S-1")
        AddFeature(pPts.FeatureClass, Pt(150, 80), "SITE_ID", "S-2")
        Dim pEvents As IFeatureClass = CType(m_pWS, IFeatureWorkspace).OpenFeatureClass("HEMPointEvents")
        Dim sReport As String = ""
        Using d As New DialogAnswerer()
            StartEditing("Create Point Event", "HEMPointEvents")
            SelectLayer(pPts)
            TargetCombo().SelectedIndex = -1
            d.Answer(DialogResult.Yes)
            CommandItem(m_pApp, "DORDEZO.clsImportPoints").Command.OnClick()
            Assert.Equal("HEM Error: No target event featureclass found in map document.", d.Seen(1))
            Assert.Equal(0, pEvents.FeatureCount(Nothing))

            StartEditing("Create Point Event", "HEMPointEvents")
            d.Answer(DialogResult.Yes)
            d.Answer(Later(Sub(f) Ctl(Of Button)(f, "cmdCancel").PerformClick()))
            d.Answer(Function(f)
                         sReport = Ctl(Of Control)(f, "txtTextReport").Text
                         Return DialogResult.OK
                     End Function)
            CommandItem(m_pApp, "DORDEZO.clsImportPoints").Command.OnClick()
            Assert.Equal(5, d.Seen.Count)
        End Using
        Assert.Contains("Successfully imported: 1" & vbCr & vbCr & "Failed to import: 1" & vbCr & "From OID: 2", sReport)
        ' (130, 2) is 30 along R2 from x 100: measure 70; no link field was copied.
        Assert.Equal("R2,70,null", Rows(pEvents, "ReachCode", "Measure", "Source_FeatureID"))
    End Sub

    ''' <summary>Each selected flowline's reach becomes one line event over the whole reach.</summary>
    <Fact>
    Public Sub ImportSelectedFlowlines_EachSelectedReachBecomesALineEvent()
        Dim pFlow As IFeatureLayer = LayerNamed(m_pApp, "NHDFlowline")
        CType(pFlow, IFeatureSelection).Add(pFlow.FeatureClass.GetFeature(1))
        CType(pFlow, IFeatureSelection).Add(pFlow.FeatureClass.GetFeature(3))
        Dim sReport As String = ""
        Using d As New DialogAnswerer()
            StartEditing("Create Line Event", "HEMLineEvents")
            d.Answer(Function(f)
                         sReport = Ctl(Of Control)(f, "txtTextReport").Text
                         Return DialogResult.OK
                     End Function)
            CommandItem(m_pApp, "DORDEZO.clsCmdImportSelFlowlines").Command.OnClick()
            Assert.Equal(1, d.Seen.Count)
        End Using
        Assert.Contains("Successfully Imported Flowlines:  2" & vbCr & "Failed to Import Flowlines:  0", sReport)
        Dim pEvents As IFeatureClass = CType(m_pWS, IFeatureWorkspace).OpenFeatureClass("HEMLineEvents")
        Assert.Equal("R1,0,100,2020-03-01;R3,0,100,2020-03-03", Rows(pEvents, "ReachCode", "FMeasure", "TMeasure", "ReachSMDate"))
        Assert.Equal(100.0, CType(pEvents.GetFeature(1).Shape, IPolyline).Length, 6)

        ' With Update Whole Reach the candidate event takes the selected reach in place.
        UpdateWholeReachFeature = True
        m_CandidateEvtSelect = New clsCandidate With {.Feature = pEvents.GetFeature(1)}
        CType(pFlow, IFeatureSelection).Clear()
        CType(pFlow, IFeatureSelection).Add(pFlow.FeatureClass.GetFeature(2))
        Using d As New DialogAnswerer(DialogResult.OK)
            CommandItem(m_pApp, "DORDEZO.clsCmdImportSelFlowlines").Command.OnClick()
            Assert.StartsWith("HEM: Import Flowlines Report", d.Seen.Single())
        End Using
        m_CandidateEvtSelect = Nothing
        Assert.Equal("R2,0,100,2020-03-02;R3,0,100,2020-03-03", Rows(pEvents, "ReachCode", "FMeasure", "TMeasure", "ReachSMDate"))
    End Sub

    ''' <summary>The open form of the type (the commands show their forms modeless).</summary>
    Private Shared Function OpenForm(Of T As Form)() As T
        For Each f As Form In System.Windows.Forms.Application.OpenForms
            If TypeOf f Is T Then Return CType(f, T)
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Import to Events writes the source points, located on the flowlines, to a QC
    ''' featureclass in a QC geodatabase; Import QA/QC approves the one within the distance threshold,
    ''' lists the other for review, and applies the approved one to the target with its link value.
    ''' </summary>
    <Fact>
    Public Sub ImportToEventsThenQAQC_TheEventWithinTheThresholdsIsApplied()
        Dim pPts As IFeatureLayer = SourceLayer("SrcPoints", esriGeometryType.esriGeometryPoint, "SITE_ID:S")
        AddFeature(pPts.FeatureClass, Pt(130, 0.5), "SITE_ID", "S-1")
        AddFeature(pPts.FeatureClass, Pt(160, 2), "SITE_ID", "S-2")
        AddFeature(pPts.FeatureClass, Pt(150, 5000), "SITE_ID", "S-3")
        ' The target's Offset does not allow nulls, as before Update to GUID.
        Dim pTarget As IFeatureClass = CType(m_pWS, IFeatureWorkspace).OpenFeatureClass("HEMPointEvents")
        Dim pOffset As IFieldEdit = CType(NewField("Offset", esriFieldType.esriFieldTypeDouble), IFieldEdit)
        pOffset.IsNullable = False
        pTarget.DeleteField(pTarget.Fields.Field(pTarget.FindField("Offset")))
        pTarget.AddField(CType(pOffset, IField))
        Dim pQCWS As IWorkspace = NewWorkspace()
        Dim sReport As String = ""
        StartEditing("Create Point Event", "HEMPointEvents")
        Using d As New DialogAnswerer()
            CommandItem(m_pApp, "DORDEZO.clsImportToEvents").Command.OnClick()
            Dim frmIE As frmImportToEvents = OpenForm(Of frmImportToEvents)()
            Ctl(Of ComboBox)(frmIE, "cboSrcLayer").SelectedItem = "SrcPoints"
            Ctl(Of ComboBox)(frmIE, "cboLinkField").SelectedItem = "SITE_ID"
            d.Answer(Function(f)
                         Ctl(Of TextBox)(f, "txtPath").Text = pQCWS.PathName
                         Return DialogResult.OK
                     End Function)
            Ctl(Of Button)(frmIE, "cmdQCWS").PerformClick()
            Assert.Equal("HEMPointEvents_QC", Ctl(Of TextBox)(frmIE, "txtQCName").Text)
            d.Answer(Function(f)
                         sReport = Ctl(Of Control)(f, "txtTextReport").Text
                         Return DialogResult.OK
                     End Function)
            Ctl(Of Button)(frmIE, "cmdImport").PerformClick()
            Ctl(Of Button)(frmIE, "cmdClose").PerformClick()
            Assert.Equal(2, d.Seen.Count)
        End Using
        Assert.Contains("Successfully imported: 2" & vbCr & vbCr & "Failed to import: 1", sReport)
        Dim pQCFC As IFeatureClass = CType(pQCWS, IFeatureWorkspace).OpenFeatureClass("HEMPointEvents_QC")
        ' The feature far from the flowlines is stored failed, with an empty reach code.
        Assert.Equal("R2,70,0.5,1,0,S-1;R2,40,2,1,0,S-2;,null,null,0,0,S-3", Rows(pQCFC, "ReachCode", "Measure", "HEMMaxDist", "HEMImpSucc", "HEMImpApproved", "SITE_ID"))
        Assert.Equal("SITE_ID", pQCFC.Fields.Field(pQCFC.Fields.FindFieldByAliasName("HEMLinkField")).Name)

        m_pEditor.StopEditing(False)
        Dim frmQC As frmImportToEventsQC
        Using d As New DialogAnswerer()
            CommandItem(m_pApp, "DORDEZO.clsImportToEventsQC").Command.OnClick()
            frmQC = OpenForm(Of frmImportToEventsQC)()
            d.Answer(Later(Sub(f)
                               Ctl(Of TextBox)(f, "txtPath").Text = pQCWS.PathName
                               Ctl(Of ListBox)(f, "lstDatasets").SelectedIndex = 0
                               f.DialogResult = DialogResult.OK
                           End Sub))
            Ctl(Of Button)(frmQC, "cmdQCDB").PerformClick()
            Ctl(Of TextBox)(frmQC, "txtDistance").Text = "1"
            ' The QC class is edited in its own session, which the form starts.
            d.Answer(DialogResult.Yes)
            d.Answer(DialogResult.OK)
            Ctl(Of Button)(frmQC, "cmdNext").PerformClick()
            Assert.Same(pQCWS, m_pEditor.EditWorkspace)
            Assert.Equal("R2,40,2,1,0,S-2", Rows(pQCFC, "ReachCode", "Measure", "HEMMaxDist", "HEMImpSucc", "HEMImpApproved", "SITE_ID").Split(";"c)(1))
            ' S-2 is beyond the distance; the failed S-3 is listed with its empty reach code.
            Dim dgv As DataGridView = Ctl(Of DataGridView)(frmQC, "dgvReview")
            Assert.Equal(2, dgv.RowCount)
            Assert.Equal(",0", dgv.Rows(1).Cells(1).Value & "," & dgv.Rows(1).Cells(2).Value)
            Assert.Equal("Approved: 1   Unapproved: 2", Ctl(Of Label)(frmQC, "lblApproved").Text)
            d.Answer(DialogResult.Yes)
            Ctl(Of Button)(frmQC, "cmdNext2").PerformClick()
            Assert.Equal(esriEditState.esriStateNotEditing, m_pEditor.EditState)
            Assert.Equal(4, d.Seen.Count)
        End Using

        ' Applied in a session on the target, linking SITE_ID to Source_FeatureID, with its offset.
        SetValues(pQCFC.GetFeature(1), "Offset", 2.5)
        StartEditing("Create Point Event", "HEMPointEvents")
        Using d As New DialogAnswerer()
            d.Answer(Later(Sub(f)
                               Ctl(Of ComboBox)(f, "cmbLinkField").SelectedItem = "Source_FeatureID"
                               Ctl(Of Button)(f, "cmdSelect").PerformClick()
                           End Sub))
            d.Answer(Function(f)
                         sReport = Ctl(Of Control)(f, "txtTextReport").Text
                         Return DialogResult.OK
                     End Function)
            Ctl(Of Button)(frmQC, "cmdApply").PerformClick()
            Ctl(Of Button)(frmQC, "cmdClose").PerformClick()
            Assert.Equal(2, d.Seen.Count)
        End Using
        Assert.Contains("Approved Records: 1" & vbNewLine & "        Successfully applied: 1", sReport)
        Assert.Equal("R2,70,S-1,2.5", Rows(pTarget, "ReachCode", "Measure", "Source_FeatureID", "Offset"))
    End Sub

End Class
