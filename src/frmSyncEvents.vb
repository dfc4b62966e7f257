' Implements a form that lists events needing synchronization with updated reaches and lets the
' user re-match them one by one. DetectHydroChange is the entry point: it gathers the selected
' features from the event feature classes the user picks, and keeps those whose stored ReachSMDate
' is older than the newest date for their reach. FillEventGrid then binds those features to the
' grid and to a Collection of SyncEvent objects. Clicking a row makes that event current for the
' buttons: auto match, manual edit through the sketch tool, zoom, and preview then accept for
' lines. State passes through module-level globals such as m_frmEvtSync, m_CandidateEvtSelect,
' PreviewPolyline and the line flags. A successful match removes the row from the grid.
Imports System.ComponentModel
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Location

Imports ESRI.ArcGIS.ArcMapUI
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.CartoUI
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Editor

''' <summary>
''' Each instance keeps its own cached reach table, event collection and current selection, so the
''' work of DetectHydroChange and the grid click stays with that form until it closes.
''' </summary>
Public Class frmSyncEvents
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Backing field for Application. DetectHydroChange, cmdEditPoints and MatchArea go through the
    ''' property. OnLoad and other methods get the application from GetHEMApp or
    ''' mdlShared.Application instead.
    ''' </summary>
    Private m_pApp As IApplication
    ''' <summary>
    ''' Lazily filled by GetReachReachSMDate on its first non-blank call and reused by every later
    ''' lookup for the life of the form.
    ''' </summary>
    Private m_pTabReachCodeComID As ITable
    ''' <summary>
    ''' Set to the editor's edit workspace each time DetectHydroChange passes its edit-session
    ''' check.
    ''' </summary>
    Private m_pWorkspace As IWorkspace

    Private m_collSyncEvents As Collection ' Key is the Permanant_Identifier
    ''' <summary>
    ''' Set only by grdEvents_Click, which also fills its EventTabName and ReachCode from the
    ''' clicked row. Every button handler first checks that it and its GeoDBFeature exist.
    ''' </summary>
    Private m_CurrSelectedEvent As SyncEvent
    ''' <summary>
    ''' Written by cmdPreviewTrace and read by cmdAcceptMatch as the feature to update. It is reset
    ''' to Nothing whenever a preview attempt fails.
    ''' </summary>
    Private m_PrevFeat As IFeature  ' Saves the current part for Preview Calculations.

    ''' <summary>
    ''' FormatGridRow picks one of these three brushes from the Status text of a row. They are
    ''' created once in OnLoad.
    ''' </summary>
    Private brushNeedsEdit As System.Drawing.Brush
    Private brushMatches As System.Drawing.Brush
    Private brushUnabletoMatch As System.Drawing.Brush

    ''' <summary>
    ''' The subset of selected events that DetectHydroChange judged out of date. It is reset before
    ''' being handed to FillEventGrid, which walks it with Next.
    ''' </summary>
    Private m_pSetEventsSync As ISet
    ''' <summary>
    ''' Bold version of the grid's own font family and size, applied by FormatGridRow to any
    ''' recognised Status cell.
    ''' </summary>
    Private fontBold As System.Drawing.Font

    Public Property Application() As IApplication
        Get
            Return m_pApp
        End Get
        Set(ByVal value As IApplication)
            m_pApp = value
        End Set
    End Property

    ''' <summary>
    ''' Prepares the grid styling resources and publishes this form through the m_frmEvtSync global.
    ''' Other code, and this form's own handlers, reach the form through that global. It then clears
    ''' any map selection so the selection drawn on the map starts empty.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        Dim pApp As IApplication
        Dim pDoc As IMxDocument
        Dim pMap As IMap

        Try

            ' setup tooltips
            tipSyncForm.SetToolTip(Me.cmdAutoMatch, "Click to Auto Match Events")
            tipSyncForm.SetToolTip(Me.cmdEditPoints, "Click to Synch Point Event")
            tipSyncForm.SetToolTip(Me.cmdPreviewTrace, "Click to Preview Line Event Synch")
            tipSyncForm.SetToolTip(Me.cmdZoomTo, "Click to Zoom To selected feature in Synch Form")

            'Brushes used for drawing the label text in the Events Datagrid:
            brushNeedsEdit = New System.Drawing.SolidBrush(System.Drawing.Color.Red)
            brushMatches = New System.Drawing.SolidBrush(System.Drawing.Color.Green)
            brushUnabletoMatch = New System.Drawing.SolidBrush(System.Drawing.Color.Brown)

            fontBold = New System.Drawing.Font(Me.grdEvents.Font.Name, Me.grdEvents.Font.Size, FontStyle.Bold)

            ' Other handlers in this class, such as cmdPreviewTrace and DetectHydroChange, refer
            ' to the form through this global rather than Me, so it must be set before they run.
            m_frmEvtSync = Me

            ' clear the selection from the map
            pApp = GetHEMApp
            pDoc = pApp.Document
            pMap = pDoc.FocusMap

            ' Refreshing the selection phase before clearing invalidates the area of the old
            ' selection, and refreshing again afterwards redraws it without the selection.
            pDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeoSelection, Nothing, Nothing)
            pMap.ClearSelection()
            pDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeoSelection, Nothing, Nothing)

        Catch COMExc As COMException
            showErrorMessage(True, COMExc, "COM Error.")
        Catch excep As Exception
            showErrorMessage(True, excep, "HEM Error")
        Finally

        End Try
    End Sub

    ' Overload OnClosing
    Protected Overrides Sub OnClosing(ByVal e As CancelEventArgs)
        ' Only forwards to the base class. The frmSyncEvents_Closing handler below is what clears
        ' the global reference.
        MyBase.OnClosing(e)
    End Sub

    ''' <summary>
    ''' Automatically re-matches the current event, choosing the matcher by the shape type of its
    ''' feature. Shapes other than point, polyline or polygon are silently ignored.
    ''' </summary>
    Private Sub cmdAutoMatch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAutoMatch.Click

        Dim pEvtFeat As IFeature
        Dim pEvent As SyncEvent

        Try
            ' Both guards are needed because a row can be current while its SyncEvent has no
            ' feature attached.
            If m_CurrSelectedEvent Is Nothing Then
                MsgBox("No feature is currently selected.", MsgBoxStyle.Information, "HEM: Synch Events")
                Exit Sub
            End If
            If m_CurrSelectedEvent.GeoDBFeature Is Nothing Then
                MsgBox("No feature is currently selected.", MsgBoxStyle.Information, "HEM: Synch Events")
                Exit Sub
            End If

            pEvent = m_CurrSelectedEvent

            pEvtFeat = pEvent.GeoDBFeature
            ' Points and lines go to MatchPoint and MatchLine, which compute new measures through
            ' PointEvents. Polygons go to MatchArea, which rebuilds the shape against waterbody
            ' targets.
            If pEvtFeat.Shape.GeometryType = esriGeometryType.esriGeometryPoint Then
                MatchPoint(pEvtFeat)
            ElseIf pEvtFeat.Shape.GeometryType = esriGeometryType.esriGeometryPolyline Then
                MatchLine(pEvtFeat)
            ElseIf pEvtFeat.ShapeCopy.GeometryType = esriGeometryType.esriGeometryPolygon Then
                MatchArea(pEvtFeat)
            End If

        Catch COMExc As COMException
            showErrorMessage(True, COMExc, "COM Error.")
        Catch excep As Exception
            showErrorMessage(True, excep, "HEM Error")
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Switches to manual editing of the current event. It registers the feature as the global
    ''' candidate, selects the matching task in the edit-task control, and makes the event sketch
    ''' tool current.
    ''' </summary>
    Private Sub cmdEditPoints_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditPoints.Click

        Dim pEvtFeat As IFeature
        Dim Candidate As clsCandidate
        Dim pSketchTool As ICommandItem
        Dim strTab As String
        Dim strReachCode As String

        Try

            If m_CurrSelectedEvent Is Nothing Then
                MsgBox("No feature is currently selected.", MsgBoxStyle.Information, "HEM: Synch Events")
                Exit Sub
            End If
            If m_CurrSelectedEvent.GeoDBFeature Is Nothing Then
                MsgBox("No feature is currently selected.", MsgBoxStyle.Information, "HEM: Synch Events")
                Exit Sub
            End If

            pEvtFeat = m_CurrSelectedEvent.GeoDBFeature

            ' Add candidate feature to global variable.
            Candidate = New clsCandidate
            Candidate.Feature = pEvtFeat
            m_CandidateEvtSelect = Candidate

            ' Set pEvtFeat as the selected event feature in the tool, set to 'Update Event' task, reset deafults and initialize tool.
            Select Case pEvtFeat.Shape.GeometryType
                ' The task strings must match items already in cboEditTask. Assigning a
                ' SelectedItem that the list does not contain leaves the selection unchanged.
                Case esriGeometryType.esriGeometryPoint
                    mUCEditTask.cboEditTask.SelectedItem = "Update Point Event"
                Case esriGeometryType.esriGeometryPolyline
                    mUCEditTask.cboEditTask.SelectedItem = "Update Line Event"
                ' Area events also need the target feature class and the event's ReachCode on the
                ' candidate before UpdateAreaEvent runs. The feature class name comes from the
                ' grid row's FeatureClass column.
                Case esriGeometryType.esriGeometryPolygon
                    mUCEditTask.cboEditTask.SelectedItem = "Update Area Event"
                    strTab = m_CurrSelectedEvent.EventTabName
                    strReachCode = pEvtFeat.Value(pEvtFeat.Fields.FindField("ReachCode"))
                    mUCEditTarget.cboEditTarget.SelectedItem = strTab
                    Candidate.Route = strReachCode 'Area Events need the ReachCode.
                    UpdateAreaEvent()
                ' For other geometry types the handler exits here, so the tool is not switched and
                ' SelEventComplete is not set.
                Case Else
                    Exit Sub
            End Select

            ' Marks event selection as done, so the sketch tool receives an already chosen event.
            SelEventComplete = True

            ' Specify the sketch tool and set it as the current tool:
            pSketchTool = Me.Application.Document.CommandBars.Find("HEM_Event_Sketch_Tool_10", False, False)
            Me.Application.CurrentTool = pSketchTool

            ' Clear any lingering sketch symbols:
            ClearSyncElement()

        Catch COMExc As COMException
            showErrorMessage(True, COMExc, "COM Error.")
        Catch excep As Exception
            showErrorMessage(True, excep, "HEM Error")
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Zooms the active view to the current event and outlines it with the "SYNC" graphic.
    ''' ClearSyncElement runs first so only one outline is shown.
    ''' </summary>
    Private Sub cmdZoomTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdZoomTo.Click

        Dim pApp As IApplication
        Dim pDoc As IMxDocument
        Dim pEnv As IEnvelope
        Dim pFeat As IFeature
        Dim pPt As IPoint

        Try

            If m_CurrSelectedEvent Is Nothing Then
                MsgBox("No feature is currently selected.", MsgBoxStyle.Information, "HEM: Synch Events")
                Exit Sub
            End If
            If m_CurrSelectedEvent.GeoDBFeature Is Nothing Then
                MsgBox("No feature is currently selected.", MsgBoxStyle.Information, "HEM: Synch Events")
                Exit Sub
            End If

            ' clear all elements from map
            ClearSyncElement()

            pFeat = m_CurrSelectedEvent.GeoDBFeature
            pEnv = pFeat.Shape.Envelope.Envelope
            ' A point, or any shape that is flat in one direction, has a zero-size envelope. It is
            ' padded by a fixed 0.005 map units and recentred on the feature's point, so the view
            ' gets a usable extent.
            If (pEnv.Width = 0) Or (pEnv.Height = 0) Then
                pEnv.Expand(0.005, 0.005, False)
                pPt = pFeat.Shape
                pEnv.CenterAt(pPt)
            Else
                ' As a ratio, a 100 by 50 envelope grows to 120 by 60 about the same centre, which
                ' leaves a margin around the feature.
                pEnv.Expand(1.2, 1.2, True)
            End If

            pApp = mdlShared.Application
            pDoc = pApp.Document
            pDoc.ActiveView.Extent = pEnv

            ' The outline is drawn from a shape copy, so drawing it cannot change the stored
            ' geometry.
            OutLineCurrFeat(pFeat.ShapeCopy, "SYNC", -1)
            pDoc.ActiveView.Refresh()

        Catch COMExc As COMException
            showErrorMessage(True, COMExc, "COM Error.")
        Catch excep As Exception
            showErrorMessage(True, excep, "HEM Error")
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Makes the clicked grid row the current event, briefly flashes it on the map and outlines it.
    ''' The handlers that act on "the selected feature" depend on this method running first.
    ''' </summary>
    Private Sub grdEvents_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdEvents.Click

        Dim cm As CurrencyManager
        Dim dv As DataView
        Dim row As DataRow
        Dim pFeat As IFeature
        Dim pSym As ISymbol

        Try

            ' The CurrencyManager for the grid's DataSource and DataMember gives the position of
            ' the clicked row within the bound DataView, which may be sorted differently from the
            ' table.
            cm = CType(Me.grdEvents.BindingContext(Me.grdEvents.DataSource, Me.grdEvents.DataMember), CurrencyManager)
            dv = CType(cm.List, DataView)

            ' An empty grid clears the current event, so the buttons report that no feature is
            ' selected.
            If dv.Count = 0 Then
                m_CurrSelectedEvent = Nothing
                Exit Sub
            End If
            row = dv(cm.Position).Row

            ' Permanent_Identifier is the key under which FillEventGrid stored each SyncEvent, so
            ' this finds the model object behind the clicked row.
            m_CurrSelectedEvent = CType(m_collSyncEvents.Item(row.Item("Permanent_Identifier")), SyncEvent)
            m_CurrSelectedEvent.EventTabName = CType(row.Item("FeatureClass"), String)
            ' Despite its name, the FReachCode column holds ReachCode for events without a from/to
            ' pair. MatchArea relies on this when it queries waterbodies by this value.
            m_CurrSelectedEvent.ReachCode = CType(row.Item("FReachCode"), String)

            pFeat = m_CurrSelectedEvent.GeoDBFeature

            pSym = New SimpleMarkerSymbol
            pSym.ROP2 = esriRasterOpCode.esriROPNotXOrPen

            ' Each geometry gets its own flash symbol. Preview Trace is enabled only for
            ' polylines, because cmdPreviewTrace previews only the two ends of a line.
            If pFeat.Shape.GeometryType = esriGeometryType.esriGeometryPolyline Then
                pSym = MakeLineSym(RGB(255, 0, 0), 5)
                pSym.ROP2 = esriRasterOpCode.esriROPNotXOrPen

                Me.cmdPreviewTrace.Enabled = True
            ElseIf pFeat.Shape.GeometryType = esriGeometryType.esriGeometryPoint Then
                pSym = MakeMarkerSym(0)
                pSym.ROP2 = esriRasterOpCode.esriROPNotXOrPen

                Me.cmdPreviewTrace.Enabled = False
            ElseIf pFeat.ShapeCopy.GeometryType = esriGeometryType.esriGeometryPolygon Then
                pSym = MakeFillSym(RGB(255, 0, 0))
                pSym.ROP2 = esriRasterOpCode.esriROPNotXOrPen

                Me.cmdPreviewTrace.Enabled = False
            End If
            ' With the not-XOR raster op set above, Flash's default two passes draw and then erase
            ' the shape.
            Flash(pFeat.Shape, pSym)

            OutLineCurrFeat(pFeat.ShapeCopy, "SYNC", -1)

        Catch COMExc As COMException
            showErrorMessage(True, COMExc, "COM Error.")
        Catch excep As Exception
            showErrorMessage(True, excep, "HEM Error")
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Previews a line match without saving it. It runs PointEvents.PreviewEvent on the start point
    ''' as end 1 and on the end point as end 2. If both succeed, it records the candidate and
    ''' enables Accept Match. On any failure it clears the preview state, so Accept cannot use a
    ''' partial result.
    ''' </summary>
    Private Sub cmdPreviewTrace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPreviewTrace.Click

        Dim pFeat As IFeature
        Dim pEvtFeat As IFeature
        Dim pEvent As SyncEvent

        Dim pPt As IPoint
        Dim pPl As IPolyline
        Dim pMeasPt As PointEvents
        Dim pFromPt As IPoint
        Dim pToPt As IPoint
        Dim Candidate As clsCandidate

        Try

            ' Clears the state left by any earlier preview, so a failure below cannot be paired
            ' with an older preview polyline or flags.
            m_CandidateEvtSelect = Nothing
            m_PrevFeat = Nothing
            PreviewPolyline = Nothing
            StartLineFlag = Nothing
            EndLineFlag = Nothing

            If m_CurrSelectedEvent Is Nothing Then
                MsgBox("No feature is currently selected.", MsgBoxStyle.Information, "HEM: Synch Events")
                Exit Sub
            End If

            If m_CurrSelectedEvent.GeoDBFeature Is Nothing Then
                MsgBox("No feature is currently selected.", MsgBoxStyle.Information, "HEM: Synch Events")
                Exit Sub
            End If

            pEvent = m_CurrSelectedEvent

            pEvtFeat = pEvent.GeoDBFeature
            If pEvtFeat Is Nothing Then Exit Sub
            m_PrevFeat = pEvtFeat

            If pEvtFeat.Shape.GeometryType = esriGeometryType.esriGeometryPoint Then
                pPt = pEvtFeat.Shape

            ElseIf pEvtFeat.Shape.GeometryType = esriGeometryType.esriGeometryPolyline Then
                pMeasPt = New PointEvents

                pPl = pEvtFeat.Shape
                pFromPt = pPl.FromPoint
                pToPt = pPl.ToPoint

                ' The flag is reset before each call and is expected to be set to True by
                ' PreviewEvent. A stale True from an earlier run can therefore never let a failed
                ' end pass.
                m_CurrSelectedEvent.SuccessfulPreview = False
                pMeasPt.PreviewEvent(pFromPt.X, pFromPt.Y, mdlShared.Application, 1, m_CurrSelectedEvent)
                If m_CurrSelectedEvent.SuccessfulPreview = False Then
                    ClearElements()
                    m_PrevFeat = Nothing
                    PreviewPolyline = Nothing
                    StartLineFlag = Nothing
                    EndLineFlag = Nothing
                    Exit Sub
                End If

                m_CurrSelectedEvent.SuccessfulPreview = False
                ' The end point is previewed only after the start point has succeeded. Either
                ' failure clears the graphics and all four shared preview values.
                pMeasPt.PreviewEvent(pToPt.X, pToPt.Y, mdlShared.Application, 2, m_CurrSelectedEvent)
                If m_CurrSelectedEvent.SuccessfulPreview = False Then
                    ClearElements()
                    m_PrevFeat = Nothing
                    PreviewPolyline = Nothing
                    StartLineFlag = Nothing
                    EndLineFlag = Nothing
                    Exit Sub
                End If
            ElseIf pEvtFeat.Shape.GeometryType = esriGeometryType.esriGeometryPolygon Then
            End If

            ' Add candidate feature to global variable.
            Candidate = New clsCandidate
            ' For points and polygons no preview runs, yet the candidate is still recorded and
            ' Accept is enabled.
            Candidate.Feature = m_CurrSelectedEvent.GeoDBFeature
            m_CandidateEvtSelect = Candidate

            m_frmEvtSync.cmdAcceptMatch.Enabled = True

        Catch COMExc As COMException
            showErrorMessage(True, COMExc, "COM Error.")
        Catch excep As Exception
            showErrorMessage(True, excep, "HEM Error")
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Commits the previewed line match. It uses m_PrevFeat together with the shared
    ''' PreviewPolyline and start/end flags left by cmdPreviewTrace, then updates the multi-route
    ''' table with the same event date. On success it clears the graphics and removes the grid row.
    ''' </summary>
    Private Sub cmdAcceptMatch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAcceptMatch.Click

        Dim pFeatC As IFeatureClass
        Dim strEventDate As String

        Try

            ' An empty return string means the event was not written. The date string returned on
            ' success is passed on so that both updates share the same date.
            strEventDate = UpdateHEMEvent(m_PrevFeat, PreviewPolyline, "LINE", StartLineFlag, EndLineFlag)

            If strEventDate = "" Then
                MsgBox("Event was not updated.", MsgBoxStyle.Information, "HEM Tool Error")
                Exit Sub
            End If

            pFeatC = m_PrevFeat.Class

            ' A failure here leaves the event row in the grid and Accept enabled, so the user can
            ' see the event is not finished.
            If UpdateMultiRouteEvtTab(pFeatC, strEventDate) = False Then
                MsgBox("Multi Route Event Table not updated.", MsgBoxStyle.Exclamation, "HEM Error")
                Exit Sub
            End If

            ' clear elements, clear syncrhonize element, refreshgridrow().
            ClearElements()
            ClearSyncElement()
            RefreshGridRow()

            ' Disabling Accept forces a new preview before the next commit.
            m_frmEvtSync.cmdAcceptMatch.Enabled = False

        Catch COMExc As COMException
            showErrorMessage(True, COMExc, "COM Error.")
        Catch excep As Exception
            showErrorMessage(True, excep, "HEM Error")
        Finally

        End Try

    End Sub

    ' Handles the form's closing event.  
    Private Sub frmSyncEvents_Closing(ByVal sender As Object, _
        ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        ' Clear the global variable.
        m_frmEvtSync = Nothing

    End Sub

    ''' <summary>
    ''' Builds the list of events to synchronize. It requires an active edit session, then lets the
    ''' user choose event feature classes from the editable layers. It collects the currently
    ''' selected features of those classes and keeps each one whose ReachSMDate is earlier than the
    ''' newest REACHSMDATE recorded for its reach. Returns True once the grid is filled. Returns
    ''' False when not editing, when the choice is cancelled or empty, or on an error.
    ''' </summary>
    Public Function DetectHydroChange() As Boolean

        Dim pEditor As IEditor
        Dim pEditDataset As IEditLayers
        Dim pDataset As IDataset
        Dim pAUID As UID
        Dim pMap As IMap
        Dim pEnumLyr As IEnumLayer
        Dim pLayer As ILayer

        Dim pFLayer As IFeatureLayer
        Dim pQFilt As IQueryFilter
        Dim pSFilt As ISpatialFilter

        Dim pTableColl As Collection 'Check all EventFCs.
        Dim pTable As String

        Dim pSel As ISelectionSet
        Dim pEnumGeom As IEnumGeometry
        Dim pSelEvents As ISet
        Dim pSelFeature As IFeature
        Dim pFClass As IFeatureClass
        Dim frmSelEvtT As frmSelEventTabs
        Dim pFeatLyr As IFeatureLayer
        Dim pSelFeat As ISelectionSet

        Dim pFillRuleFC As IFeatureClass

        Dim pFieldsE As IFields
        Dim pFieldE As IField
        Dim intFieldsECount As Integer
        Dim i As Integer

        Dim lngSelEvents As Long

        Dim pFCCursor As IFeatureCursor

        Dim pLCursor As ICursor
        Dim pLyrFields As ILayerFields

        Dim strReachCode As String
        Dim pReachSM As Date
        Dim pCurrentDate As DateTime
        Dim pRowHEM As IRow

        Dim pFeatClass As IFeatureClass
        Dim tmpQFilter As IQueryFilter
        Dim pCheckFC As Boolean
        Dim pTable2 As ITable

        Dim strSQL As String
        Dim pSQLSyntax As ISQLSyntax
        Dim strTable As String
        Dim strFullTableName As String
        Dim strName As String
        Dim strOwner As String
        Dim strDB As String
        Dim pDS As IDataset
        Dim pEvtTableCursor As ICursor
        Dim pEvtRow As IRow
        Dim pEvtDate As DateTime
        Dim pReachDate As DateTime
        Dim strPIDField As String
        Dim strPermanentIdentifier As String

        Try

            pTableColl = New Collection

            ' Need to use EditTool to get the Event FC and save to the cls_var
            Dim pUID As New UIDClass
            ' Looks up an extension by CLSID and uses it as the IEditor whose state, workspace,
            ' map and editable layers drive the rest of the method.
            pUID.Value = "{F8842F20-BB23-11D0-802B-0000F8037368}"
            pEditor = Application.FindExtensionByCLSID(pUID)
            ' Without an edit session the method returns False and closes the form, if it is open.
            If pEditor.EditState = esriEditState.esriStateNotEditing Then
                MsgBox("Must be editing to Synchronize Events.", MsgBoxStyle.Information, _
                    "HEM: Synch Events")

                If Not m_frmEvtSync Is Nothing Then
                    m_frmEvtSync.Close()
                End If

                Return False
            End If
            m_pWorkspace = pEditor.EditWorkspace

            pEditDataset = pEditor
            pMap = pEditor.Map
            pAUID = New UIDClass
            ' Only layers matching this interface UID are enumerated, searching recursively into
            ' group layers.
            pAUID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}"
            pEnumLyr = pMap.Layers(pAUID, True)
            pEnumLyr.Reset()
            pLayer = pEnumLyr.Next
            Do Until pLayer Is Nothing

                If pLayer.Valid Then
                    If TypeOf pLayer Is IFeatureLayer Then
                        If pEditDataset.IsEditable(pLayer) = True Then
                            pFLayer = pLayer
                            pLyrFields = pFLayer
                            ' Only editable, valid feature layers with a Permanent_Identifier
                            ' field are offered as event classes. They are listed by browse name.
                            If pLyrFields.FindField("Permanent_Identifier") > 0 Then
                                pDataset = pFLayer.FeatureClass
                                pTableColl.Add(pDataset.BrowseName)
                            End If
                        End If
                    End If
                End If

                pLayer = pEnumLyr.Next
            Loop

            ' The selection dialog returns its choice through the m_EvtFCCollection global rather
            ' than a return value. Nothing means the user made no selection.
            frmSelEvtT = New frmSelEventTabs(pTableColl, "Select Event Featureclasses for Event Synchronization:")
            frmSelEvtT.ShowDialog()

            If m_EvtFCCollection Is Nothing Then
                Return False
            End If

            pTableColl = m_EvtFCCollection

            If pTableColl Is Nothing Then
                If Not m_frmEvtSync Is Nothing Then
                    m_frmEvtSync.Close()
                End If
                Return False
            End If


            ' An empty choice leaves the function with its default value, False, before any work
            ' or cursor change.
            If pTableColl.Count <= 0 Then Exit Function


            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            pSelEvents = New ESRI.ArcGIS.esriSystem.Set

            For Each pTable In pTableColl
                pLayer = getLayerByName2(pTable)

                pFLayer = pLayer
                ' Only features already selected in each chosen layer are examined. The layer is
                ' found again by browse name through getLayerByName2.
                pSel = CType(pFLayer, IFeatureSelection).SelectionSet
                lngSelEvents = pSel.Count
                If lngSelEvents > 0 Then
                    ' Search returns its cursor through a ByRef ICursor argument, so it goes
                    ' through a local of that type and is then used as a feature cursor.
                    Dim setCurs As ICursor = pFCCursor
                    pSel.Search(Nothing, False, setCurs)
                    pFCCursor = setCurs
                    pSelFeature = pFCCursor.NextFeature
                    Do Until pSelFeature Is Nothing
                        pSelEvents.Add(pSelFeature)

                        pSelFeature = pFCCursor.NextFeature
                    Loop
                End If
            Next

            ' Enumerate through the Event Set.
            pSelEvents.Reset()
            m_pSetEventsSync = New ESRI.ArcGIS.esriSystem.Set
            pSelFeature = pSelEvents.Next
            Do Until pSelFeature Is Nothing
                '' To find which Events need syncing, look at their ReachCode Route Featureclass
                '' and compare those dates to the HEM Event Table ReachSMDate value.
                '' 1. Get the Reachcode from the Event Featureclass
                '' 2. Query the Route Featureclass for that Reachcode
                '' 3. Compare the HEM Event Table ReachSMDate to the Route ReachSMDate Fields
                '' 4. If HEM.ReachSMDate <= Route.ReachSMDate, Add to Event SynchSet.

                ' take the reachcode and find all corresponding features _M. Then
                ' Loop through them to see if the Reach SM Date is > the Event Feature's ReachSMDate
                If IsMultiEvent(pSelFeature.Class) Then
                    If pSelFeature.Fields.FindField("Permanent_Identifier") > -1 Then
                        strPermanentIdentifier = pSelFeature.Value(pSelFeature.Fields.FindField("Permanent_Identifier"))
                        tmpQFilter = New QueryFilter
                        ' Doubling single quotes keeps the SQL literal intact: an identifier A'B
                        ' becomes 'A''B'.
                        tmpQFilter.WhereClause = "Permanent_Identifier = '" & Replace(strPermanentIdentifier, "'", "''") & "'"
                        pFeatClass = pSelFeature.Class
                        pDataset = CType(pFeatClass, IDataset)
                        pSQLSyntax = CType(pDataset.Workspace, ISQLSyntax)
                        strName = pDataset.Name
                        strTable = ""
                        strOwner = ""
                        strDB = ""
                        ' ParseTableName splits the qualified dataset name so the "_M" table is
                        ' opened under the same owner.
                        pSQLSyntax.ParseTableName(strName, strDB, strOwner, strTable)
                        pTable2 = GetTableByName2(pDataset.BrowseName & "_M", pDataset.Workspace, strOwner, True)

                        If pTable2.RowCount(tmpQFilter) > 0 Then
                            pEvtTableCursor = pTable2.Search(tmpQFilter, False)
                            pEvtRow = pEvtTableCursor.NextRow
                            pCheckFC = False
                            Do Until pEvtRow Is Nothing
                                strReachCode = pEvtRow.Value(pEvtRow.Fields.FindField("ReachCode"))
                                pEvtDate = pEvtRow.Value(pEvtRow.Fields.FindField("ReachSMDate"))
                                pReachDate = GetReachReachSMDate(strReachCode)
                                ' The comparison is strict. Equal dates are treated as in sync,
                                ' and a reach with no dates found yields Date.MinValue, which no
                                ' event date is below.
                                If pEvtDate < pReachDate Then
                                    pCheckFC = True
                                End If
                                pEvtRow = pEvtTableCursor.NextRow
                            Loop
                            pEvtTableCursor = Nothing
                            ' Dropping the cursor and forcing a collection lets its COM wrapper be
                            ' finalized before the next event opens another cursor.
                            GC.Collect()
                            If pCheckFC Then
                                m_pSetEventsSync.Add(pSelFeature)
                            End If
                        End If
                    End If
                Else
                    ' Single-route events store ReachCode and ReachSMDate on the feature itself.
                    ' They need syncing only when their own date is strictly earlier than the
                    ' reach's newest date.
                    strReachCode = pSelFeature.Value(pSelFeature.Fields.FindField("ReachCode"))
                    pEvtDate = pSelFeature.Value(pSelFeature.Fields.FindField("ReachSMDate"))
                    pReachDate = GetReachReachSMDate(strReachCode)

                    If pEvtDate < pReachDate Then
                        m_pSetEventsSync.Add(pSelFeature)
                    End If
                End If
                pSelFeature = pSelEvents.Next
            Loop

            ' Reset the Event Set and Fill the form.
            m_pSetEventsSync.Reset()
            ' The Reset just above is required, because FillEventGrid reads the set with Next from
            ' its current position.
            FillEventGrid(m_pSetEventsSync)

            System.Windows.Forms.Cursor.Current = Cursors.Default

            ' A freshly loaded grid has nothing previewed, so Accept Match starts disabled.
            m_frmEvtSync.cmdAcceptMatch.Enabled = False

            Return True

        Catch COMExc As COMException
            showErrorMessage(True, COMExc, "COM Error.")
            Return False
        Catch excep As Exception
            showErrorMessage(True, excep, "HEM Error")
            Return False
        Finally
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End Try

    End Function

    ''' <summary>
    ''' Rebuilds the grid from the set. It makes one row per feature, with a Status column followed
    ''' by identifier, from/to reach codes and measures, and the feature class name. For each row it
    ''' registers a SyncEvent that keeps both the feature and its DataRow, under its
    ''' Permanent_Identifier.
    ''' </summary>
    Private Sub FillEventGrid(ByVal pSet As ISet)

        Dim blnPoint As Boolean
        Dim blnArea As Boolean
        Dim blnLine As Boolean

        Dim strPID As String
        Dim strFCName As String
        Dim lngSetCount As Integer

        Dim colAddColumn1 As FormattableTextBoxColumn
        Dim colAddColumn2 As FormattableTextBoxColumn
        Dim colAddColumn3 As FormattableTextBoxColumn
        Dim colAddColumn4 As FormattableTextBoxColumn
        Dim colAddColumn5 As FormattableTextBoxColumn
        Dim colAddColumn6 As FormattableTextBoxColumn
        Dim colAddColumn7 As FormattableTextBoxColumn
        Dim cstyle As DataGridTableStyle
        Dim col1 As DataColumn
        Dim col2 As DataColumn
        Dim col3 As DataColumn
        Dim col4 As DataColumn
        Dim col5 As DataColumn
        Dim col6 As DataColumn
        Dim col7 As DataColumn
        Dim row As DataRow
        Dim sData As DataSet
        Dim tEvents As DataTable
        Dim pFeature As IFeature
        Dim iCounter As Integer
        Dim strMeas As String
        Dim strReachCode As String
        Dim pDS As IDataset

        Dim pDG As DataGrid
        Dim pEvent As SyncEvent
        Dim strWarnings As String

        Try
            pDG = Me.grdEvents

            sData = New DataSet("EventSet")
            tEvents = New DataTable("EventRecords")

            ' The columns are added Status first, so row indexes 0 to 6 are Status,
            ' Permanent_Identifier, FReachCode, FMeasure, TReachCode, TMeasure and FeatureClass.
            ' FormatGridRow relies on Status being column 0.
            col7 = New DataColumn
            col7.DataType = Type.GetType("System.String")
            col7.ColumnName = "Status"
            tEvents.Columns.Add(col7)

            col1 = New DataColumn
            col1.DataType = Type.GetType("System.String")
            col1.ColumnName = "Permanent_Identifier"
            tEvents.Columns.Add(col1)

            col2 = New DataColumn
            col2.DataType = Type.GetType("System.String")
            col2.ColumnName = "FReachCode"
            tEvents.Columns.Add(col2)

            col3 = New DataColumn
            col3.DataType = Type.GetType("System.String")
            col3.ColumnName = "FMeasure"
            tEvents.Columns.Add(col3)

            col4 = New DataColumn
            col4.DataType = Type.GetType("System.String")
            col4.ColumnName = "TReachCode"
            tEvents.Columns.Add(col4)

            col5 = New DataColumn
            col5.DataType = Type.GetType("System.String")
            col5.ColumnName = "TMeasure"
            tEvents.Columns.Add(col5)

            col6 = New DataColumn
            col6.DataType = Type.GetType("System.String")
            col6.ColumnName = "FeatureClass"
            tEvents.Columns.Add(col6)

            sData.Tables.Add(tEvents)
            pDG.SetDataBinding(sData, "EventRecords")
            pDG.ReadOnly = True

            ' The collection is replaced on every fill, so keys from an earlier run cannot clash.
            m_collSyncEvents = New Collection

            ' Runs exactly Count times calling Next, so the caller must have reset the set
            ' beforehand.
            For iCounter = 0 To pSet.Count - 1
                pFeature = pSet.Next
                row = tEvents.NewRow()
                ' Every row starts as "Needs Edit", which FormatGridRow draws in bold red.
                row(0) = "Needs Edit"
                row(1) = pFeature.Value(pFeature.Fields.FindField("Permanent_Identifier"))
                ' Point and area events have ReachCode and Measure instead of FReachCode and
                ' FMeasure, so those fill the "F" columns. Features with neither leave the cell
                ' empty.
                If pFeature.Fields.FindField("FReachCode") = -1 Then
                    If pFeature.Fields.FindField("ReachCode") <> -1 Then
                        row(2) = pFeature.Value(pFeature.Fields.FindField("ReachCode"))
                    End If
                Else
                    row(2) = pFeature.Value(pFeature.Fields.FindField("FReachCode"))
                End If

                If pFeature.Fields.FindField("FMeasure") = -1 Then
                    If pFeature.Fields.FindField("Measure") <> -1 Then
                        ' Measures are shown with four decimals, so 12.3 appears as "12.3000".
                        row(3) = FormatNumber(pFeature.Value(pFeature.Fields.FindField("Measure")), 4)
                    End If
                Else
                    row(3) = FormatNumber(pFeature.Value(pFeature.Fields.FindField("FMeasure")), 4)
                End If

                ' Events without TReachCode or TMeasure leave those cells null, and the column
                ' NullText of "" shows them blank.
                If pFeature.Fields.FindField("TReachCode") = -1 Then
                    If pFeature.Fields.FindField("ReachCode") <> -1 Then

                    End If
                Else
                    row(4) = pFeature.Value(pFeature.Fields.FindField("TReachCode"))
                End If

                If pFeature.Fields.FindField("TMeasure") = -1 Then
                    If pFeature.Fields.FindField("Measure") <> -1 Then

                    End If
                Else
                    row(5) = FormatNumber(pFeature.Value(pFeature.Fields.FindField("TMeasure")), 4)
                End If

                pDS = CType(pFeature.Class, IDataset)

                If Not pDS Is Nothing Then
                    row(6) = pDS.BrowseName
                End If

                tEvents.Rows.Add(row)

                ' Add the event model class to the collection.  The row object 
                ' is also stored in the model object for future reference.   
                pEvent = New SyncEvent(pFeature.Value(pFeature.Fields.FindField("Permanent_Identifier")), _
                                        pFeature, row)
                ' A repeated Permanent_Identifier makes Collection.Add throw. The handler below
                ' reports it and the rest of the set is not loaded, although the row was already
                ' added to the table.
                m_collSyncEvents.Add(pEvent, pFeature.Value(pFeature.Fields.FindField("Permanent_Identifier")))


            Next iCounter

            ' The MappingName must equal the DataTable name bound above, or the grid ignores this
            ' style.
            Dim tableStyle As New DataGridTableStyle
            tableStyle.MappingName = "EventRecords"

            ' Add new columns to this table style.  

            ' First Column  
            colAddColumn1 = New FormattableTextBoxColumn
            With colAddColumn1
                .MappingName = "Status"
                .Width = 75
                .HeaderText = "Status"
            End With
            ' Each formattable column raises SetCellFormat for every cell painted. FormatGridRow
            ' changes only column 0 and leaves the others with default formatting.
            AddHandler colAddColumn1.SetCellFormat, AddressOf FormatGridRow
            tableStyle.GridColumnStyles.Add(colAddColumn1)

            ' Second Column   
            colAddColumn2 = New FormattableTextBoxColumn
            With colAddColumn2
                .MappingName = "Permanent_Identifier"
                .Width = 125
                .HeaderText = "Permanent_Identifier"
            End With
            AddHandler colAddColumn2.SetCellFormat, AddressOf FormatGridRow
            tableStyle.GridColumnStyles.Add(colAddColumn2)

            ' Third Column   
            colAddColumn3 = New FormattableTextBoxColumn
            With colAddColumn3
                .MappingName = "FReachCode"
                .Width = 125
                .HeaderText = "FReachCode/ReachCode"
            End With
            AddHandler colAddColumn3.SetCellFormat, AddressOf FormatGridRow
            tableStyle.GridColumnStyles.Add(colAddColumn3)

            ' Fourth Column  
            colAddColumn4 = New FormattableTextBoxColumn
            With colAddColumn4
                .MappingName = "FMeasure"
                .Width = 75
                .HeaderText = "FMeasure/Measure"
                .Alignment = HorizontalAlignment.Right
            End With
            AddHandler colAddColumn4.SetCellFormat, AddressOf FormatGridRow
            tableStyle.GridColumnStyles.Add(colAddColumn4)

            ' Fifth Column   
            colAddColumn5 = New FormattableTextBoxColumn
            With colAddColumn5
                .MappingName = "TReachCode"
                .Width = 125
                .HeaderText = "TReachCode"
                .NullText = ""
            End With
            AddHandler colAddColumn5.SetCellFormat, AddressOf FormatGridRow
            tableStyle.GridColumnStyles.Add(colAddColumn5)

            ' Sixth Column  
            colAddColumn6 = New FormattableTextBoxColumn
            With colAddColumn6
                .MappingName = "TMeasure"
                .Width = 75
                .HeaderText = "TMeasure"
                .Alignment = HorizontalAlignment.Right
                .NullText = ""
            End With
            AddHandler colAddColumn6.SetCellFormat, AddressOf FormatGridRow
            tableStyle.GridColumnStyles.Add(colAddColumn6)

            ' Seventh Column  
            colAddColumn7 = New FormattableTextBoxColumn
            With colAddColumn7
                .MappingName = "FeatureClass"
                .Width = 110
                .HeaderText = "FeatureClass"
                .Alignment = HorizontalAlignment.Left
                .NullText = ""
            End With
            tableStyle.GridColumnStyles.Add(colAddColumn7)

            pDG.TableStyles.Add(tableStyle)
            ' The caption shows how many rows were loaded. RefreshGridRow rewrites it as rows are
            ' removed.
            pDG.CaptionText = "Events to synchronize (" + tEvents.Rows.Count.ToString & "):"

        Catch COMExc As COMException
            showErrorMessage(True, COMExc, "COM Error.")
        Catch excep As Exception
            showErrorMessage(True, excep, "HEM Error")
        Finally


        End Try

    End Sub

    ''' <summary>
    ''' Draws a geometry directly on the screen display lTimes times, pausing lMillisecs before each
    ''' pass, without touching the map's graphics. Polylines and points have their own draw calls,
    ''' and every other type is drawn as a polygon.
    ''' </summary>
    Private Sub Flash(ByVal pGeom As IGeometry, ByVal pSym As ISymbol, Optional ByVal lTimes As Long = 2, Optional ByVal lMillisecs As Long = 100)

        Dim pMap As IMap
        Dim pScreenDisplay As IScreenDisplay

        Dim pDrawGeom As IGeometry
        Dim lCount As Long

        Try

            pMap = GetAV()
            ' Projecting a clone into the map's spatial reference keeps the feature's own geometry
            ' unchanged while the drawing lines up with the map.
            pDrawGeom = Clone(pGeom)
            pDrawGeom.Project(pMap.SpatialReference)
            For lCount = 1 To lTimes
                Call System.Threading.Thread.Sleep(lMillisecs)
                pScreenDisplay = GetAV.ScreenDisplay
                ' Drawing without a screen cache paints straight to the window, so a later refresh
                ' of the view removes whatever is left.
                pScreenDisplay.StartDrawing(pScreenDisplay.hDC, esriScreenCache.esriNoScreenCache)
                pScreenDisplay.SetSymbol(pSym)
                If pDrawGeom.GeometryType = esriGeometryType.esriGeometryPolyline Then
                    pScreenDisplay.DrawPolyline(pDrawGeom)
                ElseIf pDrawGeom.GeometryType = esriGeometryType.esriGeometryPoint Then
                    pScreenDisplay.DrawPoint(pDrawGeom)
                Else
                    pScreenDisplay.DrawPolygon(pDrawGeom)
                End If
                pScreenDisplay.FinishDrawing()
            Next

        Catch COMExc As COMException
            showErrorMessage(True, COMExc, "COM Error.")
        Catch excep As Exception
            showErrorMessage(True, excep, "HEM Error")
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Re-matches a line event automatically by passing its start and end points, as ends 1 and 2,
    ''' to PointEvents.ModifyEvent. Outcomes are read back through the m_CandidateEvtSelect global.
    ''' The grid row is removed only after both ends succeed.
    ''' </summary>
    Private Sub MatchLine(ByVal pFeature As IFeature)

        Dim pLine As IPolyline
        Dim pMeasPt As PointEvents
        Dim pFromPt As IPoint
        Dim pToPt As IPoint
        Dim Candidate As clsCandidate

        Try

            pLine = pFeature.Shape

            ' Add candidate feature to global variable.
            Candidate = New clsCandidate
            Candidate.Feature = pFeature
            m_CandidateEvtSelect = Candidate

            pFromPt = pLine.FromPoint
            pToPt = pLine.ToPoint

            pMeasPt = New PointEvents

            pMeasPt.ModifyEvent(pFromPt.X, pFromPt.Y, mdlShared.Application, 1)

            ' After each call the global may be Nothing, or may report failure. Either case stops
            ' the match, so the end point is not edited after a failed start and the row stays in
            ' the grid.
            If Not m_CandidateEvtSelect Is Nothing Then
                If m_CandidateEvtSelect.SuccessfulEdit = False Then
                    ClearElements()
                    Exit Sub
                End If
            Else
                Exit Sub
            End If

            pMeasPt.ModifyEvent(pToPt.X, pToPt.Y, mdlShared.Application, 2)

            If Not m_CandidateEvtSelect Is Nothing Then
                If m_CandidateEvtSelect.SuccessfulEdit = False Then
                    ClearElements()
                    Exit Sub
                End If
            Else
                Exit Sub
            End If

            ' Clear any lingering sketch symbols
            ClearSyncElement()

            'Refresh the Sync Form:
            RefreshGridRow()

        Catch COMExc As COMException
            showErrorMessage(True, COMExc, "COM Error.")
        Catch excep As Exception
            showErrorMessage(True, excep, "HEM Error")
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Re-matches a point event through a single ModifyEvent call. End index 0 distinguishes it
    ''' from the two line ends. The grid row and sync graphic are cleared only when the edit reports
    ''' success.
    ''' </summary>
    Private Sub MatchPoint(ByVal pFeature As IFeature)

        Dim pPt As IPoint
        Dim pMeasPt As PointEvents
        Dim Candidate As clsCandidate

        Try

            pPt = pFeature.Shape

            ' Add candidate feature to global variable.
            Candidate = New clsCandidate
            Candidate.Feature = pFeature
            m_CandidateEvtSelect = Candidate

            pMeasPt = New PointEvents
            pMeasPt.ModifyEvent(pPt.X, pPt.Y, mdlShared.Application, 0)

            ' If Edit is not successful then don't update the grid row and clear Sync Elements:
            If m_CandidateEvtSelect.SuccessfulEdit = True Then
                ' Clear any lingering sketch symbols
                ClearSyncElement()

                'Refresh the Sync Form:
                RefreshGridRow()
            End If

        Catch COMExc As COMException
            showErrorMessage(True, COMExc, "COM Error.")
        Catch excep As Exception
            showErrorMessage(True, excep, "HEM Error")
        Finally

        End Try


    End Sub

    ''' <summary>
    ''' Auto-matches an area event. It finds the waterbody features carrying the event's reach code,
    ''' lets clsSyncPolygon derive a new polygon and reach, and writes them into the event in one
    ''' undoable edit operation. The new values are the shape, ReachCode, EventDate, ReachSMDate
    ''' and, when present, the COMID attributes. Any exception aborts an open operation.
    ''' </summary>
    Private Sub MatchArea(ByVal pEvtFeat As IFeature)

        ' Match the Event to the new reach using the Waterbody Target Layer in the TOC.

        Dim pFC As IFeatureCursor
        Dim pSourceArray As IArray
        Dim pTargetArray As IArray
        Dim pWBFCLayer As IFeatureLayer
        Dim pWBFC As IFeatureClass
        Dim pFeat As IFeature
        Dim pQFilt As IQueryFilter
        Dim pSyncPoly As clsSyncPolygon
        Dim strStartReach As String
        Dim ReachSMDate As Date
        Dim pDataset As IDataset
        Dim pEditor As IEditor
        Dim pElemSource As IElement
        Dim pElemTarget As IElement
        Dim strPID As String
        Dim pMxDoc As IMxDocument
        Dim pFillSymbol As ISymbol
        Dim pEvtEnv As IEnvelope
        Dim pUID As New UIDClass

        Try

            pSourceArray = New ArrayClass
            pTargetArray = New ArrayClass
            pQFilt = New QueryFilterClass

            pUID.Value = "{F8842F20-BB23-11D0-802B-0000F8037368}"
            pEditor = GetHEMApp.FindExtensionByCLSID(pUID)

            ' The old event extent is captured before the shape changes, then enlarged by 20%, so
            ' the later partial refresh covers where the old polygon was drawn.
            pEvtEnv = pEvtFeat.ShapeCopy.Envelope
            pEvtEnv.Expand(1.2, 1.2, True)

            pWBFCLayer = GetWBLayer()
            If pWBFCLayer Is Nothing Then
                MsgBox("Could not find Waterbody featureclass in TOC. No area event will be created." + Chr(13) + _
                        "Please add Waterbody data to ArcMap for synchronizing area events.", MsgBoxStyle.Information, "HEM: Sync Events")
                Exit Sub
            End If
            If Not pWBFCLayer.Valid Then
                MsgBox("Waterbody layer in TOC is not valid. No area event will be created." + Chr(13) + _
                        "Please add valid Waterbody data to ArcMap for synchronizing area events.", MsgBoxStyle.Information, "HEM: Sync Events")
                Exit Sub
            End If

            pWBFC = pWBFCLayer.FeatureClass
            If pWBFC Is Nothing Then Exit Sub

            ' The reach code comes from the current grid row's FReachCode column, which for area
            ' events holds the feature's ReachCode.
            pQFilt.WhereClause = "ReachCode = '" & Replace(m_CurrSelectedEvent.ReachCode, "'", "''") & "'"

            pFC = pWBFC.Search(pQFilt, False)

            pFeat = pFC.NextFeature
            Do Until pFeat Is Nothing

                pTargetArray.Add(pFeat)

                pFeat = pFC.NextFeature

            Loop

            ' Without at least one waterbody for the reach there is nothing to match against, and
            ' no edit operation is started.
            If pTargetArray.Count < 1 Then
                MsgBox("Could not find Waterbody target for this reachcode: " & m_CurrSelectedEvent.ReachCode, MsgBoxStyle.Information, "HEM: Sync Events")
                Exit Sub
            End If

            pSyncPoly = New clsSyncPolygon
            pSyncPoly.InPolygon = pEvtFeat.ShapeCopy
            pSyncPoly.TargetArray = pTargetArray
            pSyncPoly.WaterbodyFC = pWBFC

            ' SyncPolygon returning False means no automatic result, so the event is left
            ' unchanged and the user is told to edit it manually.
            If pSyncPoly.SyncPolygon = False Then
                MsgBox("Could not Auto Match this event. Edit manually.", MsgBoxStyle.Information, "HEM: Sync Events")
                Exit Sub
            End If
            pDataset = CType(pWBFC, IDataset)

            ' The operation wraps all attribute and shape changes, so StopOperation commits them
            ' as a single undo step. AbortOperation in the handlers discards them on an exception.
            pEditor.StartOperation()

            ' The new ReachSMDate is read for the event's original reach code, although the stored
            ' ReachCode becomes NewReach from the polygon matcher.
            ReachSMDate = GetReachSMDate(pDataset.Workspace, m_CurrSelectedEvent.ReachCode)
            pEvtFeat.Shape = pSyncPoly.NewPolygon

            pEvtFeat.Value(pEvtFeat.Fields.FindField("ReachCode")) = pSyncPoly.NewReach
            pEvtFeat.Value(pEvtFeat.Fields.FindField("EventDate")) = Now
            pEvtFeat.Value(pEvtFeat.Fields.FindField("ReachSMDate")) = ReachSMDate

            ' Update COMID Attributes
            ' get id value from event Feature
            strPID = ""
            ' CalcIDValues receives the permanent identifier, or an empty string when the class
            ' has no such field. It runs only for classes that have a COMID field.
            If pEvtFeat.Fields.FindField("PERMANENT_IDENTIFIER") > -1 Then
                strPID = pEvtFeat.Value(pEvtFeat.Fields.FindField("PERMANENT_IDENTIFIER"))
            End If

            If pEvtFeat.Fields.FindField("COMID") > -1 Then
                CalcIDValues(pEvtFeat, strPID, False)
            End If

            pEvtFeat.Store()

            pEditor.StopOperation("HEM: Auto Match")

            ' Flash the Selected Feature
            pFillSymbol = New SimpleFillSymbol
            pFillSymbol.ROP2 = esriRasterOpCode.esriROPNotXOrPen

            pFillSymbol = MakeFillSym(RGB(255, 0, 0))
            pFillSymbol.ROP2 = esriRasterOpCode.esriROPNotXOrPen

            Flash(pEvtFeat.Shape, pFillSymbol)

            pMxDoc = Application.Document
            ' The foreground refresh over the enlarged old extent removes leftover drawings around
            ' the changed event.
            pMxDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewForeground, Nothing, pEvtEnv)

            'Clear the Syncrhonize Event Form elements.
            ClearSyncElement()
            RefreshGridRow()

        Catch COMExc As COMException
            ' Aborting only when an operation is open keeps the abort from failing when the error
            ' happened before StartOperation.
            If IsInEditOp(pEditor.EditWorkspace) Then pEditor.AbortOperation()
            showErrorMessage(True, COMExc, "COM Error.")
        Catch excep As Exception
            If IsInEditOp(pEditor.EditWorkspace) Then pEditor.AbortOperation()
            showErrorMessage(True, excep, "HEM Error")
        Finally
            ' The references are released and collected in Finally, so cursors and COM objects are
            ' freed on every exit path.
            pFC = Nothing
            pSourceArray = Nothing
            pTargetArray = Nothing
            pWBFCLayer = Nothing
            pWBFC = Nothing
            pFeat = Nothing
            pQFilt = Nothing
            ReachSMDate = Nothing
            pDataset = Nothing
            pEvtEnv = Nothing
            pUID = Nothing
            System.GC.Collect()
        End Try

    End Sub

    ''' <summary>
    ''' Removes the current event's row after a successful match and updates the caption count. The
    ''' SyncEvent stays in m_collSyncEvents and remains the current event.
    ''' </summary>
    Public Sub RefreshGridRow()
        Dim pDR As DataRow
        Dim pDS As DataSet
        Dim pDT As DataTable
        Dim lngRowCount As Integer
        Dim pFeat As IFeature

        Try

            If m_CurrSelectedEvent Is Nothing Then Exit Sub
            If m_CurrSelectedEvent.GeoDBFeature Is Nothing Then Exit Sub

            pFeat = m_CurrSelectedEvent.GeoDBFeature
            pDR = m_CurrSelectedEvent.DataRow
            ' Rows created with NewRow and Rows.Add are still in the Added state, so Delete
            ' removes them from Rows entirely. A grid of 5 rows therefore shows 4 in the caption.
            pDR.Delete()

            pDS = CType(grdEvents.DataSource, DataSet)
            pDT = pDS.Tables.Item(0)
            lngRowCount = pDT.Rows.Count
            grdEvents.CaptionText = "Events to synchronize (" + lngRowCount.ToString + "):"

        Catch COMExc As COMException
            showErrorMessage(True, COMExc, "COM Error.")
        Catch excep As Exception
            showErrorMessage(True, excep, "HEM Error")
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Colours the Status cell of each row by its text. Statuses other than the three named below
    ''' keep the grid's default brush and font.
    ''' </summary>
    Private Sub FormatGridRow(ByVal sender As Object, ByVal e As DataGridFormatCellEventArgs)

        ' The status column is the first column of the DataGrid so the ColumnNumber is "0".
        ' The "Status" values are:
        ' "Needs Edit": RED
        ' "Unable to Match": BROWN
        ' "Matched": GREEN
        Dim status As String

        If e.Column = 0 Then
            ' The status is read back through the grid's own Item(row, column), so e.Row is taken
            ' as a position in the grid's view.
            status = CType(Me.grdEvents.Item(e.Row, 0), String)
            If status = "Needs Edit" Then
                e.ForeBrush = Me.brushNeedsEdit
                e.TextFont = Me.fontBold
            ElseIf status = "Unable to Match" Then
                e.ForeBrush = Me.brushUnabletoMatch
                e.TextFont = Me.fontBold
            ElseIf status = "Matched" Then
                e.ForeBrush = Me.brushMatches
                e.TextFont = Me.fontBold
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the newest REACHSMDATE recorded for a reach code in the NHDREACHCODE_COMID table.
    ''' Returns Date.MinValue (Nothing) when the code is blank, when no row matches, or on an error.
    ''' DetectHydroChange compares event dates against this value.
    ''' </summary>
    Private Function GetReachReachSMDate(ByVal strReachCode As String) As Date

        Dim pTable As ITable
        Dim pTabCur As ICursor
        Dim pQFilt As IQueryFilter
        Dim pRow As IRow
        Dim pSQLSyntax As ISQLSyntax
        Dim pDate As Date
        Dim pReturnDate As Date
        Dim pDT As Date
        Dim pFC As IFeatureClass
        Dim pDS As IDataset

        Try

            ' A blank code skips the query. The function result keeps its default value,
            ' Date.MinValue.
            If Trim(strReachCode) = "" Then GoTo MyExit

            ' The table is found only once. The owner is parsed from the route feature class's
            ' qualified name, so the table is opened under the same owner.
            If m_pTabReachCodeComID Is Nothing Then
                pFC = GetRouteFC("ROUTE")
                pDS = pFC

                pSQLSyntax = CType(pDS.Workspace, ISQLSyntax)

                Dim name As String = pDS.Name
                Dim tbl As String = ""
                Dim own As String = ""
                Dim db As String = ""
                pSQLSyntax.ParseTableName(name, db, own, tbl)

                m_pTabReachCodeComID = GetTableByName2("NHDREACHCODE_COMID", pFC.FeatureDataset.Workspace, _
                                                       own, True)
            End If

            pQFilt = New QueryFilter

            pQFilt.WhereClause = "REACHCODE =  '" & Replace(strReachCode, "'", "''") & "'"

            pTabCur = m_pTabReachCodeComID.Search(pQFilt, False)
            pRow = pTabCur.NextRow
            ' With no matching row the result is Date.MinValue, which no event date is earlier
            ' than, so DetectHydroChange leaves such events out.
            If pRow Is Nothing Then
                GetReachReachSMDate = Nothing
                GoTo MyExit
            End If

            ' Starting from the first row and keeping the larger date gives the maximum over all
            ' rows for the code. For example, three rows with an older, a middle and a newest date
            ' return the newest.
            pDate = pRow.Value(pRow.Fields.FindField("REACHSMDATE"))
            Do Until pRow Is Nothing
                pDT = pRow.Value(pRow.Fields.FindField("REACHSMDATE"))
                If pDT > pDate Then
                    pDate = pDT
                End If
                pRow = pTabCur.NextRow
            Loop

            GetReachReachSMDate = pDate

