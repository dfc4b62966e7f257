' Turns the selected features of a flowline layer into line events in the event featureclass
' chosen in the edit-target combo box. OnClick checks the inputs and collects the unique ReachCode
' values of the selection. For each reach it either builds one geometry for the whole reach, or
' walks the reach's features one at a time. It hands each geometry to CreateEvtFromRtGeom, or to
' UpdateEvtFromRtGeom when a whole-reach update is requested. The fields m_sReach, m_dFromM and
' m_dToM carry the current reach and its ordered measures into those methods, so they must be set
' before each call. For event classes with a _Multi version, a row is also written to the
' companion M table.
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem.UID
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI

''' <summary>
''' The three GUID constants below give this command its COM identity, and the ProgId is the name it
''' is created by. Changing any of them registers it as a different command.
''' </summary>
<ComClass(clsCmdImportSelFlowlines.ClassId, clsCmdImportSelFlowlines.InterfaceId, clsCmdImportSelFlowlines.EventsId), _
 System.Runtime.InteropServices.ProgId("DORDEZO.clsCmdImportSelFlowlines")> _
Public NotInheritable Class clsCmdImportSelFlowlines
    Inherits BaseCommand

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Runs when the assembly is registered for COM and places the class in the ArcMap commands
    ''' category, so ArcMap can list it as a command.
    ''' </summary>
    <System.Runtime.InteropServices.ComRegisterFunction()> _
    <System.Runtime.InteropServices.ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support.
        ArcGISCategoryRegistration(registerType)

        'Add any COM registration code after the ArcGISCategoryRegistration() call.

    End Sub
    ''' <summary>
    ''' Mirror of RegisterFunction; removes the class from the ArcMap commands category when the
    ''' assembly is unregistered.
    ''' </summary>
    <System.Runtime.InteropServices.ComUnregisterFunction()> _
    <System.Runtime.InteropServices.ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support.
        ArcGISCategoryUnregistration(registerType)

        'Add any COM unregistration code after the ArcGISCategoryUnregistration() call.

    End Sub
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The doubled braces in the format string produce literal braces, giving a key such as
        ' HKEY_CLASSES_ROOT\CLSID\{0df50762-0a0a-422e-9425-6e7969abdef9}.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Register(regKey)
    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Unregister(regKey)
    End Sub

#End Region
    ''' <summary>
    ''' Host application captured in OnCreate; it supplies the document, the status bar and the
    ''' editor extension lookup.
    ''' </summary>
    Private m_application As ESRI.ArcGIS.Framework.IApplication
    ''' <summary>
    ''' Editor extension found in OnCreate. Enabled and every edit operation depend on it, so
    ''' OnCreate must have run in ArcMap first.
    ''' </summary>
    Private m_pEditor As ESRI.ArcGIS.Editor.IEditor
    ''' <summary>
    ''' Reach code of the reach or feature being imported; read by CreateEvtFromRtGeom and
    ''' UpdateEvtFromRtGeom and cleared after each reach.
    ''' </summary>
    Private m_sReach As String
    ''' <summary>
    ''' Lower measure of the current geometry; OnClick swaps the end-point measures so this is never
    ''' greater than m_dToM when both are numbers.
    ''' </summary>
    Private m_dFromM As Double
    Private m_dToM As Double
    ''' <summary>
    ''' Target event featureclass, resolved again on every click from the edit-target combo box.
    ''' </summary>
    Private m_pEvtFC As IFeatureClass
    ''' <summary>
    ''' M table paired with a _Multi event class. It can be Nothing while m_bIsMulti is True; in
    ''' that case no M rows are written.
    ''' </summary>
    Private m_pMTab As ITable
    ''' <summary>
    ''' Set when the target is a _Multi event class. It selects FReachCode/TReachCode instead of
    ''' ReachCode and enables M table writes. It is reset at the start of each click.
    ''' </summary>
    Private m_bIsMulti As Boolean
    Private m_sSrcFeatID As String = ""

#Region "COM GUIDs"
    Public Const ClassId As String = "0df50762-0a0a-422e-9425-6e7969abdef9"
    Public Const InterfaceId As String = "78a76f94-13b3-4f82-a267-a6da5cef6bab"
    Public Const EventsId As String = "837bcda4-048d-4826-a7bf-f5cb8203cedb"
#End Region


    ''' <summary>
    ''' Sets the captions shown by ArcMap. A missing icon only writes a trace line, so the command
    ''' still loads without a bitmap.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        m_category = ""
        m_caption = "Import Selected Flowlines"
        m_message = "Import Selected Flowlines"
        m_toolTip = "Import Selected Flowlines"
        m_name = "ImpSelFlowlines"

        Try
            'Add Bitmap, for normal and disabled icon
            Dim bmpName As String = "imgHEMImportFlowlines.bmp"
            ' Reads the bitmap as an embedded resource located relative to this type, so the
            ' resource name must match bmpName exactly.
            m_bitmap = New System.Drawing.Bitmap(Me.GetType(), bmpName)

        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

