' Provides an ArcCatalog command that reverses the Convert HEM to NHD tool on a selected
' geodatabase. The Enabled property records the selected database. OnClick then validates it,
' opens HEM_EVENT_TABLES into a shared field and asks CheckForHEMConversion whether any row
' carries a HEMtoNHDDate; only after the user confirms does it call UndoConvertHEMToNHD. That
' function runs every change in one edit session. It replaces the point, line and area event
' features that have a Permanent_Identifier with their _Backup copies, then runs the metadata,
' processing-parameter, status and date-reset steps, and a failure in a checked step or an
' exception discards the whole session. Progress lines are appended to a shared summary string,
' which is shown in a report form at the end.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ADF.CATIDs
Imports System.Runtime.InteropServices


''' <summary>
''' Exposed to COM under the three GUIDs below and this ProgId so ArcCatalog can create it;
''' BaseCommand supplies the command behaviour driven by the m_ fields set in New.
''' </summary>
<ComClass(clsCmdConvertHEMtoNHDUndo.ClassId, clsCmdConvertHEMtoNHDUndo.InterfaceId, clsCmdConvertHEMtoNHDUndo.EventsId), _
ProgId("DORDEZO.clsCmdConvertHEMtoNHDUndo")> _
Public NotInheritable Class clsCmdConvertHEMtoNHDUndo
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand

    ''' <summary>
    ''' Reset on every read of Enabled and set to the selected catalog database, or left Nothing;
    ''' OnClick passes it to IsValidNHDCheckout, so it reflects the selection as of the last Enabled
    ''' read.
    ''' </summary>
    Private m_pGxDatabase As ESRI.ArcGIS.Catalog.IGxDatabase
    ''' <summary>
    ''' The hook handed to OnCreate; Enabled and OnClick both treat it as IGxApplication, and
    ''' OnClick also passes it to the report form.
    ''' </summary>
    Private m_pApp As ESRI.ArcGIS.Framework.IApplication
    ''' <summary>
    ''' Started by OnClick on each confirmed run and appended to by UndoConvertHEMToNHD as each step
    ''' finishes.
    ''' </summary>
    Private m_sSummaryText As String
    ''' <summary>
    ''' HEM_EVENT_TABLES, opened in OnClick; CheckForHEMConversion and ResetHEMtoNHDDateField read
    ''' it without opening it themselves, so they must run after OnClick has set it.
    ''' </summary>
    Private m_pHEMEventTables As ITable

#Region "COM GUIDs"
    ''' <summary>
    ''' These values identify the class, its interface and its events to COM; changing them
    ''' registers the command as a different COM class.
    ''' </summary>
    Public Const ClassId As String = "27f89e78-a4f1-4b7e-a51c-cba102e23c02"
    Public Const InterfaceId As String = "5f62fe67-9329-4794-99ef-be63dbf901e8"
    Public Const EventsId As String = "2413ce17-5bf6-40fe-a9ff-b6a14ad82d91"
#End Region

    'A creatable COM class must have a Public Sub New() 
    'with no parameters; otherwise, the class will not be 
    'registered in the COM registry and cannot be created 
    'via CreateObject.

    <ComRegisterFunction()> _
    <ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As System.Type)
        ' Runs when the assembly is registered for COM and adds the class to the ArcCatalog
        ' command category.
        ArcGISCategoryRegistration(registerType)
    End Sub


    <ComUnregisterFunction()> _
    <ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As System.Type)
        ' Runs on COM unregistration and removes the class from the same category it was added to.
        ArcGISCategoryUnregistration(registerType)
    End Sub


    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As System.Type)
        ' The doubled braces in the format string produce literal braces, so the key reads
        ' HKEY_CLASSES_ROOT\CLSID\{guid} with the type's GUID between them.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ' GxCommands is the ArcCatalog command component category; registering the CLSID key under
        ' it lets ArcCatalog list this command.
        GxCommands.Register(regKey)

    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As System.Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        GxCommands.Unregister(regKey)
    End Sub

    Public Sub New()
        MyBase.New()

        ' These BaseCommand fields give the menu category, caption, status-bar message, tooltip
        ' and unique command name.
        m_category = "HEM" 'SET PARENT SUBMENU NAME ("HEM")
        m_caption = "Rolls back the changes to the NHD dataset made by the Convert HEM to NHD tool." 'SET BUTTON/MENU STRING
        m_message = "Undo Convert HEM to NHD" 'SET STATUS BAR STRING 
        m_toolTip = "Undo Convert HEM to NHD"                 'SET TOOLTIP STRING
        m_name = "ConvertHEMtoNHDUndo"                  'SET UNIQUE NAME STRING

        Try
            ' The bitmap is read as an embedded resource named after the runtime type, here
            ' clsCmdConvertHEMtoNHDUndo.bmp; if it cannot be loaded the exception is only traced
            ' and the command is created without an image.
            Dim fName As String = Me.GetType.Name & ".bmp"
            m_bitmap = New System.Drawing.Bitmap(Me.GetType, fName)
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try

    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        ' With Option Strict Off the hook is stored without a cast; when it is Nothing, neither
        ' m_pApp nor m_enabled is touched.
        If Not hook Is Nothing Then
            m_pApp = hook

            'Disable if it is not in the ArcCatalog application
            If TypeOf hook Is IGxApplication Then
                m_enabled = True
            Else
                m_enabled = False
            End If
        End If
    End Sub

    Public Overrides Sub OnClick()
        Dim pGxApp As IGxApplication
        Dim pGxDatabase As IGxDatabase
        Dim pGxObject As IGxObject
        Dim pWorkspace As ESRI.ArcGIS.Geodatabase.IWorkspace = Nothing
        Dim pWorkspace2 As IWorkspace2
        Dim frmTextReportTemp As frmTextReport

        Try
            ' m_pGxDatabase is filled by the Enabled property, so this check uses the selection
            ' seen on the last Enabled read rather than reading it again here.
            If IsValidNHDCheckout(m_pGxDatabase) = False Then
                MsgBox("You must select a valid NHD 2.0 database.")
                Exit Sub
            End If

            pGxApp = m_pApp
            pGxObject = pGxApp.SelectedObject

            ' The selection is read again and its workspace taken; this workspace, not
            ' m_pGxDatabase, is the one every later step edits.
            If TypeOf pGxObject Is ESRI.ArcGIS.Catalog.IGxDatabase Then
                pGxDatabase = pGxObject
                pWorkspace = pGxDatabase.Workspace
            Else
                MsgBox("Must select a database.", MsgBoxStyle.Information, "HEM: Undo Convert HEM to NHD")
                Exit Sub
            End If

            Call SetHourglass(True)

            pWorkspace2 = pWorkspace
            ' Without HEM_EVENT_TABLES there is no record of a conversion, so the tool stops
            ' before anything is edited.
            If Not pWorkspace2.NameExists(esriDatasetType.esriDTTable, "HEM_EVENT_TABLES") = True Then
                MsgBox("ERROR: The HEM_EVENT_TABLES table does not exist.", MsgBoxStyle.Critical, "Convert to NHD")
                Exit Sub
            End If
            m_pHEMEventTables = GetTableByName("HEM_EVENT_TABLES", pWorkspace, "")


            Dim fieldCount As Integer
            fieldCount = m_pHEMEventTables.Fields.FieldCount()

            Dim bRTN As Boolean
            bRTN = True
            ' True means no row has a HEMtoNHDDate, so there is nothing to undo. Example: three
            ' rows with one dated give a selection count of 1, the call returns False and the run
            ' continues. The call may also add the HEMtoNHDDate field, so the table's schema can
            ' change before the user is asked to confirm.
            bRTN = CheckForHEMConversion(pWorkspace)
            If bRTN = True Then
                MsgBox("HEM data has not been converted to NHD format.", , "HEM: Undo Convert HEM to NHD")
                Exit Sub
            End If

            ' Only an explicit OK proceeds; Cancel or closing the box takes the Else branch and
            ' exits with no edits.
            If MsgBoxResult.Ok = MsgBox("IMPORTANT: This tool will undo the changes to the NHD data that you made with the Convert HEM to NHD Tool." & vbNewLine & vbNewLine & "Do you wish to proceed?", MsgBoxStyle.OkCancel) Then
                ' The summary is rebuilt from scratch here, so text from an earlier run never
                ' carries over into this report.
                m_sSummaryText = "SUMMARY OF UNDO HEM TO NHD CONVERSION"
                m_sSummaryText = m_sSummaryText & vbNewLine & "---------------------------------------------------"
                m_sSummaryText = m_sSummaryText & vbNewLine & "Undo HEM to NHD conversion started at " & Now()

                'Call the Undo ConvertHEMtoNHD function
                bRTN = UndoConvertHEMToNHD(pWorkspace)
                ' On False the edit session has already been discarded inside UndoConvertHEMToNHD,
                ' so only the cursor and a message are handled here and no report is shown.
                If bRTN = False Then
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                    MsgBox("UndoConvertHEMtoNHD main function failed!")
                    Call SetHourglass(False)
                    Exit Sub
                Else
                    MsgBox("Undo HEM to NHD conversion was successful.", , "HEM: Undo Convert HEM to NHD")
                    m_sSummaryText = m_sSummaryText & vbNewLine & "Undo HEM to NHD conversion ended at " & Now()
                End If

                ' The report form is shown modally, so OnClick does not return until it is closed.
                frmTextReportTemp = New frmTextReport
                frmTextReportTemp.Application = m_pApp
                frmTextReportTemp.txtTextReport.Text = m_sSummaryText
                frmTextReportTemp.Text = "HEM: Undo Convert HEM to NHD Summary"
                frmTextReportTemp.ShowDialog()
                frmTextReportTemp = Nothing
            Else
                Exit Sub
            End If


            Call SetHourglass(False)
            Exit Sub

        Catch ex As System.Runtime.InteropServices.COMException
            Call showErrorMessage(True, ex, "COM Error.")
            Call SetHourglass(False)
            Exit Sub
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
            Call SetHourglass(False)
            Exit Sub
        Finally
            pGxApp = Nothing
            pGxObject = Nothing
            pGxDatabase = Nothing
            pWorkspace = Nothing
            pWorkspace2 = Nothing
        End Try

    End Sub

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Try
                Dim pGxCat As ESRI.ArcGIS.CatalogUI.IGxApplication
                Dim pGxObj As IGxObject
                Dim bRTN As Boolean

                bRTN = False
                ' Cleared on every read so a database from an earlier selection never survives; it
                ' is set again only when the current selection is a database.
                m_pGxDatabase = Nothing

                'Verifies that m_const.pApp IS something
                If m_pApp Is Nothing Then
                    Return False
                End If

                'First check to make sure an NHD dataset is selected.
                If TypeOf m_pApp Is ESRI.ArcGIS.CatalogUI.IGxApplication Then
                    'also make sure in catalog
                    pGxCat = m_pApp
                    pGxObj = pGxCat.SelectedObject
                    ' Any geodatabase selection enables the command; whether it holds a valid NHD
                    ' dataset is left to IsValidNHDCheckout in OnClick.
                    If TypeOf pGxObj Is ESRI.ArcGIS.Catalog.IGxDatabase Then
                        'Finally, check to make sure you have a valid HEM dataset selected
                        m_pGxDatabase = pGxObj
                        bRTN = True
                    End If
                Else
                    ' Exit Property without a Return yields False, the Boolean default, when the
                    ' hook is not an ArcCatalog application.
                    Exit Property
                End If


                Return bRTN

            Catch ex As System.Runtime.InteropServices.COMException
                ' Errors while reading the selection disable the command instead of propagating
                ' out of the property.
                Return False
            Catch ex As Exception
                Return False
            Finally
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Returns True when HEM_EVENT_TABLES holds no row with a HEMtoNHDDate, and False when at least
    ''' one does or when an error is caught.
    ''' </summary>
    Public Function CheckForHEMConversion(ByVal pWorkspace As ESRI.ArcGIS.Geodatabase.IWorkspace) As Boolean
        Dim iSelectSetCount As Integer
        Dim pFields As IFields
        Dim pFieldsEdit As IFieldsEdit
        Dim pFieldEdit As IFieldEdit
        Dim pField As IField
        Dim pQueryFilter As IQueryFilter
        Dim pSelSet As ISelectionSet

        Try
            pFields = m_pHEMEventTables.Fields
            Dim fieldIndex As Integer = pFields.FindField("HEMtoNHDDate")
            ' The field must exist before the IS NOT NULL query below can run. A table without it
            ' gets a nullable date field added, and since every row is then null, the result is
            ' True.
            If fieldIndex = -1 Then
                'The 'HEMtoNHDDate' attribute does not exist in the HEM_EVENT_TABLES table, so create it.
                pField = New Field
                pFieldsEdit = pFields
                pFieldEdit = pField
                ' Do not change the order of the following statements - ESRI's help gives wrong info here
                pFieldEdit.Name = "HEMtoNHDDate"
                pFieldEdit.Type = esriFieldType.esriFieldTypeDate
                pFieldEdit.IsNullable = True
                m_pHEMEventTables.AddField(pField)
            End If

            pQueryFilter = New QueryFilter
            pQueryFilter.WhereClause = "HEMtoNHDDate IS NOT NULL"
            ' The hybrid selection over the filtered rows is used only for its Count, with
            ' pWorkspace passed as the selection container.
            pSelSet = m_pHEMEventTables.Select(pQueryFilter, esriSelectionType.esriSelectionTypeHybrid, esriSelectionOption.esriSelectionOptionNormal, pWorkspace)
            iSelectSetCount = pSelSet.Count
            ' Any dated row means a conversion was recorded, so False tells OnClick there is
            ' something to undo.
            If iSelectSetCount > 0 Then
                Return False
            End If

            pQueryFilter = Nothing
            pSelSet = Nothing

            Return True

        Catch ex As System.Runtime.InteropServices.COMException
            Call showErrorMessage(True, ex, "COM Error.")
            Return False
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
            Return False
        Finally
            pFields = Nothing
            pField = Nothing
            pFieldEdit = Nothing
            pFieldsEdit = Nothing
            pQueryFilter = Nothing
            pSelSet = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Clears HEMtoNHDDate on every row of HEM_EVENT_TABLES, so afterwards CheckForHEMConversion
    ''' reports the table as unconverted and OnClick refuses a second undo.
    ''' </summary>
    Private Function ResetHEMtoNHDDateField() As Boolean
        Dim cur As ICursor

        Try
            ' A null filter returns every row, and the non-recycling cursor gives each row its own
            ' object so Store can be called on it.
            cur = m_pHEMEventTables.Search(Nothing, False)
            Dim row As IRow = cur.NextRow()
            Do Until row Is Nothing
                row.Value(m_pHEMEventTables.Fields.FindField("HEMtoNHDDate")) = System.DBNull.Value
                row.Store()
                row = cur.NextRow()
            Loop
            row = Nothing

            Return True
        Catch ex As System.Runtime.InteropServices.COMException
            Call showErrorMessage(True, ex, "COM Error.")
            Return False
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
            Return False
        Finally
            cur = Nothing
            ' Forces the released cursor to be finalized now rather than at some later collection.
            GC.Collect()
        End Try
    End Function

    ''' <summary>
    ''' Receives the workspace from OnClick as IWorkspace, which Option Strict Off accepts as
    ''' IFeatureWorkspace; the same object is then used through IWorkspace, IWorkspace2 and
    ''' IWorkspaceEdit. Returns True only after StopEditing(True) has saved every step.
    ''' </summary>
    Private Function UndoConvertHEMToNHD(ByVal pFeatWorkspace As IFeatureWorkspace) As Boolean
        Dim pWorkspace As IWorkspace
        Dim pWorkspace2 As IWorkspace2
        Dim pWorkspaceEdit As IWorkspaceEdit
        Dim pFeature As IFeature
        Dim pPointEventFCBackup, pLineEventFCBackup, pAreaEventFCBackup As IFeatureClass
        Dim pPointEventFC, pLineEventFC, pAreaEventFC As IFeatureClass
        Dim pFeatureCursor As IFeatureCursor
        Dim pUpdateFeatureCursor As IFeatureCursor
        Dim pInsertPointEventFCCursor As IFeatureCursor
        Dim pInsertLineEventFCCursor As IFeatureCursor
        Dim pInsertAreaEventFCCursor As IFeatureCursor
        Dim pFeatureBuffer As IFeatureBuffer
        Dim bRTN As Boolean
        Dim pQueryFilter As IQueryFilter
        Dim pQueryFilter2 As IQueryFilter
        Dim pQueryFilter3 As IQueryFilter
        Dim pQueryFilterDelete As IQueryFilter
        Dim pQueryFilterDelete2 As IQueryFilter
        Dim pQueryFilterDelete3 As IQueryFilter

        Try
            pWorkspace = pFeatWorkspace
            pWorkspace2 = pFeatWorkspace

            ' Grab the workspace edit interface.
            pWorkspaceEdit = pFeatWorkspace
            ' Every step from A to G runs inside this one edit session and one edit operation.
            ' Either the whole undo is saved at the end, or a failed step discards it with
            ' StopEditing(False).
            pWorkspaceEdit.StartEditing(True)
            ' StartEditing(True) asks for a session with undo and redo; this single operation then
            ' spans steps A to G.
            pWorkspaceEdit.StartEditOperation()

            '******************************************************************
            ' The following code block completes Step #A of the process:
            ' Roll back changes to NHDPointEventFC
            '******************************************************************
            If pWorkspace2.NameExists(esriDatasetType.esriDTFeatureClass, "NHDPointEventFC") Then
                ' The step runs only when the main class exists; the _Backup class is opened by
                ' name alongside it without a check of its own.
                pPointEventFCBackup = GetFCByName2("NHDPointEventFC_Backup", pFeatWorkspace, "")
                pPointEventFC = GetFCByName2("NHDPointEventFC", pFeatWorkspace, "")

                'first delete all changed items from the NHDPointEventFC
                pQueryFilterDelete3 = New QueryFilterClass
                ' Only features with a Permanent_Identifier are deleted. Features where it is null
                ' stay in place, and their backup copies are not inserted again.
                pQueryFilterDelete3.WhereClause = "Permanent_Identifier is not null"
                ' A non-recycling update cursor lets DeleteFeature remove each fetched feature in
                ' turn.
                pUpdateFeatureCursor = pPointEventFC.Update(pQueryFilterDelete3, False)

                pFeature = pUpdateFeatureCursor.NextFeature
                Do Until pFeature Is Nothing
                    pUpdateFeatureCursor.DeleteFeature()
                    pFeature = pUpdateFeatureCursor.NextFeature
                Loop
                pUpdateFeatureCursor = Nothing
                System.GC.Collect()

                'then copy all the original items (with GNIS_ID) from the _Backup into the original NHD dataset
                pQueryFilter3 = New QueryFilterClass
                ' Example: 5 current features with 4 having an identifier, and a backup holding 3
                ' with one, leave 1 + 3 = 4 features after this step.
                pQueryFilter3.WhereClause = "Permanent_Identifier is not null"
                ' Only backup features with a Permanent_Identifier are copied back; the ones without
                ' one stayed in place above.
                pFeatureCursor = pPointEventFCBackup.Search(pQueryFilter3, False)
                ' Insert(True) buffers the new features, and they are written when Flush runs
                ' after the loop, so Flush must follow it.
                pInsertPointEventFCCursor = pPointEventFC.Insert(True)
                pFeature = pFeatureCursor.NextFeature
                Do Until pFeature Is Nothing
                    ' A new buffer is created for each backup feature and filled by CopyFeature
                    ' before it is inserted.
                    pFeatureBuffer = pPointEventFC.CreateFeatureBuffer
                    bRTN = CopyFeature(pFeature, pFeatureBuffer, False)
                    ' A failed copy ends the whole undo: StopEditing(False) discards the deletes
                    ' above as well, so the class is not left half emptied.
                    If bRTN = False Then
                        pWorkspaceEdit.StopEditOperation()
                        pWorkspaceEdit.StopEditing(False)
                        UndoConvertHEMToNHD = False
                        Exit Function
                    End If
                    pInsertPointEventFCCursor.InsertFeature(pFeatureBuffer)
                    pFeature = pFeatureCursor.NextFeature
                Loop

                pInsertPointEventFCCursor.Flush()
                pInsertPointEventFCCursor = Nothing
                System.GC.Collect()

                m_sSummaryText = m_sSummaryText & vbNewLine & "Completed rolling back changes to NHDPointEventFC"
            End If


            '******************************************************************
            ' The following code block completes Step #B of the process:
            ' Roll back changes to NHDLineEventFC 
            '******************************************************************
            If pWorkspace2.NameExists(esriDatasetType.esriDTFeatureClass, "NHDLineEventFC") Then
                ' Same delete-then-copy pattern as step A, applied to the line events.
                pLineEventFCBackup = GetFCByName2("NHDLineEventFC_Backup", pFeatWorkspace, "")
                pLineEventFC = GetFCByName2("NHDLineEventFC", pFeatWorkspace, "")

                'first delete all changed items from the NHDLineEventFC
                pQueryFilterDelete2 = New QueryFilterClass
                pQueryFilterDelete2.WhereClause = "Permanent_Identifier is not null"
                pUpdateFeatureCursor = pLineEventFC.Update(pQueryFilterDelete2, False)

                pFeature = pUpdateFeatureCursor.NextFeature
                Do Until pFeature Is Nothing
                    pUpdateFeatureCursor.DeleteFeature()
                    pFeature = pUpdateFeatureCursor.NextFeature
                Loop
                pUpdateFeatureCursor = Nothing
                System.GC.Collect()

                'then copy all the original items (with GNIS_ID) from the _Backup into the original NHD dataset
                pQueryFilter2 = New QueryFilterClass
                pQueryFilter2.WhereClause = "Permanent_Identifier is not null"
                pFeatureCursor = pLineEventFCBackup.Search(pQueryFilter2, False)
                pInsertLineEventFCCursor = pLineEventFC.Insert(True)
                pFeature = pFeatureCursor.NextFeature
                Do Until pFeature Is Nothing
                    pFeatureBuffer = pLineEventFC.CreateFeatureBuffer
                    bRTN = CopyFeature(pFeature, pFeatureBuffer, False)
                    If bRTN = False Then
                        pWorkspaceEdit.StopEditOperation()
                        pWorkspaceEdit.StopEditing(False)
                        UndoConvertHEMToNHD = False
                        Exit Function
                    End If
                    pInsertLineEventFCCursor.InsertFeature(pFeatureBuffer)
                    pFeature = pFeatureCursor.NextFeature
                Loop

                pInsertLineEventFCCursor.Flush()
                pInsertLineEventFCCursor = Nothing
                System.GC.Collect()

                m_sSummaryText = m_sSummaryText & vbNewLine & "Completed rolling back changes to NHDLineEventFC"
            End If

            '******************************************************************
            ' The following code block completes Step #C of the process:
            ' Roll back changes to NHDAreaEventFC 
            '******************************************************************
            If pWorkspace2.NameExists(esriDatasetType.esriDTFeatureClass, "NHDAreaEventFC") Then
                ' Same pattern for the area events. Each of steps A to C is skipped on its own
                ' when its class is absent, and a skipped class adds no summary line.
                pAreaEventFCBackup = GetFCByName2("NHDAreaEventFC_Backup", pFeatWorkspace, "")
                pAreaEventFC = GetFCByName2("NHDAreaEventFC", pFeatWorkspace, "")

                'first delete all changed items from the NHDAreaEventFC
                pQueryFilterDelete = New QueryFilterClass
                pQueryFilterDelete.WhereClause = "Permanent_Identifier is not null"
                pUpdateFeatureCursor = pAreaEventFC.Update(pQueryFilterDelete, False)

                pFeature = pUpdateFeatureCursor.NextFeature
                Do Until pFeature Is Nothing
                    pUpdateFeatureCursor.DeleteFeature()
                    pFeature = pUpdateFeatureCursor.NextFeature
                Loop
                pUpdateFeatureCursor = Nothing
                System.GC.Collect()

                'then copy all the original items (with GNIS_ID) from the _Backup into the original NHD dataset
                pQueryFilter = New QueryFilterClass
                pQueryFilter.WhereClause = "Permanent_Identifier is not null"
                pFeatureCursor = pAreaEventFCBackup.Search(pQueryFilter, False)
                pInsertAreaEventFCCursor = pAreaEventFC.Insert(True)
                pFeature = pFeatureCursor.NextFeature
                Do Until pFeature Is Nothing
                    pFeatureBuffer = pAreaEventFC.CreateFeatureBuffer
                    bRTN = CopyFeature(pFeature, pFeatureBuffer, False)
                    If bRTN = False Then
                        pWorkspaceEdit.StopEditOperation()
                        pWorkspaceEdit.StopEditing(False)
                        UndoConvertHEMToNHD = False
                        Exit Function
                    End If
                    pInsertAreaEventFCCursor.InsertFeature(pFeatureBuffer)
                    pFeature = pFeatureCursor.NextFeature
                Loop

                pInsertAreaEventFCCursor.Flush()
                pInsertAreaEventFCCursor = Nothing
                System.GC.Collect()

                m_sSummaryText = m_sSummaryText & vbNewLine & "Completed rolling back changes to NHDAreaEventFC"
            End If

            '******************************************************************
            ' The following code block completes Step #D of the process:
            ' The Metadata is searched for all references and deletes all
            ' of the metadata tables entries relating to the HEM Event Tables. 
            '******************************************************************
            bRTN = RemoveHEMMetadataToNHD(pWorkspace)
            ' A false result here also discards steps A to C, since they are still part of the
            ' unsaved edit session.
            If bRTN = False Then
                MsgBox("Delete Metadata function failed!")
                pWorkspaceEdit.StopEditOperation()
                pWorkspaceEdit.StopEditing(False)
                UndoConvertHEMToNHD = False
                Exit Function
            End If
            m_sSummaryText = m_sSummaryText & vbNewLine & "Cleaned up the NHD Metadata tables."

            '******************************************************************
            ' The following code block completes Step #E of the process:
            ' The Processing_Organization in the NHDProcessingParameters
            ' is blanked out and the HEMtoNHDData field reset back to Null
            '******************************************************************
            bRTN = UpdateNHDProcessingParameters(pWorkspace)
            ' UpdateNHDProcessingParameters returns False unless exactly one
            ' Processing_Organization row exists, so a missing or duplicated row also rolls back
            ' everything done so far.
            If bRTN = False Then
                MsgBox("UpdateNHDProcessingParameters function failed!")
                pWorkspaceEdit.StopEditOperation()
                pWorkspaceEdit.StopEditing(False)
                UndoConvertHEMToNHD = False
                Exit Function
            End If
            m_sSummaryText = m_sSummaryText & vbNewLine & "Cleaned up the NHD Processing Parameters table."

            '******************************************************************
            ' The following code block completes Step #F of the process:
            ' This deletes all of the HEM easy edit workflow steps from the
            ' NHDStatus table
            '******************************************************************
            Dim pNHDWorkflowTable As ITable
            Dim pNHDWorkflowQueryFilter As IQueryFilter

            ' Does the same work as CleanStatusTable with the same three status codes, inline
            ' inside the edit session; the RowCount check avoids calling DeleteSearchedRows when
            ' nothing matches.
            pNHDWorkflowTable = pFeatWorkspace.OpenTable("NHDStatus")
            pNHDWorkflowQueryFilter = New QueryFilter
            pNHDWorkflowQueryFilter.WhereClause = " status in (9, 10, 11) "
            If pNHDWorkflowTable.RowCount(pNHDWorkflowQueryFilter) > 0 Then
                pNHDWorkflowTable.DeleteSearchedRows(pNHDWorkflowQueryFilter)
            End If
            m_sSummaryText = m_sSummaryText & vbNewLine & "Cleaned up the NHD Status table."

            '******************************************************************
            ' The following code block completes Step #G of the process:
            ' The HEMtoNHDDate is reset to NULL in the HEM_EVENT_TABLES table
            '******************************************************************
            bRTN = ResetHEMtoNHDDateField()

            '-----------------------------------------------------------
            '  Stop Editing
            '-----------------------------------------------------------
            pWorkspaceEdit.StopEditOperation()
            ' Only this call saves the edits; every earlier exit, including the catch blocks,
            ' stops editing with False.
            pWorkspaceEdit.StopEditing(True)

            UndoConvertHEMToNHD = True

            Exit Function

        Catch ex As System.Runtime.InteropServices.COMException
            Call showErrorMessage(True, ex, "COM Error.")
            ' Any exception from a step lands here and discards the whole session with
            ' StopEditing(False), after the edit operation is stopped.
            pWorkspaceEdit.StopEditOperation()
            pWorkspaceEdit.StopEditing(False)
            UndoConvertHEMToNHD = False
            Exit Function
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
            pWorkspaceEdit.StopEditOperation()
            pWorkspaceEdit.StopEditing(False)
            UndoConvertHEMToNHD = False
            Exit Function
        Finally
            pLineEventFCBackup = Nothing
            pPointEventFCBackup = Nothing
            pAreaEventFCBackup = Nothing
            pLineEventFC = Nothing
            pPointEventFC = Nothing
            pAreaEventFC = Nothing
            pQueryFilter3 = Nothing
            pQueryFilter2 = Nothing
            pQueryFilter = Nothing
            pQueryFilterDelete3 = Nothing
            pQueryFilterDelete2 = Nothing
            pQueryFilterDelete = Nothing
            pWorkspace = Nothing
            pWorkspace2 = Nothing
            pWorkspaceEdit = Nothing
            pFeature = Nothing
            pFeatureBuffer = Nothing
            pInsertPointEventFCCursor = Nothing
            pInsertLineEventFCCursor = Nothing
            pInsertAreaEventFCCursor = Nothing
            pFeatureCursor = Nothing
            pUpdateFeatureCursor = Nothing
            ' Collecting after the references are cleared lets the released COM cursors and
            ' classes be finalized before the function returns.
            System.GC.Collect()
        End Try
    End Function