MyExit:

        Catch COMExc As COMException
            showErrorMessage(True, COMExc, "COM Error.")
            GetReachReachSMDate = Nothing
        Catch excep As Exception
            showErrorMessage(True, excep, "HEM Error")
            GetReachReachSMDate = Nothing
        Finally
            pTabCur = Nothing
            pFC = Nothing
            pSQLSyntax = Nothing
            pQFilt = Nothing
            pRow = Nothing
            ' Forcing collection after releasing the cursor lets its COM wrapper be finalized now
            ' rather than at some later collection.
            System.GC.Collect()
        End Try

    End Function

    ''' <summary>
    ''' Scans the map's layers in enumeration order and returns the feature class of the first valid
    ''' layer that fits pType. "EVENT" needs a case-insensitive browse-name match with pFCName.
    ''' "ROUTE" needs a browse name ending in "FLOWLINE". Any other pType, or no match, returns
    ''' Nothing.
    ''' </summary>
    Private Function GetRouteFC(ByVal pType As String, _
                            Optional ByVal pFCName As String = "", _
                            Optional ByVal pApp As IApplication = Nothing) As IFeatureClass

        Dim pUID As UID
        Dim pEnumLyr As IEnumLayer
        Dim pLayer As ILayer
        Dim pFeatLyr As IFeatureLayer2
        Dim pFC As IFeatureClass
        Dim pMap As IMap
        Dim pHEMApp As IApplication
        Dim pMxDoc As IMxDocument
        Dim pDS As IDataset

        Try

            'This function is used to find the appropriate HEM Layer

            ' MIGHT need to refine this function to find the PROPER Flow or Coast Line depending on the
            ' waterbody id - comid attribute.  Currently this might return multiple FC
            ' if both Flow and Coast are present.

            pUID = New UID

            ' When no application is passed in, the layers come from the focus map of the
            ' application returned by GetHEMApp.
            If pApp Is Nothing Then
                pHEMApp = GetHEMApp()
                pMxDoc = pHEMApp.Document
            Else
                pMxDoc = pApp.Document
            End If

            pMap = pMxDoc.FocusMap
            pUID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}"
            pEnumLyr = pMap.Layers(pUID, True)
            pEnumLyr.Reset()
            pLayer = pEnumLyr.Next
            Do Until pLayer Is Nothing

                If pLayer.Valid Then
                    pFeatLyr = pLayer
                    pFC = pFeatLyr.FeatureClass
                    pDS = pFC
                    If UCase(pType) = "EVENT" Then
                        If UCase(pDS.BrowseName) = UCase(pFCName) Then
                            GetRouteFC = pFC
                            Exit Function
                        End If
                    ElseIf UCase(pType) = "ROUTE" Then
                        ' Only the last 8 characters are compared, so a browse name such as
                        ' "NHDFlowline" qualifies whatever its prefix.
                        If UCase(Strings.Right(pDS.BrowseName, 8)) = UCase("FLOWLINE") Then
                            GetRouteFC = pFC
                            Exit Function
                        End If
                    End If
                End If

                pLayer = pEnumLyr.Next
            Loop

' Reaching this point without a match leaves the function result at its default, Nothing.
MyExit:
        Catch COMExc As COMException
            showErrorMessage(True, COMExc, "COM Error.")
            GetRouteFC = Nothing
        Catch excep As Exception
            showErrorMessage(True, excep, "HEM Error")
            GetRouteFC = Nothing
        Finally
            pUID = Nothing
            pEnumLyr = Nothing
            pLayer = Nothing
            pFeatLyr = Nothing
            pFC = Nothing
            pMap = Nothing
            pHEMApp = Nothing
            pMxDoc = Nothing
            pDS = Nothing

        End Try

    End Function

End Class
