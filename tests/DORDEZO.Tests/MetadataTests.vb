Imports System.Linq
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' The Metadata menu's command (clsMetadataCmds subtypes 1-4) and its forms: a
''' workspace with the tables the add-in makes (GetHEMTrackTable), one metadata record (DuuID -5,
''' "{META-1}") with one citation, one point event class (CreateEventObjects) with one event, an
''' ArcMap with its layer and an editor editing the workspace.
''' </summary>
Public Class MetadataTests
    Implements IDisposable

    Private ReadOnly m_pWS As IWorkspace
    Private ReadOnly m_pFWS As IFeatureWorkspace
    Private ReadOnly m_pLayer As FeatureLayer
    Private ReadOnly m_pEvent As IFeature
    ''' <summary>
    ''' OID of the constructor's metadata record, compared with MetadataSessRow once a record is
    ''' chosen.
    ''' </summary>
    Private ReadOnly m_lMetaOID As Integer
    ''' <summary>
    ''' Five slots so that each index equals the subtype given to SetSubType; slot 0 is never
    ''' filled.
    ''' </summary>
    Private ReadOnly m_pCmds(4) As clsMetadataCmds
    ''' <summary>
    ''' Never shown. The constructor gives its window handle to the application as the main window.
    ''' </summary>
    Private ReadOnly m_pMainWindow As New Form

    Public Sub New()
        ' The session globals are module-level and outlive each test instance, so every test
        ' starts here with no open tables, empty ID lists and no session running.
        MetaIDTab = Nothing
        MetadataTab = Nothing
        Feat2MetaTab = Nothing
        SrcCiteTab = Nothing
        CurrentDuuIDList.Clear()
        CurrentMetaProcIDList.Clear()
        MetadataSessRow = Nothing
        MetadataSessionON = False
        MetadataUseDefaultContInfo = False
        MetadataReqFields = "Contact Fields Required"

        m_pWS = NewWorkspace()
        m_pFWS = CType(m_pWS, IFeatureWorkspace)
        Dim pApp As ESRI.ArcGIS.ArcMap.Application = NewArcMap()
        ' The forms are shown owned by the application's main window (Mono needs a real one).
        pApp.MainWindowHandle = m_pMainWindow.Handle.ToInt32()
        ' Module routines reach the application through this global.
        GetHEMApp = pApp
        ' The call creates the add-in's tables in the new workspace. From here on, HEMMetadata,
        ' HEMSourceCitation, HEMMetadataIDs and HEMFeatureToMetadata are opened by name.
        Assert.NotNull(GetHEMTrackTable(m_pFWS, Nothing, True))
        ' The point event class on which the layer and the event feature below are built.
        Dim pFC As IFeatureClass = CreateEventObjects(pApp, m_pWS, "HEMPointEvents", "POINT", False, False, New ProjectedCoordinateSystem)
        Assert.NotNull(pFC)

        ' One metadata record with DuuID -5 and process ID {META-1}. It is the single row the
        ' session form lists and the row the edit test rewrites.
        Dim pMeta As IRow = m_pFWS.OpenTable("HEMMetadata").CreateRow
        SetValues(pMeta, "DuuID", -5, "Meta_ProcessID", "{META-1}", "ProcessDescription", "Digitized from quads", "ProcessDate", #1/2/2020#)
        m_lMetaOID = pMeta.OID
        ' The citation belongs to that record by sharing its DuuID and Meta_ProcessID.
        SetValues(m_pFWS.OpenTable("HEMSourceCitation").CreateRow, "DuuID", -5, "Meta_ProcessID", "{META-1}", "Title", "USGS 1:24k quadrangles")

        m_pEvent = pFC.CreateFeature
        Dim pPoint As IPoint = New ESRI.ArcGIS.Geometry.Point
        pPoint.PutCoords(10, 20)
        m_pEvent.Shape = pPoint
        ' ComID starts at 0 so the assign test can see it replaced by -200. {P1} is the identifier
        ' that the link row and the display report carry.
        SetValues(m_pEvent, "ComID", 0, "Permanent_Identifier", "{P1}", "ReachCode", "01010001000001", "ReachSMDate", #1/1/2019#,
                  "Measure", 50.0, "EventType", 1)

        ' Commands 3 and 4 are given the event through this layer's selection, which is why the
        ' layer is added to the focus map.
        m_pLayer = New FeatureLayer
        m_pLayer.FeatureClass = pFC
        m_pLayer.Name = "HEMPointEvents"
        CType(pApp.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).FocusMap.AddLayer(m_pLayer)
        ' Editing is started on the event workspace, which EditWorkspace also names. The assign
        ' test checks that no edit operation is left open in this workspace.
        Dim pEditor As New ESRI.ArcGIS.Editor.Editor(pApp)
        pEditor.StartEditing(m_pWS)
        EditWorkspace = m_pWS

        ' Each command gets its subtype before OnCreate. As the tests use them, subtype 1 starts
        ' and stops the session, 2 reopens the session form, 3 assigns the session record to
        ' selected events and 4 reports their metadata.
        For i As Integer = 1 To 4
            m_pCmds(i) = New clsMetadataCmds
            m_pCmds(i).SetSubType(i)
            m_pCmds(i).OnCreate(pApp)
        Next
    End Sub

    ''' <summary>
    ''' Uses a non-recycling cursor (False) because the rows are kept after the cursor moves on; a
    ''' recycling cursor would hand back one reused row object. Rows come in cursor order, and the
    ''' tests take Last() as the row just written.
    ''' </summary>
    Private Function Rows(ByVal sTable As String) As List(Of IRow)
        Dim pList As New List(Of IRow)
        Dim pCursor As ICursor = m_pFWS.OpenTable(sTable).Search(Nothing, False)
        Dim pRow As IRow = pCursor.NextRow
        Do Until pRow Is Nothing
            pList.Add(pRow)
            pRow = pCursor.NextRow
        Loop
        Return pList
    End Function

    Private Shared Function Val(ByVal pRow As IRow, ByVal sField As String) As Object
        ' FindField maps the name to its index on every call, so callers need not know field
        ' positions.
        Return pRow.Value(pRow.Fields.FindField(sField))
    End Function

    ''' <summary>Start Session, then choose the listed record.</summary>
    Private Sub StartAndChooseRecord()
        ' With no session running, command 1 starts one and opens the session form.
        m_pCmds(1).OnClick()
        Dim f As frmMetaSelSess = OpenForm(Of frmMetaSelSess)()
        Dim g As DataGridView = Ctl(Of DataGridView)(f, "dgMetaSess")
        ' Only the constructor's record exists, so the grid shows exactly one row.
        Assert.Equal(1, g.Rows.Count)
        g.Rows(0).Selected = True
        Ctl(Of Button)(f, "cmdSelect").PerformClick()
    End Sub

    <Fact>
    Public Sub ChoosingASessionRecordSetsTheIDListsAndEnablesSelectAndAssign()
        ' Before any session, command 2 is disabled.
        Assert.False(m_pCmds(2).Enabled)
        StartAndChooseRecord()
        ' The DuuID comes back as a Long held as Object. So -5L is needed here; an Integer -5
        ' would not compare equal.
        Assert.Equal(New Object() {-5L}, CurrentDuuIDList.ToArray())
        Assert.Equal(New Object() {"{META-1}"}, CurrentMetaProcIDList.ToArray())
        Assert.Equal(m_lMetaOID, MetadataSessRow.OID)
        Assert.NotNull(MetaIDTab)
        Assert.True(m_pCmds(2).Enabled)
        Assert.True(m_pCmds(3).Enabled)
        ' Choosing the record closes the session form, so no frmMetaSelSess is found.
        Assert.Null(OpenForm(Of frmMetaSelSess)())
    End Sub

    <Fact>
    Public Sub StoppingTheSessionClearsListsAndTables()
        StartAndChooseRecord()
        ' During a session, command 2 opens the session form again.
        m_pCmds(2).OnClick()
        Assert.NotNull(OpenForm(Of frmMetaSelSess)())
        ' A second click on command 1 stops the running session.
        m_pCmds(1).OnClick()
        Assert.Empty(CurrentDuuIDList)
        Assert.Empty(CurrentMetaProcIDList)
        Assert.Null(MetadataSessRow)
        Assert.Null(MetadataTab)
        Assert.Null(Feat2MetaTab)
        Assert.Null(SrcCiteTab)
        Assert.False(m_pCmds(2).Enabled)
    End Sub

    ''' <summary>New in the session form, then a citation, then the record.</summary>
    Private Function OpenCreateFormWithCitation() As frmMetaCreateSess
        ' The same start as StartAndChooseRecord, but New is pressed instead of choosing a record.
        m_pCmds(1).OnClick()
        Ctl(Of Button)(OpenForm(Of frmMetaSelSess)(), "cmdNew").PerformClick()
        Dim c As frmMetaCreateSess = OpenForm(Of frmMetaCreateSess)()
        Ctl(Of Button)(c, "cmdCreateSrcCit").PerformClick()
        Dim s As frmMetaSrcCite = OpenForm(Of frmMetaSrcCite)()
        ' The publication date is typed as text and is expected back as a date in the citation
        ' row.
        Ctl(Of TextBox)(s, "txtTitle").Text = "NAIP imagery"
        Ctl(Of TextBox)(s, "txtPubDate").Text = "06/30/2018"
        Ctl(Of Button)(s, "cmdOK").PerformClick()
        Assert.True(c.Visible)
        Assert.Equal(2, Ctl(Of DataGridView)(c, "dgvSrcCite").Rows.Count)
        ' Every text box in the contact group gets a value. The process description is left empty
        ' here, and the refusal test presses Create with it still empty.
        For Each pBox As Control In Ctl(Of GroupBox)(c, "fraContInfo").Controls
            If TypeOf pBox Is TextBox Then pBox.Text = "x"
        Next
        Ctl(Of MaskedTextBox)(c, "txtProcDate").Text = "03/04/2021"
        Return c
    End Function

    <Fact>
    Public Sub CreatingARecordWithACitationWritesBothAndMovesTheCounter()
        Dim c As frmMetaCreateSess = OpenCreateFormWithCitation()
        Ctl(Of TextBox)(c, "txtProcDesc").Text = "Wetlands delineated"
        ' DialogAnswerer records each message box raised while it is in scope, and exactly one is
        ' expected.
        Using d As New DialogAnswerer()
            Ctl(Of Button)(c, "cmdCreate").PerformClick()
            Assert.StartsWith("HEM Metadata: New Metadata record added to table.", d.Seen.Single())
        End Using

        ' The last row of each table is the one just written.
        Dim pCite As IRow = Rows("HEMSourceCitation").Last()
        Assert.Equal("NAIP imagery", Val(pCite, "Title"))
        Assert.Equal(#6/30/2018#, CDate(Val(pCite, "PublicationDate")))
        ' The new record took DuuID -200, and its citation was given the same value.
        Assert.Equal(-200, CInt(Val(pCite, "DuuID")))
        Dim pMeta As IRow = Rows("HEMMetadata").Last()
        Assert.Equal(-200, CInt(Val(pMeta, "DuuID")))
        ' The record and its citation share the generated process ID that the form holds.
        Assert.Equal(c.NewMetaProcID, Val(pMeta, "Meta_ProcessID"))
        Assert.Equal(c.NewMetaProcID, Val(pCite, "Meta_ProcessID"))
        Assert.Equal("Wetlands delineated", Val(pMeta, "ProcessDescription"))
        ' The single row of the ID table now reads -201, one below the -200 just used.
        Assert.Equal(-201, CInt(Val(Rows("HEMMetadataIDs").Single(), "DuuID")))
        ' After Create, the session form is shown again and lists both records.
        Dim f As frmMetaSelSess = OpenForm(Of frmMetaSelSess)()
        Assert.True(f.Visible)
        Assert.Equal(2, Ctl(Of DataGridView)(f, "dgMetaSess").Rows.Count)
    End Sub

    <Fact>
    Public Sub EditingARecordAndItsCitationRewritesTheirRowsAndTheGridRow()
        m_pCmds(1).OnClick()
        Dim f As frmMetaSelSess = OpenForm(Of frmMetaSelSess)()
        Dim g As DataGridView = Ctl(Of DataGridView)(f, "dgMetaSess")
        ' Selects the constructor's record and opens it for editing.
        g.Rows(0).Selected = True
        Ctl(Of Button)(f, "cmdEdit").PerformClick()
        Dim c As frmMetaCreateSess = OpenForm(Of frmMetaCreateSess)()
        ' Edit fills the form from the stored record.
        Assert.Equal("Digitized from quads", Ctl(Of TextBox)(c, "txtProcDesc").Text)
        ' The record's citation is preselected; Edit opens it.
        Assert.Equal(1, Ctl(Of DataGridView)(c, "dgvSrcCite").SelectedRows.Count)
        Ctl(Of Button)(c, "cmdEdit").PerformClick()
        Dim s As frmMetaSrcCite = OpenForm(Of frmMetaSrcCite)()
        Assert.Equal("USGS 1:24k quadrangles", Ctl(Of TextBox)(s, "txtTitle").Text)
        Ctl(Of TextBox)(s, "txtTitle").Text = "USGS 1:100k quadrangles"
        Ctl(Of Button)(s, "cmdOK").PerformClick()
        ' The citation row is rewritten in place, so there is still only one row.
        Assert.Equal("USGS 1:100k quadrangles", Val(Rows("HEMSourceCitation").Single(), "Title"))

        ' The constructor's record was stored without contact values, so the contact boxes are
        ' filled before saving.
        For Each pBox As Control In Ctl(Of GroupBox)(c, "fraContInfo").Controls
            If TypeOf pBox Is TextBox Then pBox.Text = "x"
        Next
        Ctl(Of TextBox)(c, "txtProcDesc").Text = "Digitized from orthophotos"
        Using d As New DialogAnswerer()
            Ctl(Of Button)(c, "cmdCreate").PerformClick()
            Assert.StartsWith("HEM Metadata: Metadata record has been updated.", d.Seen.Single())
        End Using
        ' Still one record: the update did not add a row.
        Assert.Equal("Digitized from orthophotos", Val(Rows("HEMMetadata").Single(), "ProcessDescription"))
        ' Cell 3 of the session grid shows the process description, refreshed without reopening
        ' the form.
        Assert.Equal("Digitized from orthophotos", g.Rows(0).Cells(3).Value)
        Assert.True(f.Visible)
    End Sub

    <Fact>
    Public Sub ARecordWithoutProcessDescriptionIsRefused()
        Dim c As frmMetaCreateSess = OpenCreateFormWithCitation()
        Using d As New DialogAnswerer()
            Ctl(Of Button)(c, "cmdCreate").PerformClick()
            Assert.Equal("HEM Metadata: Process Description must be set.", d.Seen.Single())
        End Using
        ' The constructor's record is still the only one.
        Assert.Single(Rows("HEMMetadata"))
    End Sub

    <Fact>
    Public Sub AssigningMetadataLinksTheSelectedEventToTheSessionRecord()
        StartAndChooseRecord()
        ' Command 3 works on this layer's selection.
        CType(m_pLayer, IFeatureSelection).Add(m_pEvent)
        Using d As New DialogAnswerer()
            m_pCmds(3).OnClick()
            Assert.Equal("HEM: Metadata: Metadata records assigned to 1 HEM events.", d.Seen.Single())
        End Using
        Dim pLink As IRow = Rows("HEMFeatureToMetadata").Single()
        ' The event's ComID 0 was replaced by -200. The link row carries that ComID, the session
        ' record's DuuID -5 and process ID, and the event's identifier.
        Assert.Equal(-200, CInt(Val(pLink, "ComID")))
        Assert.Equal(-5, CInt(Val(pLink, "DuuID")))
        Assert.Equal("{META-1}", Val(pLink, "Meta_ProcessID"))
        Assert.Equal("{P1}", Val(pLink, "Permanent_Identifier"))
        Assert.Equal(-200, CInt(Val(m_pLayer.FeatureClass.GetFeature(m_pEvent.OID), "ComID")))

        ' An event without a Permanent_Identifier fails, and its edit operation is not left open.
        Dim pNoID As IFeature = m_pLayer.FeatureClass.CreateFeature
        pNoID.Shape = m_pEvent.ShapeCopy
        pNoID.Store()
        CType(m_pLayer, IFeatureSelection).Clear()
        CType(m_pLayer, IFeatureSelection).Add(pNoID)
        Using d As New DialogAnswerer()
            m_pCmds(3).OnClick()
            Assert.StartsWith("HEM Error: ", d.Seen.Single())
        End Using
        ' After the error, the workspace is not left inside an edit operation.
        Assert.False(CType(m_pWS, IWorkspaceEdit2).IsInEditOperation)
    End Sub

    <Fact>
    Public Sub DisplayingMetadataReportsTheRecordAndItsCitation()
        ' The link row is written directly. Its ComID 7 differs from the event's 0, while its
        ' Permanent_Identifier {P1} matches the event's.
        SetValues(m_pFWS.OpenTable("HEMFeatureToMetadata").CreateRow, "Permanent_Identifier", "{P1}", "Meta_ProcessID", "{META-1}", "ComID", 7, "DuuID", -5)
        CType(m_pLayer, IFeatureSelection).Add(m_pEvent)
        Dim sReport As String = ""
        Using d As New DialogAnswerer()
            ' The report form is answered by reading its text box, then returning OK to close it.
            d.Answer(Function(f)
                         sReport = f.Controls.Find("txtTextReport", True)(0).Text
                         Return DialogResult.OK
                     End Function)
            m_pCmds(4).OnClick()
        End Using
        Assert.Contains("Permanent_Identifier:  {P1}", sReport)
        Assert.Contains("Metadata Records:  1", sReport)
        Assert.Contains("ProcessDescription:  Digitized from quads", sReport)
        Assert.Contains("Source Citation for Meta_ProcessID: {META-1}   1 records found.", sReport)
        Assert.Contains("    Title:  USGS 1:24k quadrangles", sReport)
    End Sub

    ''' <summary>The record forms go first; stopping a running session closes the session form.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' The open-form list is copied with ToList because disposing a form removes it from
        ' OpenForms during the loop.
        For Each f As Form In System.Windows.Forms.Application.OpenForms.Cast(Of Form)().ToList()
            If TypeOf f Is frmMetaCreateSess Or TypeOf f Is frmMetaSrcCite Then f.Dispose()
        Next
        ' Stopping the session also clears the session tables and ID lists, as the stop test
        ' shows.
        If MetadataSessionON Then m_pCmds(1).OnClick()
        For Each f As Form In System.Windows.Forms.Application.OpenForms.Cast(Of Form)().ToList()
            f.Dispose()
        Next
        ' Disposed last, after every form it may have owned.
        m_pMainWindow.Dispose()
        MetaIDTab = Nothing
    End Sub

End Class
