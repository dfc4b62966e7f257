' Converts HEM event tables from a string ID field to GUID text fields, after first rebuilding the
' HEM metadata tables in the same workspace. Browsing stores the chosen tracking table in
' m_pTrackTab and fills the checked list from its Event_Name column. OK then calls
' UpgradeMetaTables once and, only if that succeeds, runs the versioning and compression checks
' and UpdateID on each checked event table in list order. Every step appends text to m_sReport
' through UpdateReport, and that text is shown in a frmTextReport window at the end. Schema
' changes go through AddField, AddOffsetField and DeleteField, and the row-copy helpers must run
' between adding a field and deleting the one it replaces.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geodatabase
Imports System.Runtime.InteropServices

''' <summary>
''' Form that drives the whole conversion; all state between the browse step and the OK step lives
''' in the three fields below.
''' </summary>
Public Class frmUpdateToGUID
    ''' <summary>
    ''' Host application handed in by the caller and passed on to the report window so it can attach
    ''' to the same application.
    ''' </summary>
    Private m_pApp As IApplication
    ''' <summary>
    ''' Tracking table chosen through Browse. It is Nothing until a table is picked, and it is reset
    ''' to Nothing when the dialog is cancelled or a non-table is chosen. Its workspace and owner
    ''' decide where the metadata and event tables are looked up.
    ''' </summary>
    Private m_pTrackTab As ITable
    ''' <summary>
    ''' Text log built up during one OK run. It is overwritten with a fresh header at the start of
    ''' cmdOK_Click, so nothing carries over between runs.
    ''' </summary>
    Private m_sReport As String

    Public Property Application() As IApplication
        Get
            Return m_pApp
        End Get
        Set(ByVal Value As IApplication)
            m_pApp = Value
        End Set
    End Property

    ''' <summary>
    ''' Starts with "preserve IDs" cleared, so the default path deletes the old ID field instead of
    ''' keeping it beside the new GUID field.
    ''' </summary>
    Private Sub frmUpdateToGUID_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.chkPreserveIDs.Checked = False
    End Sub

    ''' <summary>
    ''' Closes without touching any table; the form is disposed, so it cannot be shown again.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Hide()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Runs the full conversion. It writes the header, upgrades the metadata tables once, then
    ''' processes each checked event table, and finally shows the report and closes the form.
    ''' Per-table failures are logged and the loop moves on; only a failed metadata upgrade stops
    ''' every event table.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim sName As String
        Dim bMulti As Boolean
        Dim pDS As IDataset
        Dim pEvtTab As ITable
        Dim pSQLsyntax As ISQLSyntax
        Dim pMsgBox As frmTextReport
        Dim i As Integer

        Try
            'get the table to update
            Me.m_sReport = "Update HEM Event Table ID" & vbCr & Format(Date.Now, "F") & vbCrLf & _
                            "Preserved Existing ID Values: " & Me.chkPreserveIDs.Checked & vbCrLf & vbCr & _
                            "Event Tables Processed:"
            ' pDS starts as the tracking table but is reassigned to the current event table in the
            ' file-geodatabase branch. Later iterations therefore look up tables in the workspace
            ' of the last file-geodatabase table processed.
            pDS = m_pTrackTab
            ' Every checked name is written to the report before any work begins, so the report
            ' lists the intended tables even when the metadata upgrade fails.
            For i = 0 To Me.lstTables.CheckedItems.Count - 1
                sName = Me.lstTables.CheckedItems(i).ToString
                UpdateReport("   " & sName & vbCr)
            Next
            'define the sql and workspace environments
            pSQLsyntax = pDS.Workspace
            ' ParseTableName splits a qualified name into database, owner and table parts. Only
            ' the owner is used, to qualify the event-table lookups, and it is empty where the
            ' workspace has no owners.
            Dim strName As String = pDS.Name
            Dim strTableName As String = ""
            Dim strDBName As String = ""
            Dim strOwner As String = ""
            pSQLsyntax.ParseTableName(strName, strDBName, strOwner, strTableName)

            'upgrade all of the metadata tables
            If UpgradeMetaTables(m_pTrackTab) = False Then
                ' The metadata upgrade has to succeed before any event table is converted, because
                ' UpdateID writes GUIDs into the rebuilt HEMFeatureToMetadata table. On failure
                ' the code jumps straight to the report.
                Me.UpdateReport(vbCr & " Event tables were not updated." & vbCr)
                GoTo ShowReport
            End If

            'Process each table listed in the table list box
            For i = 0 To Me.lstTables.CheckedItems.Count - 1
                ' The same zero-based index drives the progress label, so the text and the report
                ' follow the order of the checked items.
                sName = Me.lstTables.CheckedItems(i).ToString
                Me.UpdateReport(vbCr & "  Start   " & Format(Date.Now, "T") & "   Table: " & sName & vbCr)

                'get the event table
                pEvtTab = mdlShared.GetFCByName2(sName, pDS.Workspace, strOwner)
                ' A table that cannot be found is reported and skipped. CanUpgrade writes its own
                ' reason to the report when it rejects a table.
                If pEvtTab Is Nothing Then
                    Me.UpdateReport("   Error: Could not find event table: " & sName & " in workspace.")
                ElseIf CanUpgrade(pEvtTab) Then

                    Try
                        ' The compression test only runs for file geodatabases, because IsGDB is
                        ' true only for a local workspace whose factory describes itself as a file
                        ' geodatabase.
                        If IsGDB(pEvtTab) Then
                            pDS = pEvtTab
                            ' The class name object is cast to ICompressionInfo through COM
                            ' interface casting. A compressed class is rejected because new fields
                            ' cannot be added to it.
                            Dim pFCName As IFeatureClassName = pDS.FullName
                            Dim pCompressInfo As ICompressionInfo = pFCName
                            If pCompressInfo.IsCompressed Then
                                Me.UpdateReport("   Error: This GDB class is compressed. Cannot add fields to compressed data. " & vbCr & _
                                                "   Uncompress in ArcCatalog before trying to append new fields." & vbCrLf)
                                ' The jump lands on the label at the end of this table's branch,
                                ' so only this table is skipped and the loop continues with the
                                ' next name.
                                GoTo GetOut
                            End If
                            pCompressInfo = Nothing
                            pFCName = Nothing
                        End If

                        'update the GUID for this event table
                        bMulti = mdlShared.IsMultiEvent(pEvtTab)
                        If Not pEvtTab Is Nothing Then
                            ' i is zero-based, so the second of five checked tables shows
                            ' "Updating Table 2 of 5".
                            Me.lblProg.Text = "Updating Table " & i + 1 & " of " & Me.lstTables.CheckedItems.Count & "    Table: " & sName
                            Me.lblProg.Refresh()
                            ' The label is repainted and the thread then pauses for 100 ms before
                            ' the long update begins for each table.
                            System.Threading.Thread.Sleep(100)

                            ' UpdateID catches its own exceptions and shows them in message boxes,
                            ' so the catch below only sees errors raised before this call.
                            Call UpdateID(pEvtTab, bMulti)
                        End If
                    Catch ex As Exception
                        ' An error from the geodatabase or compression checks or from IsMultiEvent
                        ' is logged for this table, and the loop then goes on to the next one.
                        Me.UpdateReport("   Error: " & ex.Message & vbCr)
                    End Try
                GetOut:
                End If
            Next

            ' sName still holds the last checked name here, so a single Finish line naming that
            ' table closes the run. With nothing checked it appends an empty name.
            Me.UpdateReport("  Finish   " & Format(Date.Now, "T") & "   Table: " & sName & vbCr)