#Region "Undo ConvertHEMtoNHD Functions"
    ''' <summary>
    ''' Blanks the Processing_Organization parameter by writing a single space into its
    ''' ParameterValue. Returns True only when exactly one such row exists and is stored.
    ''' </summary>
    Private Function UpdateNHDProcessingParameters(ByVal pWorkspace As ESRI.ArcGIS.Geodatabase.IWorkspace) As Boolean
        Dim pCursor As ICursor
        Dim pQueryFilter As IQueryFilter
        Dim pRow As IRow
        Dim pSelSet As ISelectionSet
        Dim pTable As ITable

        Try
            pTable = GetTableByName("NHDProcessingParameters", pWorkspace, "")

            'Update any parameters with values
            pQueryFilter = New QueryFilter
            pQueryFilter.WhereClause = "ParameterName = 'Processing_Organization'"

            pSelSet = pTable.Select(pQueryFilter, esriSelectionType.esriSelectionTypeHybrid, esriSelectionOption.esriSelectionOptionNormal, pWorkspace)
            ' Exactly one row is required. With 0 or 2 matches nothing is written and False is
            ' returned, which makes the caller roll back the undo.
            If pSelSet.Count = 1 Then
                ' The cursor comes back through the ByRef third argument of ISelectionSet.Search.
                pSelSet.Search(Nothing, False, pCursor)
                pRow = pCursor.NextRow
                pRow.Value(pTable.Fields.FindField("ParameterValue")) = " "
                pRow.Store()
            Else
                UpdateNHDProcessingParameters = False
                Exit Function
            End If

            UpdateNHDProcessingParameters = True

        Catch ex As System.Runtime.InteropServices.COMException
            Call showErrorMessage(True, ex, "COM Error.")
            UpdateNHDProcessingParameters = False
            Exit Function
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
            UpdateNHDProcessingParameters = False
            Exit Function
        Finally
            pTable = Nothing
            pQueryFilter = Nothing
            pRow = Nothing
            pSelSet = Nothing
            pCursor = Nothing
            System.GC.Collect()
        End Try
    End Function

    ''' <summary>
    ''' Deletes NHDStatus rows whose Status is 9, 10 or 11 and returns True, also when none match; a
    ''' caught error is reported and returns False.
    ''' </summary>
    Private Function CleanStatusTable(ByVal pWorkspace As ESRI.ArcGIS.Geodatabase.IWorkspace) As Boolean
        Dim i As Integer
        Dim pFeatWorkspace As IFeatureWorkspace
        Dim pQueryFilter As IQueryFilter
        Dim pTable As ITable

        Try
            'delete the updated HEM workflow steps from the NHD Status table
            pFeatWorkspace = pWorkspace

            pTable = pFeatWorkspace.OpenTable("NHDStatus")
            'delete things with statuses of 9 (HEMtoNHDScreened), 10 (NHDChangedByHEMtoNHD) and 11 (HEMtoNHDConfirmed)
            pQueryFilter = New QueryFilter
            pQueryFilter.WhereClause = "Status in (9, 10, 11)"
            i = pTable.RowCount(pQueryFilter)

            ' DeleteSearchedRows is called only when at least one row matches the filter.
            If i > 0 Then
                pTable.DeleteSearchedRows(pQueryFilter)
            End If
            CleanStatusTable = True

        Catch ex As System.Runtime.InteropServices.COMException
            Call showErrorMessage(True, ex, "COM Error.")
            CleanStatusTable = False
            Exit Function
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
            CleanStatusTable = False
            Exit Function
        Finally
            pFeatWorkspace = Nothing
            pTable = Nothing
            pQueryFilter = Nothing
        End Try
    End Function

#End Region

End Class
