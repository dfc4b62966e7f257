Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' The "Batch Synchronize Events" dialog, opened modeless by clsCmdSyncDatabase in ArcMap and
''' ArcCatalog. The chosen event classes are read whole: every event whose ReachSMDate is older
''' than the latest NHDReachCode_ComID.ReachSMDate of its reach is re-located onto the hydrography
''' of the same workspace (points and line ends through clsSyncPoint, lines through
''' clsSyncPolyline, areas through clsSyncPolygon), written back with SyncApproved = 0 so that
''' Batch Synchronize QA/QC lists it, and reported.
''' </summary>
Public Class frmSyncDatabase
    Inherits System.Windows.Forms.Form

    Private Const c_sMsgTitle As String = "HEM: Batch Synchronize Events"

    ''' <summary>
    ''' Set through the Application property before the form loads; Load tests its type to find the
    ''' workspace, and when it was never set neither test matches, so the form reports that there is
    ''' no workspace.
    ''' </summary>
    Private m_pApp As IApplication
    ''' <summary>
    ''' Chosen once in Load and used by every later lookup and edit; while it is Nothing, cmdSync
    ''' stays disabled, so the sync code never runs against a missing workspace.
    ''' </summary>
    Private m_pWorkspace As IWorkspace
    ''' <summary>
    ''' HEM_EVENT_TABLES: read in Load to fill the class list, and written again after each class is
    ''' synchronized to stamp LAST_SYNC_DATE.
    ''' </summary>
    Private m_pEventTabs As ITable
    ''' <summary>
    ''' Reopened on each Sync click and left Nothing when the workspace lacks the class;
    ''' SyncPointEvent and SyncLineEvent check for that and fail each event with a message instead
    ''' of stopping the run.
    ''' </summary>
    Private m_pFlowlineFC As IFeatureClass
    ''' <summary>
    ''' Same rule as the flowlines; only SyncAreaEvent needs it, so a workspace without waterbodies
    ''' still synchronizes point and line events.
    ''' </summary>
    Private m_pWaterbodyFC As IFeatureClass
    ''' <summary>
    ''' NHDReachCode_ComID supplies the reach dates that decide which events are out of date and the
    ''' ReachSMDate written after a move; it is also handed to every clsSyncPoint.
    ''' </summary>
    Private m_pRchSMDateTab As ITable
    ''' <summary>
    ''' Built up across all checked classes of one Sync click and shown in txtReport at the end;
    ''' each click starts it again.
    ''' </summary>
    Private m_sReport As String = ""

    ''' <summary>
    ''' Load uses this value to tell ArcCatalog from ArcMap.
    ''' </summary>
    Public Property Application() As IApplication
        Get
            Return m_pApp
        End Get
        Set(ByVal pVal As IApplication)
            m_pApp = pVal
        End Set
    End Property

    ''' <summary>
    ''' In ArcCatalog the workspace is the selected database; in ArcMap it is the edit workspace
    ''' while editing, else the workspace of the flowline layer. The event classes offered are the
    ''' rows of its HEM_EVENT_TABLES.
    ''' </summary>
    Private Sub frmSyncDatabase_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim pCursor As ICursor
        Dim pRow As IRow
        Try
            ' Cleared first so that any branch that finds nothing leaves Nothing, which the check
            ' below turns into a disabled Sync button.
            m_pWorkspace = Nothing
            If TypeOf m_pApp Is IGxApplication Then
                Dim pGxObject As IGxObject = CType(m_pApp, IGxApplication).SelectedObject
                ' Only a selected geodatabase counts; a feature class, folder or no selection
                ' leaves the workspace empty.
                If TypeOf pGxObject Is IGxDatabase Then
                    m_pWorkspace = CType(pGxObject, IGxDatabase).Workspace
                End If
            ElseIf TypeOf m_pApp Is IMxApplication Then
                Dim pEditor As IEditor = GetEditor()
                ' The editor is only used when it is actually editing; otherwise the workspace
                ' comes from a layer in the map.
                If pEditor IsNot Nothing AndAlso pEditor.EditState = esriEditState.esriStateEditing Then
                    m_pWorkspace = pEditor.EditWorkspace
                Else
                    ' Falls back to the workspace of the feature class that GetFCFromTOC returns
                    ' for "ROUTE".
                    Dim pRouteFC As IFeatureClass = GetFCFromTOC("ROUTE", "", m_pApp)
                    If pRouteFC IsNot Nothing Then m_pWorkspace = CType(pRouteFC, IDataset).Workspace
                End If
            End If

            If m_pWorkspace Is Nothing Then
                lblWorkspace.Text = "No HEM workspace: select a geodatabase (ArcCatalog) or add NHDFlowline (ArcMap)."
                cmdSync.Enabled = False
                Exit Sub
            End If
            lblWorkspace.Text = "Workspace: " & m_pWorkspace.PathName

            ' Checked before opening, so a geodatabase without the tracking table is reported in
            ' the label rather than raising an error.
            If Not CType(m_pWorkspace, IWorkspace2).NameExists(esriDatasetType.esriDTTable, "HEM_EVENT_TABLES") Then
                lblWorkspace.Text = lblWorkspace.Text & " (no HEM_EVENT_TABLES table)"
                cmdSync.Enabled = False
                Exit Sub
            End If
            m_pEventTabs = GetTableByName("HEM_EVENT_TABLES", m_pWorkspace, "")

            clstEvtFC.Items.Clear()
            ' Every row is read; rows with a null EVENT_NAME are skipped, and the others are
            ' listed as stored, in cursor order.
            pCursor = m_pEventTabs.Search(Nothing, False)
            pRow = pCursor.NextRow
            Do Until pRow Is Nothing
                If Not IsDBNull(pRow.Value(pRow.Fields.FindField("EVENT_NAME"))) Then
                    clstEvtFC.Items.Add(CStr(pRow.Value(pRow.Fields.FindField("EVENT_NAME"))))
                End If
                pRow = pCursor.NextRow
            Loop

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
            ' Drops the cursor reference on every path, including errors.
            pCursor = Nothing
        End Try
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checks the inputs, opens NHDFlowline, NHDWaterbody and NHDReachCode_ComID of the workspace,
    ''' synchronizes each checked class and shows the report.
    ''' </summary>
    Private Sub cmdSync_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSync.Click
        Dim dTol As Double
        Dim lSynced As Long = 0
        Dim lFailed As Long = 0
        Dim sName As String
        Try
            ' Inputs are checked in this order and the first failure ends the click before
            ' anything is opened or edited.
            If clstEvtFC.CheckedItems.Count = 0 Then
                MsgBox("Check the event featureclasses to synchronize.", MsgBoxStyle.Information, c_sMsgTitle)
                Exit Sub
            End If
            ' The tolerance is in map units; in NewSyncPoint it widens the search box on each
            ' side, so "5" around a point at (100, 200) searches x 95 to 105 and y 195 to 205.
            If Not IsNumeric(txtSearchTol.Text) Then
                MsgBox("Enter the search tolerance in map units.", MsgBoxStyle.Information, c_sMsgTitle)
                Exit Sub
            End If
            dTol = CDbl(txtSearchTol.Text)

            ' Reset so that a table opened on an earlier click is never used for a workspace that
            ' no longer has it.
            m_pRchSMDateTab = Nothing
            If CType(m_pWorkspace, IWorkspace2).NameExists(esriDatasetType.esriDTTable, "NHDReachCode_ComID") Then
                m_pRchSMDateTab = GetTableByName2("NHDReachCode_ComID", m_pWorkspace, "", False)
            End If
            If m_pRchSMDateTab Is Nothing Then
                MsgBox("Could not find table NHDReachCode_ComID in the workspace. Events cannot be synchronized.", MsgBoxStyle.Information, c_sMsgTitle)
                Exit Sub
            End If
            ' Neither open is checked here; a missing class only fails the events that need it.
            m_pFlowlineFC = OpenFC("NHDFlowline")
            m_pWaterbodyFC = OpenFC("NHDWaterbody")

            ' The Finally block restores the default cursor even when a class throws.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            m_sReport = "Batch Synchronize Events, " & Now.ToString & vbCrLf & "Workspace: " & m_pWorkspace.PathName & vbCrLf
            ' lSynced and lFailed are passed by reference, so the totals run across all checked
            ' classes.
            For Each sName In clstEvtFC.CheckedItems
                SyncEventClass(sName, dTol, lSynced, lFailed)
            Next
            m_sReport = m_sReport & vbCrLf & "Synchronized: " & lSynced & "   Not synchronized: " & lFailed & vbCrLf
            txtReport.Text = m_sReport
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

            MsgBox("Events synchronized: " & lSynced & vbCrLf & "Events not synchronized: " & lFailed & vbCrLf & vbCrLf & _
                   "Synchronized events are marked for review in Batch Synchronize QA/QC.", MsgBoxStyle.Information, c_sMsgTitle)

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Finds the out-of-date events of one class, re-locates each one and writes it in one edit
    ''' operation, then stamps LAST_SYNC_DATE in HEM_EVENT_TABLES. Multi-route classes keep their
    ''' per-reach rows in the "_M" table and are left to Interactive Synchronize.
    ''' </summary>
    Private Sub SyncEventClass(ByVal sName As String, ByVal dTol As Double, ByRef lSynced As Long, ByRef lFailed As Long)
        Dim pFC As IFeatureClass
        Dim pCursor As IFeatureCursor
        Dim pFeat As IFeature
        Dim pOutOfDate As New Collection
        Dim pEvent As SyncEvent
        Dim sMsg As String
        Dim bOK As Boolean
        Try
            ' OpenFC returns Nothing when the name is not a feature class of this workspace, such
            ' as a stale or mistyped row in HEM_EVENT_TABLES.
            pFC = OpenFC(sName)
            If pFC Is Nothing Then
                m_sReport = m_sReport & vbCrLf & sName & ": featureclass not found." & vbCrLf
                Exit Sub
            End If
            If IsMultiEvent(pFC) Then
                m_sReport = m_sReport & vbCrLf & sName & ": multi-route event featureclass, use Interactive Synchronize Events." & vbCrLf
                Exit Sub
            End If
            ' Both fields are needed by IsOutOfDate, which reads them without further checks.
            If pFC.FindField("ReachCode") = -1 Or pFC.FindField("ReachSMDate") = -1 Then
                m_sReport = m_sReport & vbCrLf & sName & ": no ReachCode or ReachSMDate field." & vbCrLf
                Exit Sub
            End If

            ' The review flag the QA/QC form reads; UpdateHEMEvent sets it to 1 once an event is
            ' approved.
            If pFC.FindField("SyncApproved") = -1 Then
                ' The new field is nullable, so existing events get null there; the QA/QC form
                ' lists only SyncApproved = 0, so only events this run stores will appear there.
                ' The field is added before any edit is started.
                Dim pField As IFieldEdit = New Field
                pField.Name = "SyncApproved"
                pField.Type = esriFieldType.esriFieldTypeSmallInteger
                pField.IsNullable = True
                CType(pFC, IClass).AddField(pField)
            End If

            ' Events older than their reach.
            pCursor = pFC.Search(Nothing, False)
            ' All out-of-date events are collected before any is changed, so no edit runs while
            ' this cursor is reading the class, and line pieces created later are never read
            ' again.
            pFeat = pCursor.NextFeature
            Do Until pFeat Is Nothing
                If IsOutOfDate(pFeat) Then
                    pEvent = New SyncEvent(CStr(pFeat.OID), pFeat, Nothing)
                    pEvent.EventTabName = sName
                    ' IsOutOfDate returns True only for a non-null ReachCode, so this conversion
                    ' always has a value.
                    pEvent.ReachCode = CStr(pFeat.Value(pFeat.Fields.FindField("ReachCode")))
                    pOutOfDate.Add(pEvent)
                End If
                pFeat = pCursor.NextFeature
            Loop
            pCursor = Nothing

            ' Classes with nothing to do are reported and left before StartEdits, so no edit
            ' session is opened for them.
            m_sReport = m_sReport & vbCrLf & sName & ": " & pOutOfDate.Count & " event(s) older than their reach." & vbCrLf
            If pOutOfDate.Count = 0 Then Exit Sub

            ' One edit operation covers every event of the class and the LAST_SYNC_DATE stamp
            ' below.
            StartEdits()
            For Each pEvent In pOutOfDate
                sMsg = ""
                ' The class's shape type picks the routine; any other type counts as not
                ' synchronized with an empty message.
                Select Case pFC.ShapeType
                    Case esriGeometryType.esriGeometryPoint
                        bOK = SyncPointEvent(pEvent.GeoDBFeature, dTol, sMsg)
                    Case esriGeometryType.esriGeometryPolyline
                        bOK = SyncLineEvent(pEvent.GeoDBFeature, dTol, sMsg)
                    Case esriGeometryType.esriGeometryPolygon
                        bOK = SyncAreaEvent(pEvent.GeoDBFeature, sMsg)
                    Case Else
                        bOK = False
                End Select
                pEvent.SuccessfulPreview = bOK
                If bOK Then
                    lSynced = lSynced + 1
                    m_sReport = m_sReport & "  OID " & pEvent.ID & " (" & pEvent.ReachCode & "): synchronized, " & sMsg & vbCrLf
                Else
                    lFailed = lFailed + 1
                    m_sReport = m_sReport & "  OID " & pEvent.ID & " (" & pEvent.ReachCode & "): not synchronized, " & sMsg & vbCrLf
                End If
            Next

            ' Stamp the class's tracking row.
            If m_pEventTabs.FindField("LAST_SYNC_DATE") > -1 Then
                Dim pQF As IQueryFilter = New QueryFilter
                Dim pRowCursor As ICursor
                Dim pRow As IRow
                ' Quotes in the name are doubled for the SQL literal: a class named O'Hare becomes
                ' 'O''Hare'.
                pQF.WhereClause = "EVENT_NAME = '" & Replace(sName, "'", "''") & "'"
                pRowCursor = m_pEventTabs.Search(pQF, False)
                pRow = pRowCursor.NextRow
                Do Until pRow Is Nothing
                    ' Every tracking row of the class is stamped, whether or not its events were
                    ' synchronized.
                    pRow.Value(pRow.Fields.FindField("LAST_SYNC_DATE")) = Now
                    pRow.Store()
                    pRow = pRowCursor.NextRow
                Loop
            End If
            ' Closes the operation; with a session of its own, this is also where the edits are
            ' saved.
            StopEdits()

        Catch ex As COMException
            ' StopEdits does nothing if editing never started; with a session of its own, the
            ' events already stored before the error are saved.
            StopEdits()
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            StopEdits()
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

    ''' <summary>
    ''' True when the event's ReachSMDate is earlier than the latest ReachSMDate of its reach, or
    ''' empty while the reach has one. A reach without a date never makes an event out of date.
    ''' </summary>
    Private Function IsOutOfDate(ByVal pFeat As IFeature) As Boolean
        ' SyncEventClass has already checked that both fields exist, so neither FindField returns
        ' -1 here.
        Dim vRch As Object = pFeat.Value(pFeat.Fields.FindField("ReachCode"))
        Dim vEvtDate As Object = pFeat.Value(pFeat.Fields.FindField("ReachSMDate"))
        Dim dReachDate As Date
        If IsDBNull(vRch) Then Return False
        dReachDate = GetLatestReachSMDate(CStr(vRch))
        ' GetLatestReachSMDate returns the default Date when the reach has no dated row, so such a
        ' reach never makes its events out of date.
        If dReachDate = Nothing Then Return False
        If IsDBNull(vEvtDate) Then Return True
        ' Strictly earlier: an event whose date equals the reach's latest date stays as it is; one
        ' earlier than the newer of two reach rows is out of date.
        Return CDate(vEvtDate) < dReachDate
    End Function

    ''' <summary>
    ''' The latest REACHSMDATE among the NHDReachCode_ComID rows of the reach, or Nothing when it
    ''' has none.
    ''' </summary>
    Private Function GetLatestReachSMDate(ByVal sRch As String) As Date
        Dim pQF As IQueryFilter = New QueryFilter
        Dim pCursor As ICursor
        Dim pRow As IRow
        ' Starts at the smallest Date value, so the first non-null row always replaces it, and a
        ' reach with no dated rows returns that default.
        Dim dDate As Date = Nothing
        Dim iFld As Integer = m_pRchSMDateTab.FindField("ReachSMDate")
        ' The reach code is quoted for the SQL literal with its single quotes doubled.
        pQF.WhereClause = "ReachCode = '" & Replace(sRch, "'", "''") & "'"
        pCursor = m_pRchSMDateTab.Search(pQF, False)
        pRow = pCursor.NextRow
        Do Until pRow Is Nothing
            If Not IsDBNull(pRow.Value(iFld)) Then
                ' Keeps the maximum over all rows of the reach; null dates are skipped.
                If CDate(pRow.Value(iFld)) > dDate Then dDate = CDate(pRow.Value(iFld))
            End If
            pRow = pCursor.NextRow
        Loop
        Return dDate
    End Function

    ''' <summary>
    ''' Snaps the point to the nearest flowline within dTol and stores the new shape, reach,
    ''' measure and dates.
    ''' </summary>
    Private Function SyncPointEvent(ByVal pFeat As IFeature, ByVal dTol As Double, ByRef sMsg As String) As Boolean
        Dim pSyncPt As clsSyncPoint
        If m_pFlowlineFC Is Nothing Then
            sMsg = "no NHDFlowline featureclass"
            Return False
        End If
        ' The event's current reach is passed, so flowlines of that reach are tried first.
        pSyncPt = NewSyncPoint(pFeat.ShapeCopy, dTol, CStr(pFeat.Value(pFeat.Fields.FindField("ReachCode"))))
        If pSyncPt Is Nothing Then
            sMsg = "no flowline within the search tolerance"
            Return False
        End If
        pFeat.Shape = pSyncPt.ClosestPoint
        SetValue(pFeat, "ReachCode", pSyncPt.NewReach)
        SetValue(pFeat, "Measure", pSyncPt.NewMeasure)
        ' The stored date is the latest date of the reach the point now lies on, which can differ
        ' from the old reach.
        SetValue(pFeat, "ReachSMDate", GetLatestReachSMDate(pSyncPt.NewReach))
        StoreSynced(pFeat)
        sMsg = "reach " & pSyncPt.NewReach & ", measure " & Math.Round(pSyncPt.NewMeasure, 4) & ", moved " & pSyncPt.ClosestDistance & " m"
        Return True
    End Function

    ''' <summary>
    ''' Snaps both ends, then cuts the new line by measure (one reach) or traces it downstream
    ''' (several reaches: the first piece keeps the event, each further reach gets a new event
    ''' with a new Permanent_Identifier).
    ''' </summary>
    Private Function SyncLineEvent(ByVal pFeat As IFeature, ByVal dTol As Double, ByRef sMsg As String) As Boolean
        Dim pLine As IPolyline
        Dim pSyncLine As clsSyncPolyline
        Dim pPiece As clsSyncPolyline
        Dim i As Integer
        If m_pFlowlineFC Is Nothing Then
            sMsg = "no NHDFlowline featureclass"
            Return False
        End If
        ' A copy, so the original line stays available to clsSyncPolyline while the feature's
        ' shape is replaced.
        pLine = pFeat.ShapeCopy
        pSyncLine = New clsSyncPolyline
        pSyncLine.FlowlineFC = m_pFlowlineFC
        pSyncLine.OrigEvtPolyline = pLine
        ' Both ends prefer flowlines of the event's current reach.
        pSyncLine.FromSyncPoint = NewSyncPoint(pLine.FromPoint, dTol, CStr(pFeat.Value(pFeat.Fields.FindField("ReachCode"))))
        pSyncLine.ToSyncPoint = NewSyncPoint(pLine.ToPoint, dTol, CStr(pFeat.Value(pFeat.Fields.FindField("ReachCode"))))
        If pSyncLine.FromSyncPoint Is Nothing Or pSyncLine.ToSyncPoint Is Nothing Then
            sMsg = "no flowline within the search tolerance of an end"
            Return False
        End If
        ' -1 stands in when the measure field is absent or null.
        pSyncLine.FromSyncPoint.OrigMeasure = ValueOr(pFeat, "FMeasure", -1)
        pSyncLine.ToSyncPoint.OrigMeasure = ValueOr(pFeat, "TMeasure", -1)
        ' NewPolyline, NewReach, CrossesMultipleRchs and NewSyncPolylineColl are read only after
        ' this call.
        pSyncLine.GetNewPolyline()

        If Not pSyncLine.CrossesMultipleRchs Then
            If pSyncLine.NewPolyline Is Nothing Then
                sMsg = "no route geometry between the new measures"
                Return False
            End If
            pFeat.Shape = pSyncLine.NewPolyline
            SetValue(pFeat, "ReachCode", pSyncLine.NewReach)
            ' Min and max keep FMeasure no larger than TMeasure whatever the direction of the
            ' ends: ends at 72.5 and 31.0 store FMeasure 31.0 and TMeasure 72.5.
            SetValue(pFeat, "FMeasure", Math.Min(pSyncLine.FromSyncPoint.NewMeasure, pSyncLine.ToSyncPoint.NewMeasure))
            SetValue(pFeat, "TMeasure", Math.Max(pSyncLine.FromSyncPoint.NewMeasure, pSyncLine.ToSyncPoint.NewMeasure))
            SetValue(pFeat, "ReachSMDate", GetLatestReachSMDate(pSyncLine.NewReach))
            StoreSynced(pFeat)
            sMsg = "reach " & pSyncLine.NewReach & ", length change " & Math.Round(pSyncLine.PercentLengthChange, 2) & " %"
            Return True
        End If

        If pSyncLine.NewSyncPolylineColl Is Nothing OrElse pSyncLine.NewSyncPolylineColl.Count = 0 Then
            sMsg = "no flow path between the ends"
            Return False
        End If
        sMsg = "length change " & Math.Round(pSyncLine.PercentLengthChange, 2) & " %, reaches"
        ' The collection is 1-based; piece 1 reuses the original feature, so the event keeps its
        ' OID and Permanent_Identifier.
        For i = 1 To pSyncLine.NewSyncPolylineColl.Count
            pPiece = pSyncLine.NewSyncPolylineColl.Item(i)
            Dim pTarget As IFeature = pFeat
            If i > 1 Then
                ' AddFields is given the new feature and the original, and Permanent_Identifier is
                ' then overwritten with a new GUID.
                pTarget = CType(pFeat.Class, IFeatureClass).CreateFeature
                AddFields(pTarget, pFeat)
                SetValue(pTarget, "Permanent_Identifier", GetNewGuid())
            End If
            MakeAware(pPiece.NewPolyline, False, False)
            pTarget.Shape = pPiece.NewPolyline
            SetValue(pTarget, "ReachCode", pPiece.NewReach)
            SetValue(pTarget, "FMeasure", Math.Min(pPiece.FromM, pPiece.ToM))
            SetValue(pTarget, "TMeasure", Math.Max(pPiece.FromM, pPiece.ToM))
            SetValue(pTarget, "ReachSMDate", GetLatestReachSMDate(pPiece.NewReach))
            StoreSynced(pTarget)
            ' The new feature's OID is known after CreateFeature, so the report can name it.
            sMsg = sMsg & " " & pPiece.NewReach & " (OID " & pTarget.OID & ")"
        Next
        Return True
    End Function

    ''' <summary>
    ''' The area event becomes its overlap with the waterbody it overlaps most, and takes that
    ''' waterbody's reach.
    ''' </summary>
    Private Function SyncAreaEvent(ByVal pFeat As IFeature, ByRef sMsg As String) As Boolean
        Dim pSyncPoly As clsSyncPolygon
        Dim pSF As ISpatialFilter = New SpatialFilter
        Dim pCursor As IFeatureCursor
        Dim pWB As IFeature
        Dim pTargets As IArray = New ArrayClass
        If m_pWaterbodyFC Is Nothing Then
            sMsg = "no NHDWaterbody featureclass"
            Return False
        End If
        ' Every waterbody that intersects the event becomes a candidate; clsSyncPolygon makes the
        ' choice among them.
        pSF.Geometry = pFeat.ShapeCopy
        pSF.GeometryField = m_pWaterbodyFC.ShapeFieldName
        pSF.SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
        pCursor = m_pWaterbodyFC.Search(pSF, False)
        pWB = pCursor.NextFeature
        Do Until pWB Is Nothing
            pTargets.Add(pWB)
            pWB = pCursor.NextFeature
        Loop
        ' With no candidates, the event fails before a clsSyncPolygon is built.
        If pTargets.Count = 0 Then
            sMsg = "no waterbody overlaps the event"
            Return False
        End If
        pSyncPoly = New clsSyncPolygon
        pSyncPoly.InPolygon = pFeat.ShapeCopy
        pSyncPoly.TargetArray = pTargets
        pSyncPoly.WaterbodyFC = m_pWaterbodyFC
        If Not pSyncPoly.SyncPolygon Then
            sMsg = "no overlap with a waterbody"
            Return False
        End If
        pFeat.Shape = pSyncPoly.NewPolygon
        ' Area events carry no measures, so only the reach and its date change.
        SetValue(pFeat, "ReachCode", pSyncPoly.NewReach)
        SetValue(pFeat, "ReachSMDate", GetLatestReachSMDate(pSyncPoly.NewReach))
        StoreSynced(pFeat)
        sMsg = "reach " & pSyncPoly.NewReach & ", area change " & Math.Round(pSyncPoly.PercentAreaChange, 2) & " %"
        Return True
    End Function

    ''' <summary>
    ''' A sync point for pPoint against the flowlines whose extent lies within dTol of it, or
    ''' Nothing when none is hit. The flowlines of the event's own reach sRch come first, so that
    ''' they win a tie (an end on a junction stays on its reach).
    ''' </summary>
    Private Function NewSyncPoint(ByVal pPoint As IPoint, ByVal dTol As Double, ByVal sRch As String) As clsSyncPoint
        Dim pSF As ISpatialFilter = New SpatialFilter
        Dim pEnv As IEnvelope
        Dim pCursor As IFeatureCursor
        Dim pFlowline As IFeature
        Dim pTargets As IArray = New ArrayClass
        Dim pOthers As New Collection
        Dim pSyncPt As New clsSyncPoint
        ' A point's envelope has no size; the expansion turns it into a square of side 2 × dTol
        ' centred on the point.
        pEnv = pPoint.Envelope
        pEnv.Expand(dTol, dTol, False)
        pSF.Geometry = pEnv
        pSF.GeometryField = m_pFlowlineFC.ShapeFieldName
        pSF.SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
        pCursor = m_pFlowlineFC.Search(pSF, False)
        pFlowline = pCursor.NextFeature
        Do Until pFlowline Is Nothing
            ' Own-reach flowlines go straight into the target array; the rest are held back and
            ' appended after the loop, each group in cursor order.
            If Convert.ToString(pFlowline.Value(pFlowline.Fields.FindField("ReachCode"))) = sRch Then
                pTargets.Add(pFlowline)
            Else
                pOthers.Add(pFlowline)
            End If
            pFlowline = pCursor.NextFeature
        Loop
        For Each pFlowline In pOthers
            pTargets.Add(pFlowline)
        Next
        ' No flowline in the box means failure before the sync point is configured.
        If pTargets.Count = 0 Then Return Nothing
        pSyncPt.InPoint = pPoint
        pSyncPt.TargetArray = pTargets
        pSyncPt.SearchTol = dTol
        pSyncPt.ReachSMDateTab = m_pRchSMDateTab
        ' A sync point that finds no target within the tolerance is reported to callers in the
        ' same way as an empty search.
        If Not pSyncPt.SyncPointToTarget Then Return Nothing
        Return pSyncPt
    End Function

    ''' <summary>
    ''' Stamps the event date, marks the event for QA/QC review and stores it.
    ''' </summary>
    Private Sub StoreSynced(ByVal pFeat As IFeature)
        ' Every routine that writes an event, including new line pieces, ends here, so each stored
        ' event gets a fresh EventDate and SyncApproved = 0.
        SetValue(pFeat, "EventDate", Now)
        SetValue(pFeat, "SyncApproved", 0)
        pFeat.Store()
    End Sub

    ''' <summary>
    ''' A field the class lacks is skipped silently, so a class without Measure or EventDate still
    ''' synchronizes.
    ''' </summary>
    Private Sub SetValue(ByVal pFeat As IFeature, ByVal sField As String, ByVal vValue As Object)
        Dim i As Integer = pFeat.Fields.FindField(sField)
        If i > -1 Then pFeat.Value(i) = vValue
    End Sub

    ''' <summary>
    ''' Returns dDefault both when the field is absent and when its value is null.
    ''' </summary>
    Private Function ValueOr(ByVal pFeat As IFeature, ByVal sField As String, ByVal dDefault As Double) As Double
        Dim i As Integer = pFeat.Fields.FindField(sField)
        If i = -1 Then Return dDefault
        If IsDBNull(pFeat.Value(i)) Then Return dDefault
        Return CDbl(pFeat.Value(i))
    End Function

    ''' <summary>
    ''' NameExists is checked first, so a missing class gives Nothing instead of raising an error.
    ''' </summary>
    Private Function OpenFC(ByVal sName As String) As IFeatureClass
        If Not CType(m_pWorkspace, IWorkspace2).NameExists(esriDatasetType.esriDTFeatureClass, sName) Then Return Nothing
        Return CType(m_pWorkspace, IFeatureWorkspace).OpenFeatureClass(sName)
    End Function

    ''' <summary>
    ''' In ArcCatalog there is no editor, so Nothing is returned and StartEdits opens a session of
    ''' its own.
    ''' </summary>
    Private Function GetEditor() As IEditor
        If Not TypeOf m_pApp Is IMxApplication Then Return Nothing
        Dim pUID As New UIDClass
        pUID.Value = "{F8842F20-BB23-11D0-802B-0000F8037368}"
        Return m_pApp.FindExtensionByCLSID(pUID)
    End Function

    ' The batch edits go into the ArcMap edit session when it edits this workspace, else into
    ' an edit session of their own that is saved at the end.
    Private m_pEditor As IEditor
    ''' <summary>
    ''' Set by StartEdits and read by StopEdits to choose between closing the workspace session and
    ''' closing the editor operation.
    ''' </summary>
    Private m_bOwnSession As Boolean
    ''' <summary>
    ''' True only between StartEdits and StopEdits; it lets StopEdits be called from every exit path
    ''' without acting twice.
    ''' </summary>
    Private m_bInEdit As Boolean

    Private Sub StartEdits()
        m_pEditor = GetEditor()
        ' The ArcMap session is joined only when it is editing this same workspace object; any
        ' other case opens a separate session on m_pWorkspace.
        If m_pEditor IsNot Nothing AndAlso m_pEditor.EditState = esriEditState.esriStateEditing AndAlso m_pEditor.EditWorkspace Is m_pWorkspace Then
            m_bOwnSession = False
            m_pEditor.StartOperation()
        Else
            m_bOwnSession = True
            ' Starts editing without undo/redo, with one edit operation for the whole class.
            CType(m_pWorkspace, IWorkspaceEdit).StartEditing(False)
            CType(m_pWorkspace, IWorkspaceEdit).StartEditOperation()
        End If
        m_bInEdit = True
    End Sub

    Private Sub StopEdits()
        If Not m_bInEdit Then Exit Sub
        ' Cleared before stopping, so if stopping throws, the Catch block's second call to
        ' StopEdits returns at once.
        m_bInEdit = False
        If m_bOwnSession Then
            CType(m_pWorkspace, IWorkspaceEdit).StopEditOperation()
            ' True saves the edits when the session is closed.
            CType(m_pWorkspace, IWorkspaceEdit).StopEditing(True)
        Else
            ' The editor operation is closed under this name and becomes one undoable step in
            ' ArcMap.
            m_pEditor.StopOperation("HEM: Batch Synchronize")
        End If
    End Sub

End Class