#Region "Overridden Class Methods"
    ''' <summary>
    ''' True only while an edit session is open. If m_pEditor is Nothing, the exception is swallowed
    ''' and the getter ends without a Return, which yields False.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Try
                If m_pEditor.EditState = esriEditState.esriStateNotEditing Then Return False
                Return True
            Catch ex1 As System.Runtime.InteropServices.COMException
            Catch ex2 As Exception
            Finally
            End Try
        End Get
    End Property

    ''' <summary>
    ''' The hook is the host application. Only an ArcMap host enables the command and looks up the
    ''' editor extension by CLSID, casting the result to IEditor.
    ''' </summary>
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then
            m_application = hook
            If TypeOf hook Is ESRI.ArcGIS.ArcMapUI.IMxApplication Then
                m_enabled = True
                Dim pUID As UID = New UIDClass
                pUID.Value = "{F8842F20-BB23-11D0-802B-0000F8037368}"
                m_pEditor = CType(m_application.FindExtensionByCLSID(pUID), IEditor)
            Else : m_enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs the whole import: validation, grouping by reach, event creation or update per reach, a
    ''' map refresh, and then the summary report.
    ''' </summary>
    Public Overrides Sub OnClick()
        Try
            Dim lCount As Long
            Dim lCountBad As Long
            Dim lNullMeas As Long
            Dim dTemp As Double
            Dim pData As IDataset
            Dim pEnumerator As System.Collections.IEnumerator
            Dim pDStatistics As IDataStatistics
            Dim pFeatureLayer As IFeatureLayer
            Dim pFeatureSelection As IFeatureSelection
            Dim pFeatureCursor As IFeatureCursor
            Dim pFLine As IFeature
            Dim pPolyline As IPolyline
            Dim pMxDoc As IMxDocument
            Dim pQf As IQueryFilter
            Dim pReachArray As IStringArray
            Dim pWorkspace As IWorkspace

            ' When sync QC is off, a metadata ID table must be found for the edit workspace;
            ' otherwise the command quits without a message.
            If mdlShared.SyncQCIsOn = False Then
                If mdlShared.GetMetadataIDTable(EditWorkspace) Is Nothing Then Exit Sub
            End If

            pFeatureCursor = Nothing
            pQf = New QueryFilter
            pReachArray = New StrArray
            pMxDoc = m_application.Document
            lCount = 0
            lCountBad = 0
            lNullMeas = 0

            m_bIsMulti = False
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            ' Open ComIDs from an NHD flowline Layer
            pFeatureLayer = GetLayerFromTOC("ROUTE", "", Nothing)
            If pFeatureLayer Is Nothing Then

                pFeatureLayer = pMxDoc.SelectedLayer
                If Not TestInputs(pMxDoc) Then Exit Sub

            End If

            ' An invalid layer has a broken data source, so its selection cannot be read.
            If Not pFeatureLayer.Valid Then

                MsgBox("Selected Flowline layer is not valid.", _
                MsgBoxStyle.Information, "HEM: Import Flowlines")
                Exit Sub

            End If

            pFeatureSelection = pFeatureLayer

            If pFeatureSelection.SelectionSet.Count = 0 Then

                MsgBox("Selected Flowline layer has no selected features" & _
                       " for import.", MsgBoxStyle.Information, "HEM: Import Flowlines")
                Exit Sub

            End If

            ' This cursor over the whole selection feeds the DataStatistics below. RouteWorkspace
            ' is shared state that later GetReachSMDate calls read.
            pFeatureSelection.SelectionSet.Search(Nothing, False, pFeatureCursor)
            pData = pFeatureLayer.FeatureClass
            RouteWorkspace = pData.Workspace

            ' Create line events from each flowline feature
            Dim sTarEvtName As String = CType(mUCEditTarget.cboEditTarget.SelectedItem, String)
            ' The target event class is looked up by the name chosen in the edit-target combo box.
            m_pEvtFC = GetFCFromTOC("EVENT", sTarEvtName, Nothing)
            If m_pEvtFC Is Nothing Then

                MsgBox("No target event featureclass found in map document.", _
                MsgBoxStyle.Information, "HEM: Import Flowlines")
                Exit Sub

            End If

            ' Events receive copies of flowline polylines, so only a line featureclass can hold
            ' them.
            If m_pEvtFC.ShapeType <> esriGeometryType.esriGeometryPolyline Then

                MsgBox("Target event featureclass must be a Line featureclass.", _
                MsgBoxStyle.Information, "HEM: Import Flowlines")
                Exit Sub

            End If

            pData = m_pEvtFC
            pWorkspace = pData.Workspace

            If VerifyResolution(m_pEvtFC, pFeatureSelection) = False Then Exit Sub

            Dim sLogStr As String = "Import Flowline Results" & vbCr & vbCr & _
                    "From Featurelayer: " & pFeatureLayer.Name & vbCr & _
                    "To Featureclass: " & sTarEvtName & vbCr & vbCr

            ' Check for _Multi version of Events
            If IsMultiEvent(m_pEvtFC) Then

                ' If no M table is found, the report notes it but m_bIsMulti is still set. Events
                ' then use FReachCode/TReachCode fields but no M rows are written.
                m_pMTab = GetMTabForEvtFC(m_pEvtFC, True)
                If m_pMTab Is Nothing Then sLogStr = sLogStr & "No MTab found for this event featureclass. Looking for " & pData.BrowseName & "_M" & vbCr
                m_bIsMulti = True

            End If
            pData = m_pEvtFC
            ' Clearing the shared source feature ID lets CreateEvtFromRtGeom prompt for it again
            ' in this run. The Finally block clears the cancel flag so the next run can prompt
            ' too.
            mdlShared.SrcFeatID = ""

            Dim sSFID As String = "Source_FeatureID"
            sSFID = LCase(sSFID)

            ' Asks for the source feature ID table once, only when source IDs are calculated, the
            ' event class has the field, and no table has been chosen yet.
            If CalcSrcFeatID And m_pEvtFC.Fields.FindField(sSFID) > -1 Then
                If mdlShared.SrcFeatIdIsSet = False Then

                    Dim fFrm As New frmGetSrcFeatIDTab
                    fFrm.ShowDialog()
                    fFrm.Dispose()

                End If
            End If

            ' UniqueValues lists each ReachCode of the selection once. For example, 5 selected
            ' features on 2 reach codes give 2 entries and 2 passes of the loop below. Reading the
            ' statistics uses up the cursor, which is why each reach does a fresh search.
            pDStatistics = New DataStatistics
            pDStatistics.Field = "ReachCode"
            pDStatistics.Cursor = pFeatureCursor
            pEnumerator = pDStatistics.UniqueValues

            pEnumerator.Reset()
            Dim sVal As String
            While pEnumerator.MoveNext

                ' Appending an empty string makes the value a plain string for the string array.
                sVal = pEnumerator.Current.ToString & ""
                pReachArray.Add(sVal)

            End While

            sLogStr = sLogStr & "Unique Reach Count:  " & pReachArray.Count & vbCr & _
                      "Flowline ComID Count:  " & pFeatureSelection.SelectionSet.Count & vbCr & vbCr

            Dim iPt As Long

            For iPt = 0 To (pReachArray.Count - 1)

                m_application.StatusBar.Message(0) = "Importing Selected Flowlines:  " & _
                lCount & " of " & pReachArray.Count & " unique Reachcodes and " & _
                pFeatureSelection.SelectionSet.Count & " ComIDs."

                m_sReach = pReachArray.Element(iPt)
                ' Single quotes are doubled for the SQL literal, so a reach code O'X becomes the
                ' literal 'O''X'.
                pQf.WhereClause = "ReachCode" & " = " & "'" & Replace(m_sReach, "'", "''") & "'"
                pFeatureSelection.SelectionSet.Search(pQf, False, pFeatureCursor)
                ' GetGeomFromCur builds one polyline from the selected features of this reach, and
                ' its end points give the reach's From and To measures.
                pPolyline = GetGeomFromCur(pFeatureCursor)
                m_dFromM = pPolyline.FromPoint.M
                m_dToM = pPolyline.ToPoint.M

                ' The measures are ordered low to high. For example, From 87.3 and To 12.5 are
                ' stored as From 12.5 and To 87.3.
                If m_dFromM > m_dToM Then

                    dTemp = m_dFromM
                    m_dFromM = m_dToM
                    m_dToM = dTemp

                End If

                ' A feature with NaN measures is counted once, even if both ends are NaN, and it
                ' is still imported.
                If Double.IsNaN(m_dFromM) Then

                    lNullMeas = lNullMeas + 1

                ElseIf Double.IsNaN(m_dToM) Then

                    lNullMeas = lNullMeas + 1

                End If

                ' When TestMultiGeom accepts the combined geometry, the reach becomes a single
                ' event. In whole-reach update mode it replaces the candidate event's geometry
                ' instead, and neither counter changes.
                If TestMultiGeom(pPolyline) Then

                    If UpdateWholeReachFeature Then

                        UpdateEvtFromRtGeom(pPolyline)

                    ElseIf CreateEvtFromRtGeom(pPolyline) Then

                        lCount = lCount + 1

                    Else

                        lCountBad = lCountBad + 1

                    End If

                Else

                    ' The cursor was consumed by GetGeomFromCur, so the reach is searched again
                    ' and each feature becomes its own event with its own reach code and measures.
                    pFeatureSelection.SelectionSet.Search(pQf, False, pFeatureCursor)
                    pFLine = pFeatureCursor.NextFeature

                    Do Until pFLine Is Nothing

                        ' ShapeCopy gives an independent geometry, so the later MakeAware and
                        ' Simplify calls do not touch the source flowline.
                        pPolyline = pFLine.ShapeCopy

                        If pFLine.Fields.FindField("ReachCode") > -1 Then

                            m_sReach = CStr(pFLine.Value(pFLine.Fields.FindField("ReachCode")))

                        Else

                            m_sReach = ""

                        End If

                        m_dFromM = pPolyline.FromPoint.M
                        m_dToM = pPolyline.ToPoint.M

                        If m_dFromM > m_dToM Then

                            dTemp = m_dFromM
                            m_dFromM = m_dToM
                            m_dToM = dTemp

                        End If

                        If Double.IsNaN(m_dFromM) Then

                            lNullMeas = lNullMeas + 1

                        ElseIf Double.IsNaN(m_dToM) Then

                            lNullMeas = lNullMeas + 1

                        End If

                        If UpdateWholeReachFeature Then

                        ElseIf CreateEvtFromRtGeom(pPolyline) Then

                            lCount = lCount + 1

                        Else

                            lCountBad = lCountBad + 1

                        End If

                        pFLine = pFeatureCursor.NextFeature

                    Loop

                End If

                ' Clears the per-reach state so no reach code or measure carries into the next
                ' reach; -1 marks the measures as unset.
                m_sReach = ""
                m_dFromM = -1
                m_dToM = -1

            Next iPt

            ' One redraw after all reaches, rather than one per event.
            GetAV.PartialRefresh(esriViewDrawPhase.esriViewGeography, Nothing, GetAV.Extent)

            sLogStr = sLogStr & "Successfully Imported Flowlines:  " & lCount & vbCr & _
                      "Failed to Import Flowlines:  " & lCountBad & vbCr & _
                      "Flowlines with Null Measures:  " & lNullMeas

            System.Windows.Forms.Cursor.Current = Cursors.Default

            ' The report gives the reach count, the selection count, created and failed events,
            ' and the NaN-measure count.
            If mdlShared.SuppressOutputReports = False Then

                Dim fFrm As New frmTextReport
                fFrm.Application = m_application
                fFrm.txtTextReport.Text = sLogStr
                fFrm.Text = "HEM: Import Flowlines Report"
                fFrm.ShowDialog()
                fFrm = Nothing

            End If

        Catch ex1 As System.Runtime.InteropServices.COMException
            ' The wait cursor is reset on every exit path, because an error can stop the loop part
            ' way through.
            System.Windows.Forms.Cursor.Current = Cursors.Default
            mdlShared.showErrorMessage(True, ex1, "COM Error.")
        Catch ex2 As System.Exception
            System.Windows.Forms.Cursor.Current = Cursors.Default
            mdlShared.showErrorMessage(True, ex2, "HEM Error")
        Finally
            mdlShared.SrcFeatIDCancel = False
        End Try
    End Sub


    ''' <summary>
    ''' Overwrites the event held by m_CandidateEvtSelect with the reach geometry and its
    ''' attributes, replaces its M table rows, and then refreshes any open sync, QC or repair forms.
    ''' It returns False without editing when there is no candidate feature; OnClick ignores the
    ''' result.
    ''' </summary>
    Private Function UpdateEvtFromRtGeom(ByVal pPolyline As IPolyline) As Boolean

        Dim sUGuid As String = ""
        Dim tStartDate As Date
        Dim pActiveView As IActiveView
        Dim pMRow As IRow
        Dim pFeature As IFeature

        Try
            pActiveView = GetAV()

            ' TypeOf is False for Nothing as well, so a missing candidate returns False here.
            If TypeOf m_CandidateEvtSelect.Feature Is IFeature Then

                pFeature = m_CandidateEvtSelect.Feature

            Else

                Return False

            End If

            mdlShared.MakeAware(pPolyline, False, False)
            mdlShared.Simplify(pPolyline)
            mdlShared.Flash(pPolyline, 2, 100)

            ' The shape and attribute changes share one edit operation, so the Catch blocks can
            ' abort them together.
            m_pEditor.StartOperation()
            pFeature.Shape = mdlShared.Clone(pPolyline)

            'Get the ReachCode SystemMaintainedDate
            tStartDate = mdlShared.GetReachSMDate(RouteWorkspace, m_sReach)

            'field calcs
            If m_bIsMulti = True Then

                If pFeature.Fields.FindField("FReachCode") > -1 Then
                    pFeature.Value(pFeature.Fields.FindField("FReachCode")) = m_sReach

                End If
                If pFeature.Fields.FindField("TReachCode") > -1 Then
                    pFeature.Value(pFeature.Fields.FindField("TReachCode")) = m_sReach

                End If

            Else

                If pFeature.Fields.FindField("ReachCode") > -1 Then
                    pFeature.Value(pFeature.Fields.FindField("ReachCode")) = m_sReach

                End If
                If pFeature.Fields.FindField("ReachSMDate") > -1 Then
                    pFeature.Value(pFeature.Fields.FindField("ReachSMDate")) = tStartDate

                End If

            End If

            If pFeature.Fields.FindField("FMeasure") > -1 Then
                pFeature.Value(pFeature.Fields.FindField("FMeasure")) = m_dFromM

            End If
            If pFeature.Fields.FindField("TMeasure") > -1 Then
                pFeature.Value(pFeature.Fields.FindField("TMeasure")) = m_dToM

            End If
            If pFeature.Fields.FindField("ReachSMDate") > -1 Then
                pFeature.Value(pFeature.Fields.FindField("ReachSMDate")) = tStartDate

            End If

            'source feature ID
            If CalcSrcFeatID And m_pEvtFC.Fields.FindField("Source_FeatureID") > -1 Then

                Dim fFrm As New frmSrcFeatID
                fFrm.ShowDialog()

            End If

            If pFeature.Fields.FindField("EventDate") > -1 Then
                pFeature.Value(pFeature.Fields.FindField("EventDate")) = Now()

            End If

            ' An existing Permanent_Identifier is kept, and a new GUID is made only when it is
            ' blank. Without that field sUGuid stays empty, and the M table query below uses an
            ' empty literal.
            If pFeature.Fields.FindField("Permanent_Identifier") > -1 Then

                sUGuid = CStr(pFeature.Value(pFeature.Fields.FindField("Permanent_Identifier")))

                If Trim(sUGuid) = "" Then

                    sUGuid = mdlShared.GetNewGuid
                    pFeature.Value(pFeature.Fields.FindField("Permanent_Identifier")) = sUGuid

                End If

            End If

            If pFeature.Fields.FindField("COMID") > -1 Or pFeature.Fields.FindField("Permanent_Identifier") > -1 Then

                mdlShared.CalcIDValues(pFeature, sUGuid, False)

            End If

            ' The attributes are stored and committed before the M table work, which runs in its
            ' own edit operations.
            pFeature.Store()
            m_pEditor.StopOperation("HEM: Update Line Event")

            'update mtab
            If m_bIsMulti = True And Not m_pMTab Is Nothing Then

                ' The old M rows of this event are found by its identifier and deleted in a
                ' separate operation, so only the row written below remains.
                Dim pQf As IQueryFilter = New QueryFilter
                pQf.WhereClause = "Permanent_Identifier = '" & Replace(sUGuid, "'", "''") & "'"

                If m_pMTab.Fields.FindField("Permanent_Identifier") > -1 Then
                    If m_pMTab.RowCount(pQf) > 0 Then

                        m_pEditor.StartOperation()
                        m_pMTab.DeleteSearchedRows(pQf)
                        m_pEditor.StopOperation("Delete Existing M Rows")
                        pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeoSelection, Nothing, Nothing)

                    End If
                End If

                ' Measures that are equal at 5 decimals get no M row. For example, 12.345671 and
                ' 12.345674 both round to 12.34567, so the old rows stay deleted and nothing is
                ' added.
                If Math.Round(m_dFromM, 5) = Math.Round(m_dToM, 5) Then

                Else

                    m_pEditor.StartOperation()
                    pMRow = m_pMTab.CreateRow()

                    If m_pMTab.Fields.FindField("ReachCode") > -1 Then
                        pMRow.Value(pMRow.Fields.FindField("ReachCode")) = m_sReach

                    End If
                    If m_pMTab.Fields.FindField("FMeasure") > -1 Then
                        pMRow.Value(pMRow.Fields.FindField("FMeasure")) = m_dFromM

                    End If
                    If m_pMTab.Fields.FindField("TMeasure") > -1 Then
                        pMRow.Value(pMRow.Fields.FindField("TMeasure")) = m_dToM

                    End If
                    If m_pMTab.Fields.FindField("ReachSMDate") > -1 Then
                        pMRow.Value(pMRow.Fields.FindField("ReachSMDate")) = tStartDate

                    End If
                    If m_pMTab.Fields.FindField("Permanent_Identifier") > -1 Then
                        pMRow.Value(pMRow.Fields.FindField("Permanent_Identifier")) = sUGuid

                    End If

                    pMRow.Store()
                    m_pEditor.StopOperation("HEM: Update Line Event - MTab")

                End If

            End If

            ' Publishes the identifier through mdlShared.NewHEMID and marks the candidate edit as
            ' successful, which the event sync grid refresh below depends on.
            mdlShared.NewHEMID = sUGuid
            m_CandidateEvtSelect.SuccessfulEdit = True

            If m_CandidateEvtSelect.SuccessfulEdit = True And m_frmEvtSync Is Nothing = False Then

                m_frmEvtSync.RefreshGridRow()

            End If

            SelEventComplete = False

            ' The QC form's new-OID list receives this feature, its grid is updated from that
            ' list, and the list is emptied so the next update starts empty.
            If m_frmSyncQC Is Nothing = False Then

                m_frmSyncQC.NewOIDs.Add(CStr(pFeature.OID))

            End If

            If m_frmSyncQC Is Nothing = False Then

                m_frmSyncQC.UpdateDataGrid()
                m_frmSyncQC.NewOIDs.RemoveAll()

            End If

            If m_frmRepairCont Is Nothing = False Then

                m_frmRepairCont.RemoveErrFromGrid()

            End If

            pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeoSelection, Nothing, Nothing)

            ' Selects the updated event by its identifier. DoEvents lets pending window messages
            ' run before the selection layer is redrawn.
            SelectNewFeature("Permanent_Identifier = '" & Replace(sUGuid, "'", "''") & "'", m_pEvtFC)
            System.Windows.Forms.Application.DoEvents()
            pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeoSelection, Nothing, Nothing)
            pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeography, Nothing, Nothing)

            pFeature = Nothing
            pMRow = Nothing

            Return True

        Catch ex1 As System.Runtime.InteropServices.COMException
            ' An operation still open at the error is aborted, so a partial update is rolled back.
            If IsInEditOp(m_pEditor.EditWorkspace) Then m_pEditor.AbortOperation()
            mdlShared.showErrorMessage(True, ex1, "COM Error.")
            Return False
        Catch ex2 As System.Exception
            If IsInEditOp(m_pEditor.EditWorkspace) Then m_pEditor.AbortOperation()
            mdlShared.showErrorMessage(True, ex2, "HEM Error")
            Return False
        Finally
            ' On the success path both operations are already stopped. This only closes an
            ' operation that is still open, for example after an early Return.
            If IsInEditOp(m_pEditor.EditWorkspace) Then m_pEditor.StopOperation("HEM: Update Line Event")
        End Try

    End Function

    ''' <summary>
    ''' Creates one new event feature from the polyline, and an M row when needed, inside one edit
    ''' operation, so an abort removes both. The True/False result drives OnClick's success and
    ''' failure counts.
    ''' </summary>
    Private Function CreateEvtFromRtGeom(ByVal pPolyline As IPolyline) As Boolean

        Dim tStartDate As Date
        Dim sUGuid As String

        Try
            Dim pMRowNew As IRow
            Dim pSym As ISymbol = New SimpleMarkerSymbolClass
            m_pEditor.StartOperation()
            pSym.ROP2 = esriRasterOpCode.esriROPNotXOrPen

            'Create a red line symbol for highlighting with the create line event method

            pSym = MakeLineSym(RGB(255, 0, 0), 5)
            pSym.ROP2 = esriRasterOpCode.esriROPNotXOrPen

            ' The geometry is flashed on screen and then prepared by MakeAware and Simplify before
            ' it becomes the shape of the new feature.
            mdlShared.Flash(pPolyline, 2, 50)
            mdlShared.MakeAware(pPolyline, False, False)
            mdlShared.Simplify(pPolyline)

            Dim pTrgRoute As IFeature
            pTrgRoute = m_pEvtFC.CreateFeature

            pTrgRoute.Shape = pPolyline

            'Get the ReachCode SystemMaintainedDate
            tStartDate = mdlShared.GetReachSMDate(RouteWorkspace, m_sReach)

            ' As in UpdateEvtFromRtGeom, multi events get FReachCode/TReachCode and single events
            ' get ReachCode with ReachSMDate.
            If m_bIsMulti = True Then

                If pTrgRoute.Fields.FindField("FReachCode") > -1 Then
                    pTrgRoute.Value(pTrgRoute.Fields.FindField("FReachCode")) = m_sReach

                End If
                If pTrgRoute.Fields.FindField("TReachCode") > -1 Then
                    pTrgRoute.Value(pTrgRoute.Fields.FindField("TReachCode")) = m_sReach

                End If

            Else

                If pTrgRoute.Fields.FindField("ReachCode") > -1 Then
                    pTrgRoute.Value(pTrgRoute.Fields.FindField("ReachCode")) = m_sReach

                End If
                If pTrgRoute.Fields.FindField("ReachSMDate") > -1 Then
                    pTrgRoute.Value(pTrgRoute.Fields.FindField("ReachSMDate")) = tStartDate

                End If

            End If

            If pTrgRoute.Fields.FindField("FMeasure") > -1 Then
                pTrgRoute.Value(pTrgRoute.Fields.FindField("FMeasure")) = m_dFromM

            End If
            If pTrgRoute.Fields.FindField("TMeasure") > -1 Then
                pTrgRoute.Value(pTrgRoute.Fields.FindField("TMeasure")) = m_dToM

            End If

            ' Prompts only while no source feature ID is set and the user has not cancelled, so a
            ' run normally asks at most once.
            If mdlShared.SrcFeatID.Trim = "" And mdlShared.SrcFeatIDCancel = False Then

                If CalcSrcFeatID And m_pEvtFC.Fields.FindField("Source_FeatureID") > -1 Then

                    Dim fFrm As New frmSrcFeatID
                    fFrm.ShowDialog()

                End If

            End If

            ' CalcAttributes returns the identifier of the new event; it links the M row below and
            ' becomes NewHEMID.
            sUGuid = CalcAttributes(pTrgRoute, m_sReach, "")

            pTrgRoute.Store()

            If m_bIsMulti = True And Not m_pMTab Is Nothing Then

                pMRowNew = m_pMTab.CreateRow()
                ' The M row receives the event identifier through CalcAttributes, then the reach
                ' and measures. Unlike UpdateEvtFromRtGeom, a row is written even when both
                ' measures are equal.
                CalcAttributes(pMRowNew, m_sReach, sUGuid)

                If pMRowNew.Fields.FindField("ReachCode") > -1 Then
                    pMRowNew.Value(pMRowNew.Fields.FindField("ReachCode")) = m_sReach

                End If

                If pMRowNew.Fields.FindField("FMeasure") > -1 Then
                    pMRowNew.Value(pMRowNew.Fields.FindField("FMeasure")) = m_dFromM

                End If
                If pMRowNew.Fields.FindField("TMeasure") > -1 Then
                    pMRowNew.Value(pMRowNew.Fields.FindField("TMeasure")) = m_dToM

                End If
                pMRowNew.Store()

            End If

            m_pEditor.StopOperation("HEM: Import Flowline")
            mdlShared.NewHEMID = sUGuid
            pMRowNew = Nothing
            pSym = Nothing
            pTrgRoute = Nothing
            Return True

        Catch ex1 As System.Runtime.InteropServices.COMException
            ' Aborting rolls back the new feature and its M row together, and False is counted as
            ' a failed import.
            m_pEditor.AbortOperation()
            mdlShared.showErrorMessage(True, ex1, "COM Error.")
            Return False
        Catch ex2 As System.Exception
            m_pEditor.AbortOperation()
            mdlShared.showErrorMessage(True, ex2, "HEM Error")
            Return False
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Checks the TOC-selected layer used as the flowline source. It must exist, be valid, have the
    ''' edit task set to Create Line Event, be a single feature layer, and hold polylines. The first
    ''' failed check shows a message and returns False.
    ''' </summary>
    Private Function TestInputs(ByVal pMxDoc As IMxDocument) As Boolean

        Try
            Dim pFeatureLayer As IFeatureLayer

            If pMxDoc.SelectedLayer Is Nothing Then

                MsgBox("Must select Flowline layer in the TOC." & _
                       " Line Events will be imported from the selected layer.", MsgBoxStyle.Information, _
                       "HEM: Import Flowlines")
                Return False

            End If

            If pMxDoc.SelectedLayer.Valid = False Then

                MsgBox("Selected layer is not valid. Verify data source.", MsgBoxStyle.Information, _
                "HEM: Import Flowlines")
                Return False

            End If

            ' The edit task is checked here, so it only applies when no ROUTE layer was found and
            ' the selected layer is used.
            If Not (mUCEditTask.cboEditTask.SelectedItem = "Create Line Event") Then

                MsgBox("Edit Task must be set to Create Line Event.", _
                MsgBoxStyle.Information, "HEM: Import Flowlines")
                Return False

            End If

            ' Group, raster, table and workspace layers are not IGeoFeatureLayer, so this check
            ' rejects them before the cast below.
            If Not TypeOf pMxDoc.SelectedLayer Is IGeoFeatureLayer Then

                MsgBox("Selected layer must be a single featurelayer. Not a workspace, table, " & _
                       "group or raster layer.", MsgBoxStyle.Information, "HEM: Import Flowlines")
                Return False

            End If

            pFeatureLayer = pMxDoc.SelectedLayer

            If pFeatureLayer.FeatureClass.ShapeType <> esriGeometryType.esriGeometryPolyline Then

                MsgBox("Selected layer in TOC must be a polyline layer. (NHDFlowlines)", _
                MsgBoxStyle.Information, "HEM: Import Flowlines")

                Return False

            End If

            Return True

        Catch ex1 As System.Runtime.InteropServices.COMException
            showErrorMessage(True, ex1, "COM Error.")
            Return False
        Catch ex2 As System.Exception
            showErrorMessage(True, ex2, "HEM Error")
            Return False
        Finally
        End Try
    End Function

#End Region

End Class