' Reached both after normal completion and through the jump taken when the metadata upgrade fails.
ShowReport:
            'show popup report window
            pMsgBox = New frmTextReport
            pMsgBox.Application = m_pApp
            pMsgBox.txtTextReport.Clear()
            pMsgBox.txtTextReport.Text = Me.m_sReport
            pMsgBox.Text = "HEM: Update HEM to Latest Format"
            ' Putting the caret at the start shows the top of the report rather than leaving all
            ' the text selected.
            pMsgBox.txtTextReport.Select(0, 0)
            ' Shown modeless, so the report window stays open after this form closes below.
            pMsgBox.Show()
            pMsgBox = Nothing
            ' Lets pending window messages run so the report can paint before this form closes.
            System.Windows.Forms.Application.DoEvents()

            'and go away
            Me.Close()
            ' Skips the error handlers, which only run if something above threw.
            Exit Sub

        Catch exCOM As COMException
            ' A COM failure anywhere outside the per-table try stops the run; no report window is
            ' shown in that case.
            mdlShared.showErrorMessage(True, exCOM, "COM Error.")
        Catch ex As Exception
            mdlShared.showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Returns whether the table may be changed. Local and file workspaces always pass, and only
    ''' remote database workspaces are checked for versioning. Any exception is logged and leaves
    ''' the function by Exit Function, which returns the Boolean default False, so the table is
    ''' skipped without a report line.
    ''' </summary>
    Private Function CanUpgrade(ByVal pEvtTab As ITable) As Boolean

        Dim pVersionedObject As IVersionedObject
        Dim pDS As IDataset

        Try
            pDS = pEvtTab
            If pDS.Workspace.Type <> esriWorkspaceType.esriRemoteDatabaseWorkspace Then
                Return True
            End If

            ' The table is cast to IVersionedObject through COM interface casting to read its
            ' versioning flag.
            pVersionedObject = pDS

            If pVersionedObject.IsRegisteredAsVersioned = True Then
                ' Versioned tables are refused because this tool deletes and adds fields and
                ' rewrites rows directly.
                Me.UpdateReport("   Error: This featureclass is versioned. Cannot run this tool on versioned data. " & vbCr & _
                                "   Unversion the data in ArcCatalog before trying to run this tool." & vbCrLf)

                Return False
            Else
                Return True
            End If

        Catch exCom As COMException
            logError(exCom)
            Exit Function
        Catch ex As Exception
            logError(ex)
            Exit Function
        Finally
            ' References are released whether the check passed, failed or threw.
            pDS = Nothing
            pVersionedObject = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Opens a catalog browse dialog for the tracking table. A valid choice is stored in
    ''' m_pTrackTab and the list is refilled; every other outcome clears both the path text box and
    ''' m_pTrackTab.
    ''' </summary>
    Private Sub cmdBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Dim pGxObjectFilter As IGxObjectFilter
        Dim pGxDialog As IGxDialog
        Dim pEnumGxO As IEnumGxObject
        Dim pGxObj As IGxObject
        Dim pGxDS As IGxDataset
        Dim pDS As IDataset

        Try
            'initialize the ArcCatalog dialog for selecting the HEM Track Table
            'set filter to only display tables for selection
            pGxObjectFilter = New GxFilterTables
            ' GxFilterTables limits the dialog to table datasets.
            pGxDialog = New GxDialog
            With pGxDialog
                .ButtonCaption = "Select"
                .ObjectFilter = pGxObjectFilter
                ' The dialog reopens at the last folder the user browsed.
                .RememberLocation = True
                .Title = "Select HEM Tracking Table"
            End With

            'if OK button selected in ArcCatalog
            Me.Hide()
            ' The form is hidden while the modal catalog dialog is open. Cancelling restores it
            ' and clears the previous choice, so OK cannot run against a stale table.
            If pGxDialog.DoModalOpen(0, pEnumGxO) = False Then
                Me.Show()
                Me.txtHEMTrack.Text = ""
                m_pTrackTab = Nothing
                Exit Sub
            End If

            'process the selected table
            Me.Show()
            ' Only the first selected object is used, even if the dialog returned several.
            pEnumGxO.Reset()
            pGxObj = pEnumGxO.Next
            ' A non-dataset object, or a dataset that is not a plain table, clears the selection
            ' and returns without filling the list.
            If TypeOf pGxObj Is GxDataset Then
                pGxDS = pGxObj
                If pGxDS.Type <> esriDatasetType.esriDTTable Then
                    Me.txtHEMTrack.Text = ""
                    m_pTrackTab = Nothing
                    Exit Sub
                End If
            Else
                Me.txtHEMTrack.Text = ""
                m_pTrackTab = Nothing
                Exit Sub
            End If

            'return the selected dataset to the form
            pDS = pGxDS.Dataset
            ' The box shows the workspace path, a colon, then the table's browse name.
            Me.txtHEMTrack.Text = pDS.Workspace.PathName & ":" & pDS.BrowseName
            ' The dataset is cast to ITable through COM interface casting. PopulateList then reads
            ' Event_Name from this table to fill the list.
            m_pTrackTab = pDS

            'populate the listbox with the tables from the track table
            PopulateList()
        Catch exCOM As COMException
            showErrorMessage(True, exCOM, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
            ' References to catalog objects are dropped on every exit path, including the early
            ' returns.
            pGxDialog = Nothing
            pGxObjectFilter = Nothing
            pEnumGxO = Nothing
            pGxObj = Nothing
            pGxDS = Nothing
            pDS = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Checks every list item; the same handler pattern as uncheck-all below.
    ''' </summary>
    Private Sub cmdSelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelAll.Click
        Try
            For i = 0 To Me.lstTables.Items.Count - 1
                Me.lstTables.SetItemChecked(i, True)
            Next
        Catch exCOM As COMException
            showErrorMessage(True, exCOM, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Clears every check mark so that no table is processed until the user picks some again.
    ''' </summary>
    Private Sub cmdUnselAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUnselAll.Click
        Try
            For i = 0 To Me.lstTables.Items.Count - 1
                Me.lstTables.SetItemChecked(i, False)
            Next
        Catch exCOM As COMException
            showErrorMessage(True, exCOM, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Converts one event table. It validates the ID field, then builds the new identifier fields
    ''' in one of two ways, and makes the OFFSET field nullable if needed. It then gives every event
    ''' row a new GUID and copies that GUID to linked M-table rows (matched by HEMTempID) and
    ''' metadata rows (matched by ComID). It ends by dropping HEMTempID. Each step writes one report
    ''' line. Most failures stop this table with Exit Sub, which can leave it half converted, so the
    ''' report lines show how far it got.
    ''' </summary>
    Private Sub UpdateID(ByVal pEvtTab As ITable, ByVal bMulti As Boolean)
        Dim pFld As IField
        Dim pCursor As ICursor
        Dim pDS As IDataset
        Dim pNewTab As ITable
        Dim pMTab As ITable
        Dim pEvtField As IField
        Dim pEvtRow As IRow
        Dim sGUID As String
        Dim sTempID As String
        Dim iCount As Integer
        Dim pSQLsyntax As ISQLSyntax
        Dim pWorkspace As IWorkspace

        Dim pTrkQF As IQueryFilter
        Dim pTrkCursor As ICursor
        Dim pTrckRow As IRow
        Dim sComID As String

        Try

            iCount = 0
            ' The owner is parsed from the event table's own name so that the metadata table is
            ' found under the same owner.
            pDS = pEvtTab
            pWorkspace = pDS.Workspace
            pSQLsyntax = pWorkspace
            Dim strName As String = pDS.Name
            Dim strTableName As String = ""
            Dim strDBName As String = ""
            Dim strOwner As String = ""
            pSQLsyntax.ParseTableName(strName, strDBName, strOwner, strTableName)
            ' Looked up after UpgradeMetaTables has run, so this is the newly built
            ' HEMFeatureToMetadata table that already has a Permanent_Identifier column.
            pNewTab = mdlShared.GetTableByName2("HEMFeatureToMetadata", pWorkspace, strOwner, False)

            ' A table that already has Permanent_Identifier is treated as converted and left
            ' alone.
            If pEvtTab.Fields.FindField("Permanent_Identifier") > 0 Then
                Me.UpdateReport("   Error: Permanent_Identifier field is already been added ." & vbCr)
                Exit Sub
            End If

            'make sure an ID field exists
            If pEvtTab.Fields.FindField("ID") < 0 Then
                ' Without an ID field there is nothing to carry over, so the table is skipped
                ' before any schema change.
                Me.UpdateReport("   Error: No ID field found." & vbCr)
                Exit Sub
            End If

            'make sure the ID field is type string
            If pEvtTab.Fields.Field(pEvtTab.Fields.FindField("ID")).Type <> esriFieldType.esriFieldTypeString Then
                ' The old ID must be text, because it is copied into the string HEMTempID field
                ' and compared as quoted text in UpdateMTabID.
                Me.UpdateReport("   Error: ID field is not type string." & vbCr)
                Exit Sub
            End If

            'delete the previous ID tags
            If Me.chkPreserveIDs.Checked = True Or bMulti = True Then
                ' HEMTempID keeps the old ID when the user preserves IDs, or when M-table rows
                ' must be relinked to event rows after ID is deleted. AddField first drops any
                ' HEMTempID left from an earlier run, so the copy starts empty.
                If AddField("HEMTempID", pEvtTab) = False Then
                    Me.UpdateReport("   Error: Could NOT add fields to input table." & vbCr)
                    Exit Sub
                Else
                    Me.UpdateReport("   Added TempID field to input table." & vbCr)
                End If

                ' The copy has to finish before the ID field can be deleted below; otherwise the
                ' old values would be lost.
                If CalcTempID(pEvtTab) = False Then
                    Me.UpdateReport("   Error: Could not calc temp IDs for table." & vbCr)
                    Exit Sub
                Else
                    Me.UpdateReport("   Calc'd TempID field for input table." & vbCr)
                End If

                ' When preserving, the original ID column stays next to the new GUID column;
                ' otherwise it is deleted only after the copy has succeeded.
                If Me.chkPreserveIDs.Checked = True Then
                    Me.UpdateReport("   Left orig ID field for input table." & vbCr)
                Else
                    If DeleteField("ID", pEvtTab) = False Then
                        Me.UpdateReport("   Error: Could not delete orig ID field for table." & vbCr)
                        Exit Sub
                    Else
                        Me.UpdateReport("   Deleted orig ID field for input table." & vbCr)
                    End If
                End If

                If AddField("Permanent_Identifier", pEvtTab) = False Then
                    Me.UpdateReport("   Error: Could NOT add new Permanent_Identifier field to input table." & vbCr)
                    Exit Sub
                Else
                    Me.UpdateReport("   Added new Permanent Identifier field to input table." & vbCr)
                End If

                ' Failing to add Feature_Permanent_Identifier is reported but does not stop the
                ' conversion, unlike the other field steps.
                If AddField("Feature_Permanent_Identifier", pEvtTab) = False Then
                    Me.UpdateReport("   Error: Could NOT add new Feature_Permanent_Identifier field to input table." & vbCr)
                Else
                    Me.UpdateReport("   Added new Feature Permanent Identifier field to input table." & vbCr)
                End If

                If bMulti = True Then
                    ' The M table gets the same temp-copy, ID-delete and Permanent_Identifier
                    ' steps. Its ID is always deleted, whatever the preserve setting, and it gets
                    ' no Feature_Permanent_Identifier.
                    pMTab = mdlShared.GetMTabForEvtFC(pEvtTab, False)
                    If AddField("HEMTempID", pMTab) = False Then
                        Me.UpdateReport("   Error: Could NOT add fields to input M table." & vbCr)
                        Exit Sub
                    Else
                        Me.UpdateReport("   Added TempID field to input M table." & vbCr)
                    End If

                    If CalcTempID(pMTab) = False Then
                        Me.UpdateReport("   Error: Could not calc temp IDs for M table." & vbCr)
                        Exit Sub
                    Else
                        Me.UpdateReport("   Calc'd TempID field for input M table." & vbCr)
                    End If

                    If DeleteField("ID", pMTab) = False Then
                        Me.UpdateReport("   Error: Could not delete orig ID field for M table." & vbCr)
                        Exit Sub
                    Else
                        Me.UpdateReport("   Deleted orig ID field for input M table." & vbCr)
                    End If

                    If AddField("Permanent_Identifier", pMTab) = False Then
                        Me.UpdateReport("   Error: Could NOT add new Permanent_Identifier field to input M table." & vbCr)
                        Exit Sub
                    Else
                        Me.UpdateReport("   Added new Permanent Identifier field to input M table." & vbCr)
                    End If

                End If

            Else
                'delete the previous ID tags
                If DeleteField("ID", pEvtTab) = False Then
                    ' On this path no temp copy is made, so the old ID values are discarded;
                    ' metadata rows are later relinked through ComID rather than ID.
                    Me.UpdateReport("   Error: Could not delete orig ID field for table." & vbCr)
                    Exit Sub
                Else
                    Me.UpdateReport("   Deleted orig ID field for input table." & vbCr)
                End If

                'replace the id field with a new GUID field
                If AddField("Permanent_Identifier", pEvtTab) = False Then
                    Me.UpdateReport("   Error: Could NOT add new Permanent_Identifier field to input table." & vbCr)
                    Exit Sub
                Else
                    Me.UpdateReport("   Added new Permanent Identifier field to input table." & vbCr)
                End If

                'replace the id field with a new GUID field
                If AddField("Feature_Permanent_Identifier", pEvtTab) = False Then
                    Me.UpdateReport("   Error: Could NOT add new Feature_Permanent_Identifier field to input table." & vbCr)
                Else
                    Me.UpdateReport("   Added new Feature Permanent Identifier field to input table." & vbCr)
                End If
            End If

            'at this point the offset needs to allow null values
            'this is a problem in lineHEM V1X
            If pEvtTab.Fields.FindField("OFFSET") > -1 Then
                ' The OFFSET field is rebuilt only when it exists and does not allow nulls.
                pFld = pEvtTab.Fields.Field(pEvtTab.Fields.FindField("OFFSET"))
                If Not pFld Is Nothing Then
                    If Not pFld.IsNullable Then
                        ' AndAlso stops at the first failed step. The order is: add a nullable
                        ' OFFSETTEMP, copy OFFSET into it, delete OFFSET, add a nullable Offset,
                        ' copy the values back, then drop OFFSETTEMP. If the second half fails,
                        ' the values survive in OFFSETTEMP, as the report says.
                        If AddOffsetField("OFFSETTEMP", pEvtTab) AndAlso CalcTempOffset(pEvtTab) AndAlso DeleteField("OFFSET", pEvtTab) Then
                            If AddOffsetField("Offset", pEvtTab) AndAlso CalcOffset(pEvtTab) Then
                                DeleteField("OFFSETTEMP", pEvtTab)
                                Me.UpdateReport("   Updated Offset field to allow null values." & vbCr)
                            Else
                                Me.UpdateReport("   Error: Could not rebuild Offset field; values kept in OFFSETTEMP." & vbCr)
                            End If
                        Else
                            Me.UpdateReport("   Error: Could not update Offset field to allow null values." & vbCr)
                        End If
                    End If
                End If
            End If

            'calc the new GUID values for the event data
            pCursor = pEvtTab.Update(Nothing, False)
            ' An update cursor over every row without recycling. Each row gets its own new GUID,
            ' so the event table's GUIDs are unique per row.
            pEvtRow = pCursor.NextRow
            While Not pEvtRow Is Nothing
                ' The same GUID value is reused below for the M-table rows and metadata rows tied
                ' to this event row.
                sGUID = mdlShared.GetNewGuid
                pEvtRow.Value(pEvtRow.Fields.FindField("Permanent_Identifier")) = sGUID
                pCursor.UpdateRow(pEvtRow)
                If bMulti = True Then
                    ' HEMTempID still holds the row's original ID, which is the only key left to
                    ' find its M-table rows after ID was deleted.
                    sTempID = pEvtRow.Value(pEvtRow.Fields.FindField("HEMTempID"))
                    ' pMTab is only assigned on the multi-event path. A failed M-table update is
                    ' reported for this row, and the loop still continues.
                    If Not Me.UpdateMTabID(sGUID, sTempID, pMTab) Then
                        Me.UpdateReport("   Error: GUID ID NOT calc'd for input M table." & vbCr)
                    End If
                End If

                'calc GUID ID for metadata records.event table ID
                'get the metadata table.
                sComID = pEvtRow.Value(pEvtRow.Fields.FindField("ComID"))
                ' ComID is placed in the where clause without quotes, so it is compared as a
                ' number. For example, ComID 12345 gives "ComID = 12345", and every metadata row
                ' with that ComID receives this row's GUID.
                pTrkQF = New QueryFilter
                pTrkQF.WhereClause = "ComID = " & sComID
                ' Update cursor on the new HEMFeatureToMetadata table, filtered to the rows for
                ' this ComID.
                pTrkCursor = pNewTab.Update(pTrkQF, False)
                pTrckRow = pTrkCursor.NextRow
                While Not pTrckRow Is Nothing
                    pTrckRow.Value(pTrckRow.Fields.FindField("Permanent_Identifier")) = sGUID
                    pTrkCursor.UpdateRow(pTrckRow)
                    pTrckRow = pTrkCursor.NextRow
                End While

                'clean up memory
                pTrkCursor = Nothing
                pTrckRow = Nothing
                pTrkQF = Nothing
                ' A garbage collection is forced after every event row so the dropped metadata
                ' cursor and row references are collected before the next query.
                System.GC.Collect()

                pEvtRow = pCursor.NextRow
            End While
            ' These lines are written once after the loop; failures inside the loop appear as
            ' separate per-row error lines.
            Me.UpdateReport("   New Permanent Identifier calc'd for input table." & vbCr)
            If bMulti = True Then Me.UpdateReport("   New Permanent Identifier calc'd for input M table." & vbCr)
            Me.UpdateReport("   New Permanent Identifier calc'd for metadata records." & vbCr)

            'clean up memory
            pEvtField = Nothing
            pEvtRow = Nothing
            pCursor = Nothing
            System.GC.Collect()

            ' HEMTempID exists only on the preserve or multi-event path, so the delete is
            ' conditional for the event table.
            If pEvtTab.Fields.FindField("HEMTempID") > -1 Then
                If DeleteField("HEMTempID", pEvtTab) = False Then
                    Me.UpdateReport("   Error: Could not delete temp ID field for table." & vbCr)
                    Exit Sub
                Else
                    Me.UpdateReport("   Deleted temp ID field for input table." & vbCr)
                End If
            End If

            ' On the multi-event path the M table always got HEMTempID, so it is deleted without a
            ' presence check.
            If bMulti = True Then
                If DeleteField("HEMTempID", pMTab) = False Then
                    Me.UpdateReport("   Error: Could not delete temp ID field for M table." & vbCr)
                    Exit Sub
                Else
                    Me.UpdateReport("   Deleted temp ID field for input M table." & vbCr)
                End If
            End If

            ' Written only when every step above reached the end without an Exit Sub or an
            ' exception.
            Me.UpdateReport("   Success: Update ID completed successfully" & vbCr)

        Catch exCOM As COMException
            ' Exceptions are shown in a message box, and the report for this table simply lacks
            ' the success line.
            showErrorMessage(True, exCOM, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Writes sGUID into Permanent_Identifier for every M-table row whose HEMTempID equals the
    ''' original ID. Single quotes are doubled, so O'Neil becomes 'O''Neil' in the filter. Returns
    ''' False on any exception without reporting; the caller writes the error line.
    ''' </summary>
    Private Function UpdateMTabID(ByVal sGUID As String, ByVal sOrigID As String, ByVal pTab As ITable) As Boolean

        Try
            'update the mtab ID
            Dim pQF As IQueryFilter = New QueryFilter
            ' The match is a quoted string comparison because HEMTempID was created as a text
            ' field.
            pQF.WhereClause = "HEMTempID = '" & Replace(sOrigID, "'", "''") & "'"
            Dim pCursor As ICursor = pTab.Update(pQF, False)
            Dim pRow As IRow = pCursor.NextRow
            While Not pRow Is Nothing
                pRow.Value(pRow.Fields.FindField("Permanent_Identifier")) = sGUID
                pCursor.UpdateRow(pRow)
                pRow = pCursor.NextRow
            End While

            'clean up memory
            pRow = Nothing
            pQF = Nothing
            pCursor = Nothing

            System.GC.Collect()

            Return True

        Catch exCOM As COMException
            Return False
        Catch ex As Exception
            Return False
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Deletes the named field and every index on it. Tables outside file geodatabases are held
    ''' under an exclusive schema lock for the change. A missing field makes FindField return -1,
    ''' the field lookup then throws, and the function returns False.
    ''' </summary>
    Private Function DeleteField(ByVal sFName As String, ByVal pTab As ITable) As Boolean

        Dim pSchemaLock As ISchemaLock
        Dim pField As IField
        Dim pIndex As IIndex
        Dim pIndexes As IIndexes
        Dim pEnumIndex As IEnumIndex

        Try
            If IsGDB(pTab) = False Then
                pSchemaLock = pTab
                pSchemaLock.ChangeSchemaLock(esriSchemaLock.esriExclusiveSchemaLock)
            End If

            ' The field object is fetched before the indexes are removed, so it still refers to
            ' the column that DeleteField removes below.
            pField = pTab.Fields.Field(pTab.Fields.FindField(sFName))

            ' Every index that includes the field is deleted before the field itself.
            pEnumIndex = pTab.Indexes.FindIndexesByFieldName(sFName)
            pEnumIndex.Reset()
            pIndex = pEnumIndex.Next
            Do Until pIndex Is Nothing
                pTab.DeleteIndex(pIndex)
                pIndex = pEnumIndex.Next
            Loop

            ' The table's field collection changes here; callers look fields up by name again
            ' instead of keeping indexes.
            pTab.DeleteField(pField)

            If IsGDB(pTab) = False Then
                pSchemaLock.ChangeSchemaLock(esriSchemaLock.esriSharedSchemaLock)
            End If

            'clean up memory
            pField = Nothing
            pSchemaLock = Nothing
            pIndex = Nothing
            pIndexes = Nothing
            pEnumIndex = Nothing

            Return True

        Catch exCOM As COMException
            Return False
        Catch ex As Exception
            Return False
        Finally
            ' Any lock taken is returned to shared on every exit, including after an exception,
            ' and errors from that downgrade are ignored.
            If Not pSchemaLock Is Nothing Then
                Try
                    pSchemaLock.ChangeSchemaLock(esriSchemaLock.esriSharedSchemaLock)
                Catch
                End Try
            End If
        End Try

    End Function

    ''' <summary>
    ''' Copies ID into HEMTempID row by row. It must run after HEMTempID is added and before ID is
    ''' deleted. A null ID cannot convert to String, so that row throws; rows already copied keep
    ''' their values and the function returns False after showing the error twice, once in a plain
    ''' box and once through showErrorMessage.
    ''' </summary>
    Private Function CalcTempID(ByVal pTab As ITable) As Boolean
        Dim pCursor As ICursor
        Dim pRow As IRow
        Dim pQF As IQueryFilter
        Dim sOrigID As String

        Try
            pCursor = pTab.Update(Nothing, False)
            pRow = pCursor.NextRow
            While Not pRow Is Nothing
                sOrigID = pRow.Value(pRow.Fields.FindField("ID"))
                pRow.Value(pRow.Fields.FindField("HEMTempID")) = sOrigID
                pCursor.UpdateRow(pRow)
                pRow = pCursor.NextRow
            End While

            'clean up memory
            pCursor = Nothing
            pRow = Nothing
            Return True

        Catch exCOM As COMException
            MsgBox(exCOM.Message)
            showErrorMessage(True, exCOM, "COM Error.")
            Return False
        Catch ex As Exception
            MsgBox(ex.Message)
            showErrorMessage(True, ex, "HEM Error")
            Return False
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Copies OFFSET into OFFSETTEMP as a Double for every row. A null OFFSET cannot convert to
    ''' Double and ends the copy with False. This is the first half of the nullable-offset rebuild
    ''' in UpdateID.
    ''' </summary>
    Private Function CalcTempOffset(ByVal pTab As ITable) As Boolean
        Dim pCursor As ICursor
        Dim pRow As IRow
        Dim pQF As IQueryFilter
        Dim Offset As Double

        Try
            pCursor = pTab.Update(Nothing, False)
            pRow = pCursor.NextRow
            While Not pRow Is Nothing
                Offset = pRow.Value(pRow.Fields.FindField("OFFSET"))
                pRow.Value(pRow.Fields.FindField("OFFSETTEMP")) = Offset
                pCursor.UpdateRow(pRow)
                pRow = pCursor.NextRow
            End While

            'clean up memory
            pCursor = Nothing
            pRow = Nothing
            Return True

        Catch exCOM As COMException
            MsgBox(exCOM.Message)
            showErrorMessage(True, exCOM, "COM Error.")
            Return False
        Catch ex As Exception
            MsgBox(ex.Message)
            showErrorMessage(True, ex, "HEM Error")
            Return False
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Copies OFFSETTEMP back into the rebuilt offset field for every row. Runs only after the new
    ''' nullable field has been added, and before OFFSETTEMP is deleted.
    ''' </summary>
    Private Function CalcOffset(ByVal pTab As ITable) As Boolean
        Dim pCursor As ICursor
        Dim pRow As IRow
        Dim pQF As IQueryFilter
        Dim Offset As Double

        Try
            pCursor = pTab.Update(Nothing, False)
            pRow = pCursor.NextRow
            While Not pRow Is Nothing
                Offset = pRow.Value(pRow.Fields.FindField("OFFSETTEMP"))
                pRow.Value(pRow.Fields.FindField("OFFSET")) = Offset
                pCursor.UpdateRow(pRow)
                pRow = pCursor.NextRow
            End While

            'clean up memory
            pCursor = Nothing
            pRow = Nothing
            Return True

        Catch exCOM As COMException
            MsgBox(exCOM.Message)
            showErrorMessage(True, exCOM, "COM Error.")
            Return False
        Catch ex As Exception
            MsgBox(ex.Message)
            showErrorMessage(True, ex, "HEM Error")
            Return False
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Adds a 40-character text field to a table or class. A leftover HEMTempID is deleted first so
    ''' the name is free; any other name that already exists makes the add throw, which returns
    ''' False after showing the error.
    ''' </summary>
    Private Function AddField(ByVal sName As String, ByVal pClass As IClass) As Boolean
        Dim pField As IField
        Dim pFieldEdit As IFieldEdit
        Dim pSchemaLock As ISchemaLock

        Try
            If sName = "HEMTempID" Then
                If pClass.Fields.FindField(sName) > -1 Then
                    DeleteField("HEMTempID", pClass)
                End If
            End If

            'create a new field
            pField = New Field
            pFieldEdit = pField
            pFieldEdit.Name = sName
            pFieldEdit.Type = esriFieldType.esriFieldTypeString
            ' Every field added through here is text of length 40; that includes the GUID fields,
            ' the temp ID and the metadata ID fields.
            pFieldEdit.Length = 40

            'add this field to the class
            pSchemaLock = pClass
            ' An exclusive schema lock is taken for the add and dropped back to shared straight
            ' afterwards.
            pSchemaLock.ChangeSchemaLock(esriSchemaLock.esriExclusiveSchemaLock)
            pClass.AddField(pField)
            pSchemaLock = pClass
            pSchemaLock.ChangeSchemaLock(esriSchemaLock.esriSharedSchemaLock)

            'clean up memory
            pSchemaLock = Nothing
            pField = Nothing
            pFieldEdit = Nothing
            Return True

        Catch exCOM As COMException
            showErrorMessage(True, exCOM, "COM Error.")
            Return False
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            Return False
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Same as AddField but creates a nullable Double, used for OFFSETTEMP and the rebuilt Offset.
    ''' A leftover OFFSETTEMP is removed first.
    ''' </summary>
    Private Function AddOffsetField(ByVal sName As String, ByVal pClass As IClass) As Boolean
        Dim pField As IField
        Dim pFieldEdit As IFieldEdit
        Dim pSchemaLock As ISchemaLock

        Try
            If sName = "OFFSETTEMP" Then
                If pClass.Fields.FindField(sName) > -1 Then
                    DeleteField("OFFSETTEMP", pClass)
                End If
            End If

            'create a new field
            pField = New Field
            pFieldEdit = pField
            pFieldEdit.Name = sName
            pFieldEdit.Type = esriFieldType.esriFieldTypeDouble
            ' Allowing nulls here is the whole point of the offset rebuild in UpdateID.
            pFieldEdit.IsNullable = True

            'add this field to the class
            pSchemaLock = pClass
            pSchemaLock.ChangeSchemaLock(esriSchemaLock.esriExclusiveSchemaLock)
            pClass.AddField(pField)
            pSchemaLock = pClass
            pSchemaLock.ChangeSchemaLock(esriSchemaLock.esriSharedSchemaLock)

            'clean up memory
            pSchemaLock = Nothing
            pField = Nothing
            pFieldEdit = Nothing
            Return True

        Catch exCOM As COMException
            showErrorMessage(True, exCOM, "COM Error.")
            Return False
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            Return False
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Refills the list with one unchecked entry per tracking-table row, taken from Event_Name in
    ''' cursor order. A name that appears on two rows appears twice. A null Event_Name fails the
    ''' string conversion, so the list keeps only the names read before it.
    ''' </summary>
    Private Sub PopulateList()
        Dim pRow As IRow
        Dim pCursor As ICursor
        Dim sName As String
        Dim pFWS As IFeatureWorkspace
        Dim pDS As IDataset

        Try
            'remove all items in the list
            Me.lstTables.Items.Clear()

            'add only event tables to the list
            pDS = m_pTrackTab
            pFWS = pDS.Workspace
            pCursor = m_pTrackTab.Search(Nothing, False)
            pRow = pCursor.NextRow
            While Not pRow Is Nothing
                sName = pRow.Value(pRow.Fields.FindField("Event_Name"))
                Me.lstTables.Items.Add(sName, False)
                pRow = pCursor.NextRow
            End While
            Me.lstTables.Refresh()

            'clean up memory
            pRow = Nothing
            pFWS = Nothing
            pDS = Nothing
            pCursor = Nothing
            System.GC.Collect()

        Catch exCOM As COMException
            mdlShared.showErrorMessage(True, exCOM, "COM Error.")
        Catch ex As Exception
            mdlShared.showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Appends text as-is; callers supply their own indentation and line breaks.
    ''' </summary>
    Private Sub UpdateReport(ByVal sStr As String)
        Try
            Me.m_sReport = Me.m_sReport & sStr
        Catch exCOM As COMException
            mdlShared.showErrorMessage(True, exCOM, "COM Error.")
        Catch ex As Exception
            mdlShared.showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' True only for a local database workspace whose factory description, upper-cased, is "FILE
    ''' GEODATABASE". Other local types return False. Non-local workspaces fall out of the If with
    ''' no Return and get the default False. On an exception the error is shown and False is
    ''' returned.
    ''' </summary>
    Private Function IsGDB(ByVal pClass As IClass) As Boolean
        Dim pDS As IDataset

        Try
            pDS = pClass
            If pDS.Workspace.Type = esriWorkspaceType.esriLocalDatabaseWorkspace Then
                If UCase(pDS.Workspace.WorkspaceFactory.WorkspaceDescription(False)) = "FILE GEODATABASE" Then
                    Return True
                Else
                    Return False
                End If
            End If
        Catch exCOM As COMException
            mdlShared.showErrorMessage(True, exCOM, "COM Error.")
            Return False
        Catch ex As Exception
            mdlShared.showErrorMessage(True, ex, "HEM Error")
            Return False
        Finally
            pDS = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the three HEM metadata tables in the tracking table's workspace. It adds any
    ''' missing ID fields and fills Meta_ProcessID and Source_DatasetID, renames the old tables to
    ''' _TEMP, creates a new set, copies every row across by field name, then deletes the _TEMP
    ''' tables. Returns False if any copy or step throws, in which case the _TEMP tables and new
    ''' tables may both remain.
    ''' </summary>
    Private Function UpgradeMetaTables(ByVal pTrackTab As ITable) As Boolean
        Dim pFld As IField
        Dim pFE As IFieldEdit
        Dim pSchLock As ISchemaLock
        Dim pDS As IDataset
        Dim pSourceCiteTab As ITable
        Dim pNewTab As ITable
        Dim pTempTab As ITable
        Dim pMetaTab As ITable
        Dim pFeatToMetaTab As ITable
        Dim pSQLsyntax As ISQLSyntax
        Dim pWorkspace As IWorkspace

        Try
            'get ID fields for metadata tables
            pDS = pTrackTab
            pWorkspace = pDS.Workspace
            pSQLsyntax = pWorkspace
            Dim strName As String = pDS.Name
            Dim strTableName As String = ""
            Dim strDBName As String = ""
            Dim strOwner As String = ""
            pSQLsyntax.ParseTableName(strName, strDBName, strOwner, strTableName)

            'if the track table does not already have the field, add a field for the the track table
            'to record the date the HEM Metadata Tables were upgraded. 
            'This field is required for HEM 2.0+ to determine if the HEM Metadata Tables have been upgraded or not.
            If pTrackTab.Fields.FindField("HEMTONHDDATE") < 0 Then
                ' The HEMTONHDDATE date column is added only when missing; this method creates it
                ' but writes no value into it.
                pFld = New Field
                pFE = pFld
                With pFE
                    .Name = "HEMTONHDDATE"
                    .Type = esriFieldType.esriFieldTypeDate
                End With

                'add this field to the class
                pSchLock = pTrackTab
                pSchLock.ChangeSchemaLock(esriSchemaLock.esriExclusiveSchemaLock)
                pTrackTab.AddField(pFld)
                pSchLock = pTrackTab
                pSchLock.ChangeSchemaLock(esriSchemaLock.esriSharedSchemaLock)

                pSchLock = Nothing
                pFld = Nothing
                pFE = Nothing
            End If

            'at this point, the metadata tables have already been updated to HEM 2.0+ format
            'get current metadata tables and assign to module level variables
            'need to do this otherwise these table vars are NOTHING
            pFeatToMetaTab = mdlShared.GetTableByName2("HEMFeatureToMetadata", pWorkspace, strOwner, False)
            ' All three tables are looked up under the tracking table's owner.
            pMetaTab = mdlShared.GetTableByName2("HEMMetadata", pWorkspace, strOwner, False)
            pSourceCiteTab = mdlShared.GetTableByName2("HEMSourceCitation", pWorkspace, strOwner, False)

            'for the metadata tables add a Meta_ProcessID field which joins the HEMMetadata table to the HEMFeatureToMetadata table
            'for the Source Citation tables add a Meta_ProcessID and Source_DatasetID field
            'the Meta_ProcessID is used to join to the HEMMetadata table
            'the Source_DatasetID is just a copy from the old DuuID field due to MN changing field name from DuuID to Source_DatasetID
            If pMetaTab.Fields.FindField("Meta_ProcessID") < 0 Then AddField("Meta_ProcessID", pMetaTab)
            ' Each ID field is added only when missing, so a table that already has it is left as
            ' it is. AddField's result is not checked here.
            If pSourceCiteTab.Fields.FindField("Source_DatasetID") < 0 Then AddField("Source_DatasetID", pSourceCiteTab)
            If pSourceCiteTab.Fields.FindField("Meta_ProcessID") < 0 Then AddField("Meta_ProcessID", pSourceCiteTab)

            If pFeatToMetaTab.Fields.FindField("Permanent_Identifier") < 0 Then AddField("Permanent_Identifier", pFeatToMetaTab)
            If pFeatToMetaTab.Fields.FindField("Meta_ProcessID") < 0 Then AddField("Meta_ProcessID", pFeatToMetaTab)

            'update the DuuiD (old field name) and Source_DatasetID (New Field name) in the FC2META table so both fields are populated.
            ' (needed for backwards compatability of old metadata in geosucsre viewers with metadata template.)
            UpdateRelatedMetaIDs(pWorkspace, pFeatToMetaTab, pMetaTab, pSourceCiteTab)

            'rename the current metadata tables by append _TEMP
            pSchLock = pFeatToMetaTab
            ' Each rename runs under an exclusive schema lock, which is dropped to shared right
            ' after, so the original names are free for the new tables.
            pSchLock.ChangeSchemaLock(esriSchemaLock.esriExclusiveSchemaLock)
            pDS = pFeatToMetaTab
            ' After renaming, pFeatToMetaTab still refers to the same table, now named
            ' HEMFTR2META_TEMP, which is why it serves as the copy source below.
            pDS.Rename("HEMFTR2META_TEMP")
            pSchLock.ChangeSchemaLock(esriSchemaLock.esriSharedSchemaLock)

            pSchLock = Nothing
            pSchLock = pMetaTab
            pSchLock.ChangeSchemaLock(esriSchemaLock.esriExclusiveSchemaLock)
            pDS = pMetaTab
            pDS.Rename("HEMMetadata_TEMP")
            pSchLock.ChangeSchemaLock(esriSchemaLock.esriSharedSchemaLock)

            pSchLock = Nothing
            pSchLock = pSourceCiteTab
            pSchLock.ChangeSchemaLock(esriSchemaLock.esriExclusiveSchemaLock)
            pDS = pSourceCiteTab
            pDS.Rename("HEMSourceCitation_TEMP")
            pSchLock.ChangeSchemaLock(esriSchemaLock.esriSharedSchemaLock)

            pSchLock = Nothing
            Me.UpdateReport("     Renamed existing metadata tables with '_TEMP'." & vbCr)

            'create a complete set of metadata tables.
            'this function will create all metadata tables and populate them with current field aliases
            mdlShared.CreateMetadataTableSet(pWorkspace, pFeatToMetaTab)
            ' At this point the new empty tables exist under the original names.
            Me.UpdateReport("     Created new metadata tables with correct schema and field order." & vbCr)

            'copy the metadata table values to the new format metadata tables
            pTempTab = pFeatToMetaTab
            ' pTempTab is the renamed old table, and pNewTab is the freshly created table with the
            ' original name.
            pDS = pTempTab
            ' The m_HEMDict entry under each table name is removed right before the new table of
            ' that name is fetched, so the fetch is not tied to the table just renamed.
            mdlShared.m_HEMDict.Remove("HEMFeatureToMetadata")
            pNewTab = mdlShared.GetTableByName2("HEMFeatureToMetadata", pWorkspace, strOwner, False)
            ' A failed copy returns at once, before any _TEMP table is deleted, so the old rows
            ' are still available.
            If ReOrderMetaFields(pTempTab, pNewTab) = True Then
                Me.UpdateReport("     Populated new metadata tables with rows and values." & vbCr)
            Else
                Me.UpdateReport("     ERROR: Populating new metadata tables with rows and values." & vbCr)
                Return False
            End If

            pTempTab = pMetaTab
            pDS = pTempTab
            mdlShared.m_HEMDict.Remove("HEMMetadata")
            pNewTab = mdlShared.GetTableByName2("HEMMetadata", pWorkspace, strOwner, False)
            If ReOrderMetaFields(pTempTab, pNewTab) = True Then
                Me.UpdateReport("     Populated new metadata tables with rows and values." & vbCr)
            Else
                Me.UpdateReport("     ERROR: Populating new metadata tables with rows and values." & vbCr)
                Return False
            End If

            pTempTab = pSourceCiteTab
            pDS = pTempTab
            mdlShared.m_HEMDict.Remove("HEMSourceCitation")
            pNewTab = mdlShared.GetTableByName2("HEMSourceCitation", pWorkspace, strOwner, False)
            If ReOrderMetaFields(pTempTab, pNewTab) = True Then
                Me.UpdateReport("     Populated new metadata tables with rows and values." & vbCr)
            Else
                Me.UpdateReport("     ERROR: Populating new metadata tables with rows and values." & vbCr)
                Return False
            End If

            'delete old metadata tables
            pDS = pFeatToMetaTab : pDS.Delete()
            ' The old tables are deleted only after all three copies succeeded.
            pDS = pMetaTab : pDS.Delete()
            pDS = pSourceCiteTab : pDS.Delete()
            Me.UpdateReport("     Deleted '_TEMP' metadata tables." & vbCr)

            Me.UpdateReport(vbCr & " Updated HEM Metadata Tables. " & vbCr)
            Return True

        Catch exCOM As COMException
            ' Any exception leaves the tables in whatever state the failed step reached; the
            ' report line tells the user the event tables were not converted.
            mdlShared.logError(exCOM)
            Me.UpdateReport(vbCr & " Unable to update HEM Metadata Tables. " & vbCr)
            Return False
        Catch ex As Exception
            mdlShared.logError(ex)
            Me.UpdateReport(vbCr & " Unable to update HEM Metadata Tables. " & vbCr)
            Return False
        Finally
            ' Only local references are released; the tables themselves are not closed or rolled
            ' back here.
            pDS = Nothing
            pSourceCiteTab = Nothing
            pMetaTab = Nothing
            pFeatToMetaTab = Nothing
            pDS = Nothing
            pWorkspace = Nothing
            pSQLsyntax = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Copies every row of the old table into the new one by field name, skipping the ObjectID. The
    ''' old SOURCESCALEDENOMINATION column maps to SOURCESCALEDENOMINATOR when the new table has it.
    ''' Any other old field the new table lacks makes FindField return -1, the assignment throws,
    ''' and the copy stops with False.
    ''' </summary>
    Private Function ReOrderMetaFields(ByVal pOrigTab As ITable, ByVal pNewTab As ITable) As Boolean

        Dim pCursor As ICursor
        Dim pRowB As IRowBuffer
        Dim pOrigRow As IRow
        Dim pInsCursor As ICursor
        Dim pFld As IField
        Dim sName As String
        Dim lFldCnt As Integer = 0
        Dim lActCnt As Long
        Dim sFieldName As String = ""

        Try
            'open the insert cursor
            pInsCursor = pNewTab.Insert(False)

            'determine the number of rows in the original table
            'open a search cursor on original table
            pCursor = pOrigTab.Search(Nothing, False)
            ' A non-recycling search cursor; rows are read one at a time and each becomes one new
            ' row.
            pOrigRow = pCursor.NextRow

            'go through each row in the original table and get the value
            While Not pOrigRow Is Nothing
                'create an insert row buffer
                pRowB = pNewTab.CreateRowBuffer

                'for each of the field name in the new class format
                'look for that field name in the old class
                For lFldCnt = 0 To pOrigRow.Fields.FieldCount - 1
                    'get the field name from the original field
                    If pOrigRow.Fields.Field(lFldCnt).Type <> esriFieldType.esriFieldTypeOID Then
                        ' The ObjectID is skipped because the new table assigns its own, so new
                        ' rows can get different ObjectIDs from the old ones.
                        sFieldName = pOrigRow.Fields.Field(lFldCnt).Name

                        ' The comparison is upper-cased so any letter case of the old name
                        ' matches. If the new table has no SOURCESCALEDENOMINATOR, the value is
                        ' dropped and no error is raised.
                        If sFieldName.ToUpper = "SOURCESCALEDENOMINATION" Then
                            'copy the value from the old row to the new row
                            If pRowB.Fields.FindField("SOURCESCALEDENOMINATOR") > -1 Then
                                pRowB.Value(pRowB.Fields.FindField("SOURCESCALEDENOMINATOR")) = pOrigRow.Value(pOrigRow.Fields.FindField(sFieldName))
                            End If
                        Else
                            ' The value is written to the field of the same name in the new
                            ' buffer.
                            pRowB.Value(pRowB.Fields.FindField(sFieldName)) = pOrigRow.Value(pOrigRow.Fields.FindField(sFieldName))
                        End If
                    End If
                Next

                'Insert the row
                pInsCursor.InsertRow(pRowB)

                'flush the insert cursor
                lActCnt = System.Math.DivRem(lFldCnt + 1, 100L, lActCnt)
                If lActCnt > 0 Then
                    pInsCursor.Flush()
                    lActCnt = 0
                End If

                pOrigRow = pCursor.NextRow
            End While

            ' Success means every source row was inserted.
            Return True

        Catch exCOM As COMException
            mdlShared.logError(exCOM)
            Me.UpdateReport(vbCr & " Unable to reorder HEM Metadata Tables. " & vbCr)
            Return False
        Catch ex As Exception
            mdlShared.logError(ex)
            Me.UpdateReport(vbCr & " Unable to reorder HEM Metadata Tables. " & vbCr)
            Return False
        Finally
            ' The references are released and a collection is forced on every exit path.
            pOrigRow = Nothing
            pRowB = Nothing
            pInsCursor = Nothing
            pCursor = Nothing
            System.GC.Collect()
        End Try

    End Function

    ''' <summary>
    ''' Gives each HEMMetadata row that has a null or empty Meta_ProcessID a new GUID. That GUID is
    ''' copied into the source-citation and feature-to-metadata rows that share the metadata row's
    ''' DUUID. Afterwards, blank Source_DatasetID values get their own fresh GUIDs. Metadata rows
    ''' that already had a Meta_ProcessID are not selected, so their related rows keep what they
    ''' have. Returns False on an exception; the caller does not check the result.
    ''' </summary>
    Private Function UpdateRelatedMetaIDs(ByVal pWorkspace As IWorkspace, ByVal pFeat2MetaTab As ITable, _
                                          ByVal pMetadataTab As ITable, ByVal pSrcCiteTab As ITable)
        Dim pCursor As ICursor
        Dim pQF As IQueryFilter
        Dim pRow As IRow
        Dim pMetaFacTab As ITable
        Dim pMetaFacCursor As ICursor
        Dim pMetaFacQF As IQueryFilter
        Dim pMetaFacRow As IRow
        Dim pThemeTab As ITable
        Dim pThemeCursor As ICursor
        Dim pThemeQF As IQueryFilter
        Dim pThemeRow As IRow
        Dim pEvtTab As ITable
        Dim pEvtCursor As ICursor
        Dim pEvtQF As IQueryFilter
        Dim pEvtRow As IRow
        Dim pMetaTab As ITable
        Dim pMetaCursor As ICursor
        Dim pMetaQF As IQueryFilter
        Dim pMetaRow As IRow
        Dim sGUID As String
        Dim sDUUID As String
        Dim sMetaID As String
        Dim sSrcID As String
        Dim sPentID As String

        Try
            pMetaQF = New QueryFilter
            ' Both null and empty text count as missing, and the branches below handle each case.
            pMetaQF.WhereClause = "Meta_ProcessID is null or Meta_ProcessID = ''"
            pMetaCursor = pMetadataTab.Update(pMetaQF, False)
            pMetaRow = pMetaCursor.NextRow
            While Not pMetaRow Is Nothing
                'create a new Meta_ProcessID GUID for metadata table
                sGUID = mdlShared.GetNewGuid
                ' Null has to be tested first, because comparing a DBNull value with "" would not
                ' be a plain string comparison.
                If IsDBNull(pMetaRow.Value(pMetaRow.Fields.FindField("Meta_ProcessID"))) = True Then
                    pMetaRow.Value(pMetaRow.Fields.FindField("Meta_ProcessID")) = sGUID
                    pMetaCursor.UpdateRow(pMetaRow)
                ElseIf pMetaRow.Value(pMetaRow.Fields.FindField("Meta_ProcessID")) = "" Then
                    pMetaRow.Value(pMetaRow.Fields.FindField("Meta_ProcessID")) = sGUID
                    pMetaCursor.UpdateRow(pMetaRow)
                End If

                'update the source citation Meta_ProcessID using the DuuID field to key into the source citation table
                sDUUID = pMetaRow.Value(pMetaRow.Fields.FindField("DUUID"))
                ' DUUID is placed in the filter without quotes, so it is compared as a number; a
                ' DUUID of 17 gives "DuuID = 17". A null DUUID fails the string conversion and
                ' ends the whole method through the catch.
                pQF = New QueryFilter
                pQF.WhereClause = "DuuID = " & sDUUID
                pCursor = pSrcCiteTab.Update(pQF, False)
                pRow = pCursor.NextRow
                While Not pRow Is Nothing
                    pRow.Value(pRow.Fields.FindField("Meta_ProcessID")) = sGUID
                    pCursor.UpdateRow(pRow)
                    pRow = pCursor.NextRow
                End While

                'clean up
                pCursor = Nothing
                pRow = Nothing
                pQF = Nothing
                System.GC.Collect()

                'update the FC2META DuuID
                pEvtQF = New QueryFilter
                ' The same DUUID key links feature-to-metadata rows, so all three tables share one
                ' Meta_ProcessID per metadata record.
                pEvtQF.WhereClause = "DuuID = " & sDUUID
                pEvtCursor = pFeat2MetaTab.Update(pEvtQF, False)
                pEvtRow = pEvtCursor.NextRow
                While Not pEvtRow Is Nothing
                    pEvtRow.Value(pEvtRow.Fields.FindField("Meta_ProcessID")) = sGUID
                    pEvtCursor.UpdateRow(pEvtRow)
                    pEvtRow = pEvtCursor.NextRow
                End While

                'clean up
                pEvtCursor = Nothing
                pEvtRow = Nothing
                pEvtQF = Nothing
                System.GC.Collect()

                ' The next metadata row is read only after both related tables are updated for
                ' this one.
                pMetaRow = pMetaCursor.NextRow
            End While

            'clean up
            pMetaCursor = Nothing
            pMetaRow = Nothing
            pMetaQF = Nothing
            ' After this collection, UpdateMetaIDs fills each blank Source_DatasetID in the
            ' source-citation table with its own new GUID.
            System.GC.Collect()

            'at this point the metadata guid has been herded
            'now update the oldid with the new id
            UpdateMetaIDs(pSrcCiteTab, "Source_DatasetID")

        Catch exCOM As COMException
            ' A failure can leave some metadata rows with new GUIDs and others untouched, because
            ' updates are written row by row.
            mdlShared.logError(exCOM)
            Me.UpdateReport(vbCr & " Unable to update HEM Metadata ID Values. " & vbCr)
            Return False
        Catch ex As Exception
            mdlShared.logError(ex)
            Me.UpdateReport(vbCr & " Unable to update HEM Metadata ID Values. " & vbCr)
            Return False
        Finally
            ' Every local is cleared and a collection forced, whether the method succeeded or
            ' failed.
            pRow = Nothing
            pEvtRow = Nothing
            pMetaRow = Nothing
            pMetaFacRow = Nothing
            pThemeRow = Nothing
            pRow = Nothing
            pCursor = Nothing
            pEvtCursor = Nothing
            pMetaCursor = Nothing
            pMetaFacCursor = Nothing
            pThemeCursor = Nothing
            pQF = Nothing
            pEvtQF = Nothing
            pMetaQF = Nothing
            pMetaFacQF = Nothing
            pThemeQF = Nothing
            sGUID = Nothing
            sDUUID = Nothing
            sMetaID = Nothing
            sSrcID = Nothing
            sPentID = Nothing
            pEvtTab = Nothing
            pMetaTab = Nothing
            pMetaFacTab = Nothing
            pThemeTab = Nothing
            System.GC.Collect()
        End Try
    End Function

    ''' <summary>
    ''' Fills the named field with GUIDs on the rows chosen by strWhere, or on the rows where the
    ''' field is null or empty when strWhere is blank. Returns False without touching anything if
    ''' the field does not exist.
    ''' </summary>
    Private Function UpdateMetaIDs(ByVal pTab As ITable, ByVal strFldName As String, Optional ByVal strWhere As String = "", Optional ByVal strUseThisGUID As String = "") As Boolean
        Dim pCursor As ICursor
        Dim pQF As IQueryFilter
        Dim pRow As IRow
        Dim sGUID As String

        If pTab.Fields.FindField(strFldName) < 0 Then
            Return False
        End If

        Try
            pQF = New QueryFilter
            ' For example, "Source_DatasetID" gives "Source_DatasetID is null or Source_DatasetID
            ' = ''".
            If strWhere = "" Then strWhere = strFldName & " is null or " & strFldName & " = ''"
            pQF.WhereClause = strWhere
            pCursor = pTab.Update(pQF, False)
            pRow = pCursor.NextRow
            While Not pRow Is Nothing
                ' A supplied GUID is written to every matched row; otherwise each row gets its own
                ' new value.
                If strUseThisGUID <> "" Then
                    sGUID = strUseThisGUID
                Else
                    sGUID = mdlShared.GetNewGuid
                End If

                ' Only null or empty values are overwritten, so a custom strWhere that matches
                ' rows with values leaves those values alone.
                If IsDBNull(pRow.Value(pRow.Fields.FindField(strFldName))) = True Then
                    pRow.Value(pRow.Fields.FindField(strFldName)) = sGUID
                    pCursor.UpdateRow(pRow)
                ElseIf pRow.Value(pRow.Fields.FindField(strFldName)) = "" Then
                    pRow.Value(pRow.Fields.FindField(strFldName)) = sGUID
                    pCursor.UpdateRow(pRow)
                End If
                pRow = pCursor.NextRow
            End While

            'clean up
            pCursor = Nothing
            pRow = Nothing
            pQF = Nothing
            System.GC.Collect()

            ' True means the cursor ran to the end; it does not say how many rows changed.
            Return True

        Catch exCOM As COMException
            mdlShared.logError(exCOM)
            Me.UpdateReport(vbCr & " Unable to update HEM Metadata ID Values. " & vbCr)
            Return False
        Catch ex As Exception
            mdlShared.logError(ex)
            Me.UpdateReport(vbCr & " Unable to update HEM Metadata ID Values. " & vbCr)
            Return False
        Finally
            pCursor = Nothing
            pRow = Nothing
            pQF = Nothing
            sGUID = Nothing
        End Try
    End Function


End Class
