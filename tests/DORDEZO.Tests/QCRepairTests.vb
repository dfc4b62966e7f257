Imports System.Linq
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' Check Continuous Events from the catalog toolbar and Repair
''' Continuous Events from ArcMap's Edit Tools menu. The event geodatabase has two flowlines, R1
''' (x 0-100) and R2 (x 100-200), both measured 0 to 100, and the continuous line event class
''' HEMContEvents with events R1 0-20 and R1 40-100.
''' </summary>
Public Class QCRepairTests
    Implements IDisposable

    Private ReadOnly m_pWS As IWorkspace
    Private ReadOnly m_pFWS As IFeatureWorkspace
    Private ReadOnly m_pMainWindow As New Form
    ''' <summary>
    ''' Set only by OpenRepairForm, so Dispose stops and shuts down an editor only when a repair
    ''' test made one.
    ''' </summary>
    Private m_pEditor As ESRI.ArcGIS.Editor.Editor

    Public Sub New()
        CalcSrcFeatID = False
        m_pWS = NewWorkspace()
        m_pFWS = CType(m_pWS, IFeatureWorkspace)
        ' One spatial reference shared by the route class and the event class.
        Dim pSR As ISpatialReference = New ProjectedCoordinateSystem
        ' The route class is made by the same routine as the event class, so AddLine can set the
        ' same fields on both.
        Dim pRoutes As IFeatureClass = CreateEventObjects(NewArcMap(), m_pWS, "NHDFlowline", "LINE", False, False, pSR)
        ' Differs from the route call only in its name and the sixth argument.
        Dim pEvents As IFeatureClass = CreateEventObjects(NewArcMap(), m_pWS, "HEMContEvents", "LINE", False, True, pSR)
        ' Removing NHDFlowline's row from HEM_EVENT_TABLES keeps the route class off the list of
        ' event classes, leaving HEMContEvents as the item the tests check at index 0.
        m_pFWS.OpenTable("HEM_EVENT_TABLES").DeleteSearchedRows(New QueryFilter With {.WhereClause = "EVENT_NAME = 'NHDFlowline'"})
        For i As Integer = 0 To 1
            ' R1 runs from x 0 to 100 and R2 from x 100 to 200, each measured 0 to 100.
            AddLine(pRoutes, "R" & (i + 1), i * 100, i * 100 + 100, 0, 100)
        Next
        ' Events R1 0-20 and 40-100 leave R1 uncovered from 20 to 40, and R2 has no events at all.
        AddLine(pEvents, "R1", 0, 20, 0, 20)
        AddLine(pEvents, "R1", 40, 100, 40, 100)
        ' A reach table with one row for R1, dated like the events.
        Dim pFields As IFieldsEdit = New Fields
        pFields.AddField(MakeField("ObjectID", esriFieldType.esriFieldTypeOID, False))
        pFields.AddField(MakeField("ReachCode", esriFieldType.esriFieldTypeString, True, 14))
        pFields.AddField(MakeField("ReachSMDate", esriFieldType.esriFieldTypeDate, True))
        Dim pReachTab As ITable = m_pFWS.CreateTable("NHDReachCode_ComID", pFields, Nothing, Nothing, "")
        Dim pRow As IRow = pReachTab.CreateRow
        ' Fields are set by position: 0 is the OID, 1 is ReachCode and 2 is ReachSMDate.
        pRow.Value(1) = "R1" : pRow.Value(2) = #5/6/2012# : pRow.Store()
    End Sub

    ''' <summary>A line on y = 0 from x1 to x2 measured m1 to m2, with its ReachCode and measures.</summary>
    Private Shared Sub AddLine(ByVal pFC As IFeatureClass, ByVal sReach As String, ByVal x1 As Double, ByVal x2 As Double, ByVal m1 As Double, ByVal m2 As Double)
        ' The line and each vertex are made M-aware before the measures are set, so the measures
        ' are kept on the geometry.
        Dim pLine As New Polyline
        CType(pLine, IMAware).MAware = True
        For Each p As Double() In {New Double() {x1, m1}, New Double() {x2, m2}}
            Dim pPoint As New ESRI.ArcGIS.Geometry.Point
            pPoint.PutCoords(p(0), 0)
            CType(pPoint, IMAware).MAware = True
            pPoint.M = p(1)
            CType(pLine, IPointCollection).AddPoint(pPoint)
        Next
        Dim pFeat As IFeature = pFC.CreateFeature
        pFeat.Shape = pLine
        ' The attribute measures repeat the vertex measures. Permanent_Identifier joins the reach
        ' and its start measure (for example R1-40), and ComID is 0 on every line.
        SetValues(pFeat, "ReachCode", sReach, "ReachSMDate", #5/6/2012#, "FMeasure", m1, "TMeasure", m2, "EventType", 1,
                  "Permanent_Identifier", sReach & "-" & m1, "ComID", 0)
    End Sub

    <Fact>
    Public Sub CheckContinuous_ExportsTheRoutesToANewQCGeodatabaseAndItsReportUpToTheOleDbStep()
        ' An empty output folder, so Single can find the one report the check writes.
        Dim sOutDir As String = NewTempFolder()
        Dim pApp As New ESRI.ArcGIS.ArcCatalog.Application
        ' The command takes its input from the catalog selection, here the event geodatabase.
        CType(pApp.Selection, GxSelection).SetSelection(Nothing, New GxDatabase(m_pWS))
        Dim pCmd As New clsEventQCContinuous
        pCmd.OnCreate(pApp)
        Assert.True(pCmd.Enabled)
        ' The dialogs are answered in the order below: the event class list, the route class, then
        ' the output folder.
        Using d As New DialogAnswerer(DialogResult.OK)
            d.Answer(Function(f)
                         ' Checks the one listed event class and presses Done. The form is closed
                         ' by its Done button, so the callback returns None instead of a result.
                         Ctl(Of CheckedListBox)(f, "clstEvtFC").SetItemChecked(0, True)
                         Ctl(Of Button)(f, "cmdDone").PerformClick()
                         Return DialogResult.None
                     End Function)
            d.Answer(Function(f)
                         ' The route dialog is pointed at the event geodatabase, and NHDFlowline
                         ' is chosen from its list as the route class.
                         f.Controls.Find(ESRI.ArcGIS.CatalogUI.GxDialog.PathBoxName, True)(0).Text = m_pWS.PathName
                         Dim lst As ListBox = CType(f.Controls.Find(ESRI.ArcGIS.CatalogUI.GxDialog.ListName, True)(0), ListBox)
                         lst.SelectedItem = lst.Items.Cast(Of Object)().Single(Function(o) o.ToString() = "NHDFlowline")
                         Return DialogResult.OK
                     End Function)
            ' The folder dialog: the output folder is set on the dialog component the form belongs to.
            d.Answer(Function(f)
                         ' The folder browser's form is not the FolderBrowserDialog itself. Its
                         ' non-public instance fields are scanned, and the first
                         ' FolderBrowserDialog value among them is taken.
                         Dim pOwner As Object = f.GetType().GetFields(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                             Select(Function(fi) fi.GetValue(f)).OfType(Of FolderBrowserDialog)().First()
                         CType(pOwner, FolderBrowserDialog).SelectedPath = sOutDir
                         Return DialogResult.OK
                     End Function)
            pCmd.OnClick()
            ' Mono has no OleDb: the run ends at its first use, before the summary tables (README).
            Assert.Equal({"Select: ", "Select Route Featureclass for HEM Continuous Event QC: ", "Browse For Folder: "}, d.Seen.Take(3))
        End Using

        ' One report per run, named HEMContEvtQC_ with a suffix. The QC geodatabase has the same
        ' base name with .mdb.
        Dim sReport As String = IO.Directory.GetFiles(sOutDir, "HEMContEvtQC_*.txt").Single()
        Dim sMdb As String = IO.Path.ChangeExtension(sReport, ".mdb")
        Assert.Equal({"NHD Continuous Event QC", "Output Database: " & sOutDir & "\" & IO.Path.GetFileName(sMdb)},
                     IO.File.ReadAllLines(sReport).Where(Function(s, i) i = 0 Or i = 3))
        ' The QC output is a personal geodatabase, opened through the Access workspace factory.
        Dim pQC As IFeatureWorkspace = CType(New ESRI.ArcGIS.DataSourcesGDB.AccessWorkspaceFactory().OpenFromFile(sMdb, 0), IFeatureWorkspace)
        ' Both routes are exported as events over their whole length: F_MEAS 0, T_MEAS 100, and
        ' MDIFF 100 - 0 = 100.
        Assert.Equal("R1,0,100,100|R2,0,100,100", Rows(pQC.OpenTable("RouteAsEvt"), "ReachCode", "F_MEAS", "T_MEAS", "MDIFF"))
    End Sub

    ''' <summary>From ArcMap's menu: the workspace selected in the table of contents, and only the
    ''' routes selected on the map (R2) exported.</summary>
    <Fact>
    Public Sub CheckContinuous_FromArcMapExportsTheSelectedRoutes()
        Dim sOutDir As String = NewTempFolder()
        ' ArcMap with layers from the event geodatabase, among them NHDFlowline.
        Dim pApp As ESRI.ArcGIS.ArcMap.Application = NewArcMap(m_pWS)
        Dim pDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = CType(pApp.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)
        ' The workspace's entry in the host's table of contents.
        Using pHost As ArcMapHost.MainForm = HostWindow(pApp, m_pWS)
            ' Selecting the workspace in the host's Layers list makes it the command's input.
            Ctl(Of ListBox)(pHost, "Layers").SelectedItem = m_pWS
            pHost.Close()
        End Using
        ' Walks the focus map's layers to the NHDFlowline layer.
        Dim pLayers As IEnumLayer = pDoc.FocusMap.Layers(Nothing, False)
        Dim pRoutes As IFeatureSelection = CType(pLayers.Next, IFeatureSelection)
        Do Until CType(pRoutes, ILayer).Name = "NHDFlowline"
            pRoutes = CType(pLayers.Next, IFeatureSelection)
        Loop
        ' Only R2 is selected on the map.
        pRoutes.SelectFeatures(New QueryFilter With {.WhereClause = "ReachCode = 'R2'"}, esriSelectionResultEnum.esriSelectionResultNew, False)
        Dim pCmd As New clsEventQCContinuous
        pCmd.OnCreate(pApp)
        Assert.True(pCmd.Enabled)
        Using d As New DialogAnswerer(DialogResult.OK)
            d.Answer(Function(f)
                         Ctl(Of CheckedListBox)(f, "clstEvtFC").SetItemChecked(0, True)
                         Ctl(Of Button)(f, "cmdDone").PerformClick()
                         Return DialogResult.None
                     End Function)
            d.Answer(Function(f)
                         ' The same reflection as in the catalog test: the output folder is set on
                         ' the FolderBrowserDialog component behind the form.
                         f.GetType().GetFields(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                             Select(Function(fi) fi.GetValue(f)).OfType(Of FolderBrowserDialog)().First().SelectedPath = sOutDir
                         Return DialogResult.OK
                     End Function)
            pCmd.OnClick()
            ' The route class is the map's flowline layer: no route dialog.
            Assert.Equal({"Select: ", "Browse For Folder: "}, d.Seen.Take(2))
        End Using
        Dim sReport As String = IO.Directory.GetFiles(sOutDir, "HEMContEvtQC_*.txt").Single()
        Dim pQC As IFeatureWorkspace = CType(New ESRI.ArcGIS.DataSourcesGDB.AccessWorkspaceFactory().OpenFromFile(IO.Path.ChangeExtension(sReport, ".mdb"), 0), IFeatureWorkspace)
        ' Only the selected route appears, measured 0 to 100 with MDIFF 100.
        Assert.Equal("R2,0,100,100", Rows(pQC.OpenTable("RouteAsEvt"), "ReachCode", "F_MEAS", "T_MEAS", "MDIFF"))
    End Sub

    ''' <summary>The QC geodatabase the check leaves: HEMContEvents_err with the gap R1 (20-40), R2
    ''' without events and an error already repaired, and UniRtAsEvt.</summary>
    Private Shared Function NewQCGeodatabase() As IWorkspace
        ' Three error rows: R1's gap 20-40 and R2 with no events, both unrepaired, and an R1 gap
        ' 5-6 already marked REPAIRED 1.
        Dim pQC As IWorkspace = NewWorkspace()
        Dim pFields As IFieldsEdit = New Fields
        pFields.AddField(MakeField("ObjectID", esriFieldType.esriFieldTypeOID, False))
        For Each sName As String In {"ReachCode", "ERROR_TYPE", "COMMENTS"}
            pFields.AddField(MakeField(sName, esriFieldType.esriFieldTypeString, True, 50))
        Next
        pFields.AddField(MakeField("REPAIRED", esriFieldType.esriFieldTypeInteger, True))
        Dim pErr As ITable = CType(pQC, IFeatureWorkspace).CreateTable("HEMContEvents_err", pFields, Nothing, Nothing, "")
        For Each r As Object() In {New Object() {"R1", "GAPS", "(20-40)", 0}, New Object() {"R2", "NOEVENTS", "", 0}, New Object() {"R1", "GAPS", "(5-6)", 1}}
            Dim pRow As IRow = pErr.CreateRow
            For i As Integer = 0 To 3
                ' Value(i + 1) skips the OID at index 0.
                pRow.Value(i + 1) = r(i)
            Next
            pRow.Store()
        Next
        pFields = New Fields
        pFields.AddField(MakeField("ObjectID", esriFieldType.esriFieldTypeOID, False))
        pFields.AddField(MakeField("ReachCode", esriFieldType.esriFieldTypeString, True, 14))
        ' UniRtAsEvt gets only a ReachCode field and no rows.
        CType(pQC, IFeatureWorkspace).CreateTable("UniRtAsEvt", pFields, Nothing, Nothing, "")
        Return pQC
    End Function

    Private Shared Function GridText(ByVal f As Form) As String
        ' Cells are joined with commas and rows with "|". Convert.ToString gives "" for Nothing,
        ' so an empty comment ends a row with a comma, as in 2,R2,NOEVENTS,.
        Return String.Join("|", Ctl(Of DataGridView)(f, "dgvErrors").Rows.Cast(Of DataGridViewRow)().Select(
            Function(r) String.Join(",", r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) Convert.ToString(c.Value)))))
    End Function

    ''' <summary>ArcMap with the toolbar's task and target combos and the add-in's editor
    ''' extension, editing the event geodatabase in a metadata session (the next ComID is 1000, the
    ''' session's DuuID 7); then Repair Continuous Events from the menu, browsed to pQC.</summary>
    Private Function OpenRepairForm(ByVal pQC As IWorkspace, ByRef pApp As ESRI.ArcGIS.ArcMap.Application) As frmRepairCont
        ' Both auto-start switches are off; the metadata session is set up by hand below instead.
        ToggleSrcFtrAutoStart = False
        MetadataAutoStart = False
        pApp = NewArcMap(m_pWS)
        pApp.MainWindowHandle = m_pMainWindow.Handle.ToInt32()
        ' Looks both combo commands up on the command bars. The manual repair test later reads
        ' them through mUCEditTask and mUCEditTarget.
        For Each sProgID As String In {"DORDEZO.clsCmdEditTask", "DORDEZO.clsCmdEditTarget"}
            pApp.Document.CommandBars.Find(New ESRI.ArcGIS.esriSystem.UID With {.Value = sProgID})
        Next
        ' The editor with the add-in's extension, editing the event geodatabase.
        m_pEditor = NewEditorWithHEMExtension(pApp)
        m_pEditor.StartEditing(m_pWS)
        ' Fields 1 and 2 of the single ID row are both set to 1000. The repair test expects ComID
        ' 1000 on the new event and in its link row.
        Dim pIDs As ITable = m_pFWS.OpenTable("HEMMetadataIDs")
        Dim pIDRow As IRow = pIDs.Search(Nothing, False).NextRow
        pIDRow.Value(1) = 1000 : pIDRow.Value(2) = 1000 : pIDRow.Store()
        ' The session is set up by assigning the session globals directly: the ID table, the link
        ' table, DuuID 7 and process ID M7.
        MetaIDTab = pIDs
        Feat2MetaTab = m_pFWS.OpenTable("HEMFeatureToMetadata")
        CurrentDuuIDList = New ArrayList From {7}
        CurrentMetaProcIDList = New ArrayList From {"M7"}
        MetadataSessionON = True
        ' The command and its form work from the application they are given, whatever the module holds.
        GetHEMApp = Nothing

        Dim pCmd As New clsCmdRepairCont
        pCmd.OnCreate(pApp)
        Assert.True(pCmd.Enabled)
        pCmd.OnClick()
        ' OnClick returns with the repair form still open, so the form is found among the open
        ' forms.
        Dim f As frmRepairCont = System.Windows.Forms.Application.OpenForms.OfType(Of frmRepairCont)().Single()
        Using d As New DialogAnswerer
            d.Answer(Function(dlg)
                         ' The workspace browser is pointed at the QC geodatabase, and it is the
                         ' only dialog raised.
                         dlg.Controls.Find(ESRI.ArcGIS.CatalogUI.GxDialog.PathBoxName, True)(0).Text = pQC.PathName
                         Return DialogResult.OK
                     End Function)
            Ctl(Of Button)(f, "cmdSelErrWS").PerformClick()
            Assert.Single(d.Seen)
        End Using
        ' The event table offered is HEMContEvents, the error table's name without _err.
        Assert.Equal("HEMContEvents", Ctl(Of ComboBox)(f, "cmbEvtTabs").SelectedItem)
        ' Only unrepaired errors are listed, so row 3 (REPAIRED 1) is left out. Each grid row
        ' starts with its OID.
        Assert.Equal("1,R1,GAPS,(20-40)|2,R2,NOEVENTS,", GridText(f))
        Return f
    End Function

    ''' <summary>Selects a row of the error grid as a click does.</summary>
    Private Shared Sub SelectError(ByVal f As Form, ByVal iRow As Integer)
        Dim pGrid As DataGridView = Ctl(Of DataGridView)(f, "dgvErrors")
        ' Cleared first so that only the chosen row is selected.
        pGrid.ClearSelection()
        pGrid.Rows(iRow).Selected = True
    End Sub

    <Fact>
    Public Sub RepairContinuous_ListsOutlinesAndFillsTheGapMarkingTheErrorRepaired()
        Dim pQC As IWorkspace = NewQCGeodatabase()
        Dim pApp As ESRI.ArcGIS.ArcMap.Application = Nothing
        Dim f As frmRepairCont = OpenRepairForm(pQC, pApp)
        Using d As New DialogAnswerer
            ' Outline: the gap's part of R1 (x 20-40) is drawn as a graphic, buffered by 3.6 points
            ' (3.6 map units on the stand-in's 1:1 display).
            SelectError(f, 0)
            Ctl(Of Button)(f, "cmdDrawOverlaps").PerformClick()
            Dim pGraphics As IGraphicsContainer = CType(CType(pApp.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).FocusMap, IGraphicsContainer)
            ' Reset before Next so that the first graphic is read.
            pGraphics.Reset()
            ' The gap spans x 20 to 40, so the buffered envelope runs from 20 - 3.6 = 16.4 to 40 +
            ' 3.6 = 43.6.
            Dim pEnv As IEnvelope = pGraphics.Next.Geometry.Envelope
            Assert.Equal(16.4, pEnv.XMin, 6)
            Assert.Equal(43.6, pEnv.XMax, 6)

            ' Auto repair: a new event on R1 from 20 to 40, and the error marked repaired.
            Ctl(Of Button)(f, "cmdRepGaps").PerformClick()
            ' The repair raises no message box.
            Assert.Empty(d.Seen)
        End Using
        ' The repaired error leaves the grid.
        Assert.Equal("2,R2,NOEVENTS,", GridText(f))
        Dim pErr As ITable = CType(pQC, IFeatureWorkspace).OpenTable("HEMContEvents_err")
        ' Error 1 is now marked repaired; 2 stays open, and 3 was already repaired.
        Assert.Equal("1,1|2,0|3,1", Rows(pErr, "ObjectID", "REPAIRED"))
        Dim pEvents As ITable = m_pFWS.OpenTable("HEMContEvents")
        ' Three events now: the two from the constructor and the new one last.
        Dim sRows() As String = Rows(pEvents, "ReachCode", "FMeasure", "TMeasure", "ReachSMDate", "ComID", "Permanent_Identifier").Split("|"c)
        Assert.Equal(3, sRows.Length)
        ' The new identifier is generated, so it is read back from the row and checked by pattern.
        Dim sPermID As String = sRows(2).Split(","c).Last()
        ' The new event spans the gap, R1 20 to 40, with the reach date and ComID 1000.
        Assert.Equal("R1,20,40," & #5/6/2012#.ToString() & ",1000," & sPermID, sRows(2))
        ' A brace-wrapped GUID in upper case.
        Assert.Matches("^\{[0-9A-F-]{36}\}$", sPermID)
        ' The link row ties ComID 1000 to the session's DuuID 7 and process ID M7.
        Assert.Equal("1000,7,M7," & sPermID, Rows(Feat2MetaTab, "ComID", "DuuID", "Meta_ProcessID", "Permanent_Identifier"))
    End Sub

    <Fact>
    Public Sub RepairContinuous_ManualRepairSetsTheTaskTargetAndSketchTool()
        Dim pApp As ESRI.ArcGIS.ArcMap.Application = Nothing
        Dim f As frmRepairCont = OpenRepairForm(NewQCGeodatabase(), pApp)
        ' Row 1 is R2's missing-events error.
        SelectError(f, 1)
        Using d As New DialogAnswerer
            Ctl(Of Button)(f, "cmdManualFix").PerformClick()
            Assert.Empty(d.Seen)
        End Using
        ' Manual repair sets the task to Create Line Event, the target to HEMContEvents and the
        ' current tool to the HEM sketcher.
        Assert.Equal("Create Line Event", CType(mUCEditTask.Controls("cboEditTask"), ComboBox).SelectedItem)
        Assert.Equal("HEMContEvents", CType(mUCEditTarget.Controls("cboEditTarget"), ComboBox).SelectedItem)
        Assert.IsType(Of clsToolHEMSketcher10)(CType(pApp.CurrentTool, ESRI.ArcGIS.Framework.ICommandItem).Command)
    End Sub


    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In System.Windows.Forms.Application.OpenForms.Cast(Of Form)().ToList()
            ' The hidden main window is skipped here and disposed after the editor shuts down.
            If f IsNot m_pMainWindow Then f.Close() : f.Dispose()
        Next
        ' The metadata session was set up by the test, not started by its command: nothing to stop.
        MetadataSessionON = False
        ' Editing is stopped without saving, then the editor is shut down.
        If m_pEditor IsNot Nothing Then
            If m_pEditor.EditState <> ESRI.ArcGIS.Editor.esriEditState.esriStateNotEditing Then m_pEditor.StopEditing(False)
            m_pEditor.Shutdown()
        End If
        ' Removes the edit events registered under EditEventsRegistryKey.
        clsEditEvents.Unreg(EditEventsRegistryKey)
        ' The combo controls are disposed and their globals cleared, so nothing from this test's
        ' ArcMap remains in them.
        For Each uc As UserControl In {mUCEditTask, mUCEditTarget}
            If uc IsNot Nothing Then uc.Dispose()
        Next
        mUCEditTask = Nothing
        mUCEditTarget = Nothing
        m_pMainWindow.Dispose()
        ' The session globals go back to empty. The ID lists get new ArrayLists because
        ' OpenRepairForm replaced the originals.
        EditWorkspace = Nothing
        MetadataSessionON = False
        Feat2MetaTab = Nothing
        MetaIDTab = Nothing
        CurrentDuuIDList = New ArrayList
        CurrentMetaProcIDList = New ArrayList
    End Sub

End Class
