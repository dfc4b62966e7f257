Imports System.Linq
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' The catalog toolbar's commands (an ArcCatalog whose selection is
''' the geodatabase): Convert NHD to HEM, Convert HEM to NHD, Undo HEM to NHD and Update to GUID.
''' The geodatabase is an NHD 2.0 checkout made here: NHDStatus, NHDProcessingParameters, the NHD
''' event classes in the Hydrography dataset and the HEM and NHD metadata tables.
''' </summary>
Public Class ConversionTests
    Implements IDisposable

    ''' <summary>
    ''' The catalog application every command is created on; the constructor gives it a live window
    ''' handle and assigns it to GetHEMApp before any command runs.
    ''' </summary>
    Private ReadOnly m_pApp As New ESRI.ArcGIS.ArcCatalog.Application
    ''' <summary>
    ''' A real WinForms form whose handle stands in as the catalog's main window, so dialogs the
    ''' commands open have an owner; Dispose releases it after the open forms are closed.
    ''' </summary>
    Private ReadOnly m_pMainWindow As New Form
    ''' <summary>
    ''' Not ReadOnly because ReadBackFromFile swaps both to a reopened copy; every helper opens
    ''' tables through m_pFWS, so the two must always point at the same workspace.
    ''' </summary>
    Private m_pWS As IWorkspace
    Private m_pFWS As IFeatureWorkspace

    Public Sub New()
        m_pApp.MainWindowHandle = m_pMainWindow.Handle.ToInt32()
        GetHEMApp = m_pApp
        ' Each test gets a fresh workspace, so conversions and backups never leak between tests.
        m_pWS = NewWorkspace()
        m_pFWS = CType(m_pWS, IFeatureWorkspace)
        ' The commands find their geodatabase through the catalog selection, so selecting the new
        ' database here is what lets Click's Enabled assertion pass.
        CType(m_pApp.Selection, GxSelection).SetSelection(Nothing, New GxDatabase(m_pWS))
    End Sub

    ''' <summary>Makes the NHD checkout (NAD83): P1 (ComID 1, measure 10) and P2 (ComID 2, measure 20)
    ''' on NHDPointEventFC, empty line and area classes.</summary>
    Private Sub MakeNHDCheckout(ByVal sSchemaVersion As String)
        ' One NAD 1983 geographic system is shared by the Hydrography dataset and all three event
        ' classes; the first test checks that its factory code, 4269, carries over to the backups
        ' and the HEM classes.
        Dim pSR As ISpatialReference = New SpatialReferenceEnvironment().CreateGeographicCoordinateSystem(esriSRGeoCSType.esriSRGeoCS_NAD1983)
        Dim pFDS As IFeatureDataset = CType(m_pWS, ESRI.ArcGIS.Geodatabase.Workspace).CreateFeatureDataset("Hydrography", pSR)
        ' All three classes are made by the add-in's own CreateEventObjects inside the Hydrography
        ' dataset (last argument), so they carry the fields the conversions read.
        CreateEventObjects(m_pApp, m_pWS, "NHDPointEventFC", "POINT", False, False, pSR, pFDS)
        CreateEventObjects(m_pApp, m_pWS, "NHDLineEventFC", "LINE", False, False, pSR, pFDS)
        CreateEventObjects(m_pApp, m_pWS, "NHDAreaEventFC", "AREA", False, False, pSR, pFDS)
        ' Emptied so that after Convert NHD to HEM the tracking table holds only the three HEM
        ' entries the first test lists; the table itself stays, because the metadata loop below
        ' copies fields from the HEM tables that came with it.
        m_pFWS.OpenTable("HEM_EVENT_TABLES").DeleteSearchedRows(Nothing)
        Dim pPoints As IFeatureClass = m_pFWS.OpenFeatureClass("NHDPointEventFC")
        ' P1 and P2 are the baseline every HEM to NHD assertion compares against
        ' ("P1,1,10|P2,2,20").
        AddPoint(pPoints, "P1", 1, 10)
        AddPoint(pPoints, "P2", 2, 20)

        ' NHDStatus starts empty; a successful HEM to NHD run appends one row per change, and a
        ' failed or undone one leaves it empty.
        NewTable("NHDStatus", "ID:I", "Permanent_Identifier:S", "Status:I")
        Dim pParams As ITable = NewTable("NHDProcessingParameters", "ParameterName:S", "ParameterValue:S")
        ' Convert NHD to HEM reads this SchemaVersion row: "2.0" is accepted, while "1.1" makes
        ' the second test's refusal.
        SetValues(pParams.CreateRow, "ParameterName", "SchemaVersion", "ParameterValue", sSchemaVersion)
        ' Starts as an empty string; a successful HEM to NHD run writes the typed "ORG" here, and
        ' after undo the row reads as a single space.
        SetValues(pParams.CreateRow, "ParameterName", "Processing_Organization", "ParameterValue", "")
        ' The HEM metadata tables came with the tracking table; the NHD ones have the same fields.
        For Each sName As String In {"Metadata", "FeatureToMetadata", "SourceCitation"}
            ' Fields come from HEMMetadata, HEMFeatureToMetadata and HEMSourceCitation in turn, so
            ' each NHD table has exactly the columns the conversion copies across.
            Dim pHEMFields As IFields = m_pFWS.OpenTable("HEM" & sName).Fields
            Dim pFields As IFieldsEdit = New Fields
            For i As Integer = 0 To pHEMFields.FieldCount - 1
                ' Each field is cloned, giving the new table its own field objects instead of
                ' those of the open HEM table.
                pFields.AddField(CType(CType(pHEMFields.Field(i), ESRI.ArcGIS.esriSystem.IClone).Clone(), IField))
            Next
            m_pFWS.CreateTable("NHD" & sName, pFields, Nothing, Nothing, "")
        Next
    End Sub

    ''' <summary>The catalog's geodatabase becomes a copy of its file, read anew.</summary>
    Private Sub ReadBackFromFile()
        ' Saved first so the file copied below holds the checkout just made.
        CType(m_pWS, ESRI.ArcGIS.Geodatabase.Workspace).Save()
        ' A new temporary folder each time, so the fixed name "Checkout.mdb" never collides with
        ' an earlier copy.
        Dim sCopy As String = IO.Path.Combine(NewTempFolder(), "Checkout.mdb")
        IO.File.Copy(m_pWS.PathName, sCopy)
        ' The conversion then runs on tables reopened from disk rather than on the objects that
        ' created them; the feature workspace and the catalog selection are switched to the copy
        ' as well, or commands and helpers would still see the original.
        m_pWS = New ESRI.ArcGIS.DataSourcesGDB.AccessWorkspaceFactory().OpenFromFile(sCopy, 0)
        m_pFWS = CType(m_pWS, IFeatureWorkspace)
        CType(m_pApp.Selection, GxSelection).SetSelection(Nothing, New GxDatabase(m_pWS))
    End Sub

    ''' <summary>A new table; each field is "name:S" (text) or "name:I" (integer), all nullable.</summary>
    Private Function NewTable(ByVal sName As String, ByVal ParamArray fields() As String) As ITable
        Dim pFields As IFieldsEdit = New Fields
        ' ObjectID comes first as a non-nullable OID field, which gives Rows the order it sorts
        ' by.
        pFields.AddField(MakeField("ObjectID", esriFieldType.esriFieldTypeOID, False))
        For Each s As String In fields
            ' A spec such as "ID:I" splits into a(0) = "ID" and a(1) = "I"; any code other than
            ' "S" becomes an integer field, and only text fields get length 50.
            Dim a() As String = s.Split(":"c)
            pFields.AddField(MakeField(a(0), If(a(1) = "S", esriFieldType.esriFieldTypeString, esriFieldType.esriFieldTypeInteger), True, If(a(1) = "S", 50, 0)))
        Next
        Return m_pFWS.CreateTable(sName, pFields, Nothing, Nothing, "")
    End Function

    ''' <summary>
    ''' Places each point at (measure, 0), so P1 sits at x = 10; every other attribute is fixed
    ''' except ComID, Permanent_Identifier and Measure.
    ''' </summary>
    Private Shared Sub AddPoint(ByVal pFC As IFeatureClass, ByVal sPermID As String, ByVal lComID As Integer, ByVal dMeasure As Double)
        Dim pPoint As IPoint = New ESRI.ArcGIS.Geometry.Point
        pPoint.PutCoords(dMeasure, 0)
        Dim pFeat As IFeature = pFC.CreateFeature
        pFeat.Shape = pPoint
        ' A Nothing identifier is stored as DBNull, which the failure and undo tests use to plant
        ' an event without Permanent_Identifier.
        SetValues(pFeat, "ComID", lComID, "Permanent_Identifier", If(sPermID, CObj(DBNull.Value)), "ReachCode", "17110005000001",
                  "ReachSMDate", #1/2/2010#, "EventDate", #3/4/2011#, "Measure", dMeasure, "EventType", 1)
    End Sub

    ''' <summary>The rows of a table (ordered by ObjectID), as "v1,v2,..." per row joined by "|".</summary>
    Private Function Rows(ByVal sTable As String, ByVal ParamArray fields() As String) As String
        ' Always reads through the current m_pFWS, so after ReadBackFromFile it reads the copy.
        Return HostFixture.Rows(m_pFWS.OpenTable(sTable), fields)
    End Function

    ''' <summary>Creates the command on the catalog and clicks it, answering the dialogs in turn.</summary>
    Private Function Click(ByVal pCmd As ESRI.ArcGIS.ADF.BaseClasses.BaseCommand, ByVal ParamArray answers() As Func(Of Form, DialogResult)) As List(Of String)
        ' OnCreate must come before Enabled is read; a disabled command fails the test here
        ' instead of clicking to no effect.
        pCmd.OnCreate(m_pApp)
        Assert.True(pCmd.Enabled)
        ' The answerer exists before OnClick so every dialog the click opens is answered: queued
        ' answers in order, then OK for all later ones.
        Using d As New DialogAnswerer(DialogResult.OK)
            For Each a In answers
                d.Answer(a)
            Next
            pCmd.OnClick()
            ' Seen lists captions and messages in the order the dialogs appeared, which is why the
            ' tests index it (seen(2), seen(3)) or skip the leading confirmation.
            Return d.Seen
        End Using
    End Function

    ''' <summary>Types the processing organization into the input box.</summary>
    Private Shared Function TypeOrg(ByVal f As Form) As DialogResult
        ' Looks for a TextBox on the form itself first, then one level down in its child controls;
        ' First throws if none exists, failing the test instead of confirming an empty
        ' organization.
        f.Controls.OfType(Of TextBox)().Concat(f.Controls.Cast(Of Control)().SelectMany(Function(c) c.Controls.OfType(Of TextBox)())).First().Text = "ORG"
        ' OK submits the typed value, unlike the Cancel answer in the HEM to NHD test, which
        ' converts nothing.
        Return DialogResult.OK
    End Function

    ''' <summary>Convert NHD to HEM, then the HEM events edited (P1 moved to 15, P2 deleted, P3 added with a
    ''' metadata record M1) as an editing session would leave them.</summary>
    Private Sub ConvertToHEMAndEdit()
        ' After the confirmation no spatial reference is asked for: the HEM classes take the NHD classes' one.
        Assert.Equal({"DORDEZO: Convert NHD to HEM complete!"}, Click(New clsCmdConvertNHDtoHEM).Skip(1))
        Dim pHEM As IFeatureClass = m_pFWS.OpenFeatureClass("HEMPointEventFC")
        ' An update cursor over all rows, non-recycling, edits the HEM class directly without an
        ' edit session.
        Dim pCursor As IFeatureCursor = pHEM.Update(Nothing, False)
        Dim pFeat As IFeature = pCursor.NextFeature
        Do Until pFeat Is Nothing
            ' Convert.ToString turns a DBNull identifier into "", which matches no case and leaves
            ' the row alone.
            Select Case Convert.ToString(pFeat.Value(pFeat.Fields.FindField("Permanent_Identifier")))
                ' Only the Measure attribute changes (10 to 15); the point stays at x = 10.
                Case "P1" : pFeat.Value(pFeat.Fields.FindField("Measure")) = 15.0 : pCursor.UpdateFeature(pFeat)
                Case "P2" : pCursor.DeleteFeature()
            End Select
            pFeat = pCursor.NextFeature
        Loop
        ' P3 (ComID 3, measure 30) exists only in HEM, so HEM to NHD must add it.
        AddPoint(pHEM, "P3", 3, 30)
        ' The link row, metadata row and citation row all share DuuID 5 and Meta_ProcessID M1; HEM
        ' to NHD copies all three to the NHD tables and records M1 and link row 1 in NHDStatus
        ' before P3.
        SetValues(m_pFWS.OpenTable("HEMFeatureToMetadata").CreateRow, "ComID", 3, "DuuID", 5, "Permanent_Identifier", "P3", "Meta_ProcessID", "M1")
        SetValues(m_pFWS.OpenTable("HEMMetadata").CreateRow, "DuuID", 5, "Meta_ProcessID", "M1", "ProcessDescription", "field survey")
        SetValues(m_pFWS.OpenTable("HEMSourceCitation").CreateRow, "Source_DatasetID", "S1", "DuuID", 5, "Meta_ProcessID", "M1", "Title", "survey")
    End Sub

    <Fact>
    Public Sub NHDtoHEM_BacksUpTheNHDClassesAndCopiesThemToTrackedHEMClasses()
        MakeNHDCheckout("2.0")
        ' Only this test reopens from file, so Convert NHD to HEM is also checked on a workspace
        ' read from disk.
        ReadBackFromFile()
        ConvertToHEMAndEdit()
        ' The point backup and HEMPointEventFC are also checked by their rows below.
        For Each sName As String In {"NHDPointEventFC_Backup", "NHDLineEventFC_Backup", "NHDAreaEventFC_Backup", "HEMLineEventFC", "HEMAreaEventFC"}
            Assert.True(CType(m_pWS, IWorkspace2).NameExists(esriDatasetType.esriDTFeatureClass, sName), sName)
            ' Factory code of the NAD 1983 geographic system built in MakeNHDCheckout, so both the
            ' backups and the HEM copies keep the NHD spatial reference.
            Assert.Equal(4269, CType(m_pFWS.OpenFeatureClass(sName), IGeoDataset).SpatialReference.FactoryCode)
        Next
        ' The backup holds the NHD rows as they were, untouched by the HEM edits.
        Assert.Equal("P1,1,10|P2,2,20", Rows("NHDPointEventFC_Backup", "Permanent_Identifier", "ComID", "Measure"))
        Assert.Equal("P1,1,15|P3,3,30", Rows("HEMPointEventFC", "Permanent_Identifier", "ComID", "Measure"))
        ' Tracking rows in ObjectID order (point, line, area), each with "N" for both flags.
        Assert.Equal("HEMPointEventFC,POINT,N,N|HEMLineEventFC,LINE,N,N|HEMAreaEventFC,AREA,N,N",
                     Rows("HEM_EVENT_TABLES", "EVENT_NAME", "EVENT_TYPE", "MULTIROUTE_YN", "CONTINUOUS_YN"))
        ' The HEM point class's ReachResolution field carries a domain of that name.
        Dim pDomain As IDomain = CType(m_pFWS.OpenFeatureClass("HEMPointEventFC").Fields, IFields2).Field(m_pFWS.OpenFeatureClass("HEMPointEventFC").FindField("ReachResolution")).Domain
        Assert.Equal("ReachResolution", pDomain.Name)
    End Sub

    <Fact>
    Public Sub NHDtoHEM_RefusesADatabaseWithoutSchemaVersion2()
        MakeNHDCheckout("1.1")
        ' The refusal is the only dialog: the confirmation never appears.
        Assert.Equal({"DORDEZO: You must select a valid NHD 2.0 database."}, Click(New clsCmdConvertNHDtoHEM))
        ' A refused database gets no backups.
        Assert.False(CType(m_pWS, IWorkspace2).NameExists(esriDatasetType.esriDTFeatureClass, "NHDPointEventFC_Backup"))
    End Sub

    <Fact>
    Public Sub HEMtoNHD_DeletesUpdatesAndAddsByPermanentIdentifierAndRecordsStatusAndMetadata()
        MakeNHDCheckout("2.0")
        ConvertToHEMAndEdit()
        ' Cancel on the processing organization prompt converts nothing.
        Click(New clsCmdConvertHEMtoNHD, Function(f) DialogResult.OK, Function(f) DialogResult.Cancel)
        ' After Cancel the NHD points are still the original P1 and P2.
        Assert.Equal("P1,1,10|P2,2,20", Rows("NHDPointEventFC", "Permanent_Identifier", "ComID", "Measure"))
        ' "||" is three empty values: none of the three tracking rows has a HEMtoNHDDate yet.
        Assert.Equal("||", Rows("HEM_EVENT_TABLES", "HEMtoNHDDate"))
        ' The first answer accepts the confirmation, the second types the organization; seen(2)
        ' and seen(3) are the success message and summary that follow.
        Dim seen As List(Of String) = Click(New clsCmdConvertHEMtoNHD, Function(f) DialogResult.OK, AddressOf TypeOrg)
        Assert.Equal("HEM: Convert HEM to NHD: HEM to NHD conversion was successful.", seen(2))
        Assert.StartsWith("HEM: Convert HEM to NHD Summary", seen(3))

        ' The NHD point class now matches the edited HEM class: P1 moved, P2 gone, P3 added.
        Assert.Equal("P1,1,15|P3,3,30", Rows("NHDPointEventFC", "Permanent_Identifier", "ComID", "Measure"))
        ' P2 deleted (11), P1 changed (10), P3 added (9) after its metadata: M1 (7) and link row 1 (16).
        Assert.Equal("2,P2,11|1,P1,10|5,M1,7|1,1,16|3,P3,9", Rows("NHDStatus", "ID", "Permanent_Identifier", "Status"))
        Assert.Equal("5,M1,field survey", Rows("NHDMetadata", "DuuID", "Meta_ProcessID", "ProcessDescription"))
        Assert.Equal("3,P3,M1", Rows("NHDFeatureToMetadata", "ComID", "Permanent_Identifier", "Meta_ProcessID"))
        Assert.Equal("S1,M1,survey", Rows("NHDSourceCitation", "Source_DatasetID", "Meta_ProcessID", "Title"))
        ' The typed organization replaces the empty value.
        Assert.Equal("SchemaVersion,2.0|Processing_Organization,ORG", Rows("NHDProcessingParameters", "ParameterName", "ParameterValue"))
        ' The field the conversion reads as HEMtoNHDDate is stamped on every HEM row.
        Assert.DoesNotContain(Rows("HEM_EVENT_TABLES", "HEMTONHDDATE").Split("|"c), Function(s) s = "")

        ' A conversion already done is refused.
        Assert.Equal({"HEM: Convert HEM to NHD: HEM data has already been converted to NHD format.  You may not convert again."},
                     Click(New clsCmdConvertHEMtoNHD))
    End Sub

    <Fact>
    Public Sub HEMtoNHD_AFailedConversionIsDiscardedAndItsEditSessionClosed()
        MakeNHDCheckout("2.0")
        ConvertToHEMAndEdit()
        ' An NHD event without a Permanent_Identifier stops the deletion pass after P2 was deleted.
        AddPoint(m_pFWS.OpenFeatureClass("NHDPointEventFC"), Nothing, 9, 90)
        ' seen(2) is the error raised by the planted null identifier.
        Dim seen As List(Of String) = Click(New clsCmdConvertHEMtoNHD, Function(f) DialogResult.OK, AddressOf TypeOrg)
        Assert.StartsWith("HEM Error: Message --- Conversion from type 'DBNull' to type 'String'", seen(2))
        ' Two failure messages follow the error.
        Assert.Equal({"DORDEZO: Point deletions failed!", "DORDEZO: ConvertHEMtoNHD main function failed!"}, seen.Skip(3))
        ' P2 is back and P1 unchanged, so the deletion that had already happened was discarded;
        ' the planted row remains, shown with an empty identifier.
        Assert.Equal("P1,1,10|P2,2,20|,9,90", Rows("NHDPointEventFC", "Permanent_Identifier", "ComID", "Measure"))
        ' No status rows are written by a failed conversion.
        Assert.Equal("", Rows("NHDStatus", "Status"))
        Assert.Equal("||", Rows("HEM_EVENT_TABLES", "HEMtoNHDDate"))
        ' No session is left open: a new one starts.
        CType(m_pWS, IWorkspaceEdit).StartEditing(False)
        ' StopEditing(False) discards the probe session.
        CType(m_pWS, IWorkspaceEdit).StopEditing(False)
    End Sub

    <Fact>
    Public Sub UndoHEMtoNHD_RestoresTheNHDClassesFromTheBackupsAndRemovesWhatTheConversionWrote()
        MakeNHDCheckout("2.0")
        ' Undo before any conversion is refused with a single message.
        Assert.Equal({"HEM: Undo Convert HEM to NHD: HEM data has not been converted to NHD format."}, Click(New clsCmdConvertHEMtoNHDUndo))
        ConvertToHEMAndEdit()
        ' A backup row without a Permanent_Identifier is not one the undo copies back.
        AddPoint(m_pFWS.OpenFeatureClass("NHDPointEventFC_Backup"), Nothing, 9, 90)
        ' A successful conversion, so the undo has something to reverse.
        Click(New clsCmdConvertHEMtoNHD, Function(f) DialogResult.OK, AddressOf TypeOrg)

        ' seen(1) follows the undo's confirmation.
        Dim seen As List(Of String) = Click(New clsCmdConvertHEMtoNHDUndo)
        Assert.Equal("HEM: Undo Convert HEM to NHD: Undo HEM to NHD conversion was successful.", seen(1))
        ' The backup rows are restored, but the planted null-identifier backup row is not copied
        ' back.
        Assert.Equal("P1,1,10|P2,2,20", Rows("NHDPointEventFC", "Permanent_Identifier", "ComID", "Measure"))
        Assert.Equal("", Rows("NHDStatus", "Status"))
        Assert.Equal("", Rows("NHDMetadata", "Meta_ProcessID"))
        Assert.Equal("", Rows("NHDFeatureToMetadata", "Meta_ProcessID"))
        Assert.Equal("", Rows("NHDSourceCitation", "Meta_ProcessID"))
        ' The organization becomes a single space instead of "ORG".
        Assert.Equal("SchemaVersion,2.0|Processing_Organization, ", Rows("NHDProcessingParameters", "ParameterName", "ParameterValue"))
        Assert.Equal("||", Rows("HEM_EVENT_TABLES", "HEMtoNHDDate"))
    End Sub

    ''' <summary>An event class of the format before GUIDs: a text ID instead of
    ''' Permanent_Identifier and a non-nullable OFFSET; A (ComID 1) and B (ComID 2).</summary>
    Private Sub MakeOldFormatEvents()
        ' Built outside any dataset on an empty projected system; the last three columns are then
        ' swapped for the old-format ones.
        Dim pFC As IFeatureClass = CreateEventObjects(m_pApp, m_pWS, "HEMOldPoints", "POINT", False, False, New ProjectedCoordinateSystem)
        For Each sField As String In {"Permanent_Identifier", "Feature_Permanent_Identifier", "Offset"}
            pFC.DeleteField(pFC.Fields.Field(pFC.FindField(sField)))
        Next
        pFC.AddField(MakeField("ID", esriFieldType.esriFieldTypeString, True, 40))
        ' Added non-nullable; the GUID update makes OFFSET nullable, which the test asserts.
        pFC.AddField(MakeField("OFFSET", esriFieldType.esriFieldTypeDouble, False))
        For Each sID As String In {"A", "B"}
            Dim pFeat As IFeature = pFC.CreateFeature
            pFeat.Shape = New ESRI.ArcGIS.Geometry.Point With {.X = 1, .Y = 2}
            ' A gets ComID 1 and B ComID 2; both share OFFSET 2.5 and measure 50, which the update
            ' keeps.
            SetValues(pFeat, "ComID", If(sID = "A", 1, 2), "ID", sID, "OFFSET", 2.5, "ReachCode", "17110005000001",
                      "ReachSMDate", #1/2/2010#, "Measure", 50.0, "EventType", 1)
        Next
        ' The metadata rows carry DuuID 7 but no Meta_ProcessID; only ComID 1 (A) is linked.
        SetValues(m_pFWS.OpenTable("HEMMetadata").CreateRow, "DuuID", 7, "ProcessDescription", "old session")
        SetValues(m_pFWS.OpenTable("HEMFeatureToMetadata").CreateRow, "ComID", 1, "DuuID", 7)
        SetValues(m_pFWS.OpenTable("HEMSourceCitation").CreateRow, "DuuID", 7, "Title", "old source")
    End Sub

    <Fact>
    Public Sub UpdateToGUID_GivesTheChosenEventsAndTheMetadataTheirGUIDsAndShowsTheReport()
        MakeOldFormatEvents()
        Dim pCmd As New clsUpdateToGUID
        pCmd.OnCreate(m_pApp)
        Assert.True(pCmd.Enabled)
        ' OnClick returns with frmUpdateToGUID still open, so it is shown without blocking and
        ' driven through its controls.
        pCmd.OnClick()
        Dim f As frmUpdateToGUID = System.Windows.Forms.Application.OpenForms.OfType(Of frmUpdateToGUID)().Single()
        ' This answerer handles only the browse dialog opened by cmdBrowse.
        Using d As New DialogAnswerer
            d.Answer(Function(dlg)
                         ' Fills the GxDialog path box with the workspace path and picks
                         ' HEM_EVENT_TABLES from its list, as a person browsing would.
                         dlg.Controls.Find(ESRI.ArcGIS.CatalogUI.GxDialog.PathBoxName, True)(0).Text = m_pWS.PathName
                         Dim lst As ListBox = CType(dlg.Controls.Find(ESRI.ArcGIS.CatalogUI.GxDialog.ListName, True)(0), ListBox)
                         lst.SelectedItem = lst.Items.Cast(Of Object)().Single(Function(o) o.ToString() = "HEM_EVENT_TABLES")
                         Return DialogResult.OK
                     End Function)
            Ctl(Of Button)(f, "cmdBrowse").PerformClick()
            ' No dialog follows the browse dialog.
            Assert.Empty(d.Seen.Skip(1))
        End Using
        Assert.Equal({"HEMOldPoints"}, Ctl(Of CheckedListBox)(f, "lstTables").Items.Cast(Of Object)().Select(Function(o) o.ToString()))
        Ctl(Of CheckedListBox)(f, "lstTables").SetItemChecked(0, True)
        ' cmdOK runs the update and leaves a frmTextReport open with the result.
        Ctl(Of Button)(f, "cmdOK").PerformClick()

        Dim sReport As String = Ctl(Of RichTextBox)(System.Windows.Forms.Application.OpenForms.OfType(Of frmTextReport)().Single(), "txtTextReport").Text
        Assert.Contains("Success: Update ID completed successfully", sReport)
        Dim pFC As IFeatureClass = m_pFWS.OpenFeatureClass("HEMOldPoints")
        Assert.Equal(-1, pFC.FindField("ID"))
        Assert.True(pFC.Fields.Field(pFC.FindField("OFFSET")).IsNullable)
        ' Each Permanent_Identifier must be a distinct braced upper-case GUID.
        Dim sIDs() As String = Rows("HEMOldPoints", "Permanent_Identifier").Split("|"c)
        Assert.Equal("1,2.5|2,2.5", Rows("HEMOldPoints", "ComID", "OFFSET"))
        Assert.All(sIDs, Sub(sID) Assert.Matches("^\{[0-9A-F-]{36}\}$", sID))
        Assert.NotEqual(sIDs(0), sIDs(1))
        ' The metadata tables are rebuilt (no _TEMP copies left) and joined by one new Meta_ProcessID.
        Assert.False(CType(m_pWS, IWorkspace2).NameExists(esriDatasetType.esriDTTable, "HEMMetadata_TEMP"))
        Dim sMetaID As String = Rows("HEMMetadata", "Meta_ProcessID")
        Assert.Matches("^\{[0-9A-F-]{36}\}$", sMetaID)
        Assert.Equal("7,old session", Rows("HEMMetadata", "DuuID", "ProcessDescription"))
        ' ComID 1 is A, the first row by ObjectID, so the link row gets sIDs(0) and the new
        ' Meta_ProcessID while DuuID 7 is kept.
        Assert.Equal("1,7," & sIDs(0) & "," & sMetaID, Rows("HEMFeatureToMetadata", "ComID", "DuuID", "Permanent_Identifier", "Meta_ProcessID"))
        Assert.Equal("old source," & sMetaID, Rows("HEMSourceCitation", "Title", "Meta_ProcessID"))
        Assert.Matches("^\{[0-9A-F-]{36}\}$", Rows("HEMSourceCitation", "Source_DatasetID"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Forms a test left open (managers, reports) are closed before the main window they may be
        ' owned by.
        CloseOpenForms()
        m_pMainWindow.Dispose()
    End Sub

End Class
