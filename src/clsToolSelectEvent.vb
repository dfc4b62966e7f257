' An ArcMap tool that lets the user click or drag a box on the map, selects the features under it,
' then collects selected event features into a Set for SelEvents. OnClick binds m_pActiveView to
' the focus map, and the mouse handlers rely on it, so OnClick must run before the first mouse
' press. OnMouseDown records the start point and raises a flag. OnMouseMove creates the envelope
' feedback on the first drag movement and stretches it afterwards. OnMouseUp selects by the box
' (or by the point on a plain click), then walks every layer and keeps features according to the
' task chosen in mUCEditTask. The drag state is reset at the end of each gesture.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CartoUI
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Editor

''' <summary>
''' The three GUID constants below give the class its COM identity for registration, so changing any
''' of them makes it a different COM component.
''' </summary>
<ComClass(clsToolSelectEvent.ClassId, clsToolSelectEvent.InterfaceId, clsToolSelectEvent.EventsId)> _
Public Class clsToolSelectEvent
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseTool

#Region "COM GUIDs"
    Public Const ClassId As String = "670D03E6-3850-4E49-A4FE-8E160C9ABFD1"
    Public Const InterfaceId As String = "AFEA39A9-5888-4D19-A0A5-04036ABAD899"
    Public Const EventsId As String = "D332706E-894C-406F-AA20-AA5397B7ED4E"
#End Region

    ''' <summary>
    ''' Created only once a drag begins, so Nothing at mouse-up means the gesture was a plain click.
    ''' </summary>
    Private m_pFeedbackEnv As INewEnvelopeFeedback
    ''' <summary>
    ''' Map point of the press, replaced on each drag movement; on a plain click it is the geometry
    ''' passed to SelectByShape.
    ''' </summary>
    Private m_pPoint As IPoint
    ''' <summary>
    ''' True from mouse-down until mouse-up; OnMouseMove draws feedback only while it is set.
    ''' </summary>
    Private m_bIsMouseDown As Boolean
    ''' <summary>
    ''' Assigned in OnClick from the focus map; the mouse handlers call through it without checking
    ''' for Nothing.
    ''' </summary>
    Private m_pActiveView As IActiveView
    ''' <summary>
    ''' Re-fetched each time Enabled is evaluated.
    ''' </summary>
    Private m_pEditor As IEditor
    Public Sub New()

        m_category = "HEM"
        m_caption = "Select Event"   'localizable text
        m_message = "Selects an existing event record. Draw a box to select a feature." 'localizable text
        m_toolTip = "Selects an existing event record. Draw a box to select a feature." 'localizable text
        m_name = "HEM_Event_Select" 'unique id, non-localizable (e.g. "MyCategory_ArcMapTool")
        Try
            ' GetManifestResourceStream returns Nothing when the resource is absent, and the
            ' Bitmap constructor then throws ArgumentException. The catch below clears the bitmap
            ' when the Stream constructor threw it; any other ArgumentException is swallowed
            ' without action.
            m_bitmap = New Bitmap(GetType(clsToolSelectEvent).Assembly.GetManifestResourceStream("DORDEZO.imgHEMEventSelect.bmp"))
        Catch ex As ArgumentException
            If ex.TargetSite.ToString = "Void .ctor(System.IO.Stream)" Then m_bitmap = Nothing
        End Try

    End Sub


    ''' <summary>
    ''' The hook is kept only when it is an ArcMap application; any other hook leaves Application
    ''' unset.
    ''' </summary>
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then
            If TypeOf hook Is IMxApplication Then
                Application = hook
            End If
        End If
    End Sub

    ''' <summary>
    ''' Always allows the tool to be switched off.
    ''' </summary>
    Public Overrides Function Deactivate() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Runs when the tool is picked. It points m_pActiveView at the focus map before any checks, so
    ''' the view is bound even if the metadata check below exits early.
    ''' </summary>
    Public Overrides Sub OnClick()

        Try
            Dim pMxDoc As IMxDocument
            pMxDoc = Application.Document
            m_pActiveView = pMxDoc.FocusMap

            ' When sync QC is off, the metadata ID table must exist in the edit workspace; if it
            ' is missing the method stops here.
            If SyncQCIsOn = False Then
                If GetMetadataIDTable(EditWorkspace) Is Nothing Then Exit Sub
            End If


        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try

    End Sub
    ''' <summary>
    ''' The extension found by this class ID serves as the editor, and its edit state decides
    ''' availability. The two multiple-events tasks are compared after UCase, so their casing does
    ''' not matter. If anything throws, the Get ends without a Return and the property yields False,
    ''' the Boolean default.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Try
                Dim pUID As New ESRI.ArcGIS.esriSystem.UID
                pUID.Value = "{F8842F20-BB23-11D0-802B-0000F8037368}"
                m_pEditor = Application.FindExtensionByCLSID(pUID)

                'the tool is only available while editing
                If m_pEditor.EditState = esriEditState.esriStateNotEditing Then
                    Return False
                End If
                If UCase(mUCEditTask.cboEditTask.SelectedItem) = "CREATE MULTIPLE EVENTS UPSTREAM" Or _
                 UCase(mUCEditTask.cboEditTask.SelectedItem) = "CREATE MULTIPLE EVENTS DOWNSTREAM" Then Return False

                Return True
            Catch ex As COMException

            Catch ex As Exception

            End Try
        End Get
    End Property

    ''' <summary>
    ''' Loads the embedded cursor once and caches it in m_Cursor; later calls reuse its handle. An
    ''' ArgumentException, such as one caused by a missing resource stream, falls back to the
    ''' standard arrow.
    ''' </summary>
    Public Overrides ReadOnly Property Cursor() As Integer
        Get
            Try
                If m_Cursor Is Nothing Then
                    Using pStream As System.IO.Stream = GetType(clsToolSelectEvent).Assembly.GetManifestResourceStream("DORDEZO.imgHEMSelectIcon.cur")
                        m_Cursor = New System.Windows.Forms.Cursor(pStream)
                    End Using
                End If
                Cursor = m_Cursor.Handle.ToInt64
            Catch ex As ArgumentException

                Cursor = Cursors.Arrow.Handle.ToInt64
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Converts the pixel position to map coordinates through the active view's display
    ''' transformation and marks a gesture as started.
    ''' </summary>
    Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Try
            m_pPoint = m_pActiveView.ScreenDisplay.DisplayTransformation.ToMapPoint(X, Y)
            m_bIsMouseDown = True
        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try
    End Sub

    Public Overrides Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Try
            ' Moves without a prior press, such as a hover, draw nothing.
            If Not (m_bIsMouseDown) Then
                Exit Sub
            End If

            ' The first movement after a press anchors the feedback box at the press point. Later
            ' movements only move its opposite corner.
            If m_pFeedbackEnv Is Nothing Then
                m_pFeedbackEnv = New NewEnvelopeFeedback
                m_pFeedbackEnv.Display = m_pActiveView.ScreenDisplay
                m_pFeedbackEnv.Start(m_pPoint)
            End If

            ' m_pPoint tracks the current corner, but once feedback exists mouse-up uses the
            ' stopped envelope instead.
            m_pPoint = m_pActiveView.ScreenDisplay.DisplayTransformation.ToMapPoint(X, Y)
            m_pFeedbackEnv.MoveTo(m_pPoint)
        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try
    End Sub

    Public Overrides Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Try
            Dim pMxDoc As IMxDocument = Application.Document
            'refresh the drawn selection
            m_pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeoSelection, Nothing, Nothing)

            'disable Selectable property of NHDWaterbody Layer, for splitting events, so that it is not selected

            Dim bWBLayerSelectable As Boolean = False
            Dim sTask As String = mUCEditTask.cboEditTask.SelectedItem
            Dim pWBLayer As IFeatureLayer
            ' This comparison is case-sensitive, unlike Enabled. For splitting on polygon targets,
            ' the waterbody layer is made unselectable for the duration of the selection. Its
            ' prior state is remembered so that only a layer that was selectable gets restored.
            If sTask = "Split Event" And CurrTargetShapeType = esriGeometryType.esriGeometryPolygon Then
                pWBLayer = GetLayerFromTOC("NHDWATERBODY", "", Nothing)
                If Not pWBLayer Is Nothing Then bWBLayerSelectable = pWBLayer.Selectable
                If bWBLayerSelectable Then pWBLayer.Selectable = False

            End If

            Dim pEnv As IEnvelope
            ' Example: a press followed by a release with no movement leaves m_pFeedbackEnv as
            ' Nothing, so the point is used. A drag selects with the projected envelope instead.
            If Not (m_pFeedbackEnv Is Nothing) Then
                pEnv = m_pFeedbackEnv.Stop
                pEnv.SpatialReference = pMxDoc.FocusMap.SpatialReference
                pEnv.Project(pMxDoc.FocusMap.SpatialReference)
                pMxDoc.FocusMap.SelectByShape(pEnv, Nothing, False)
            Else
                pMxDoc.FocusMap.SelectByShape(m_pPoint, Nothing, False)
            End If

            m_pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeoSelection, Nothing, Nothing)

            ' Restores the waterbody layer only if this method switched it off.
            If bWBLayerSelectable And Not pWBLayer Is Nothing Then pWBLayer.Selectable = True

            ' Clears the gesture state so the next press starts fresh; Finally repeats this for
            ' error and early-exit paths.
            m_pFeedbackEnv = Nothing
            m_bIsMouseDown = False

            Dim pMap As IMap
            Dim pEnumLayer As IEnumLayer
            Dim pLayer As ILayer
            Dim pFeatLayer As IFeatureLayer

            'create a set to store any NHD event features that are selected
            Dim pFeat As IFeature
            ' Accumulates qualifying selected features across all layers; it is handed to
            ' SelEvents only if non-empty.
            Dim pSet As ESRI.ArcGIS.esriSystem.Set

            pMap = pMxDoc.FocusMap
            ' The recursive flag makes the enumeration include layers nested inside group layers.
            pEnumLayer = pMap.Layers(Nothing, True)
            pEnumLayer.Reset()
            pSet = New ESRI.ArcGIS.esriSystem.Set

            pLayer = pEnumLayer.Next

            While Not pLayer Is Nothing

                ' Invalid layers, whose data cannot be reached, are skipped entirely.
                If pLayer.Valid Then
                    'Look for NHD_Internal_Events.

                    If TypeOf pLayer Is IFeatureLayer Then
                        Dim pFClass As IFeatureClass
                        pFeatLayer = pLayer
                        pFClass = pFeatLayer.FeatureClass

                        Dim pDataset As IDataset
                        pDataset = pFClass
                        ' NHD layers never enter the event branch below; they can only contribute
                        ' through the waterbody branch.
                        Dim bIsNHDLayer As Boolean = IsNHDLayer(pDataset.BrowseName)
                        Dim bProcessLayer As Boolean = False
                        ' Each Update/Create Area task accepts only layers of the matching
                        ' geometry. For example, "Update Line Event" accepts only polyline layers,
                        ' so point and polygon layers are ignored.
                        If mUCEditTask.cboEditTask.SelectedItem = "Update Point Event" And _
                            pFClass.ShapeType = esriGeometryType.esriGeometryPoint Then bProcessLayer = True

                        If mUCEditTask.cboEditTask.SelectedItem = "Update Line Event" And _
                           pFClass.ShapeType = esriGeometryType.esriGeometryPolyline Then bProcessLayer = True
                        If mUCEditTask.cboEditTask.SelectedItem = "Create Area Event - Entire Waterbody" And _
                           pFClass.ShapeType = esriGeometryType.esriGeometryPolygon Then bProcessLayer = True
                        If mUCEditTask.cboEditTask.SelectedItem = "Create Area Event - Partial Waterbody" And _
                           pFClass.ShapeType = esriGeometryType.esriGeometryPolygon Then bProcessLayer = True
                        If mUCEditTask.cboEditTask.SelectedItem = "Update Area Event" And _
                          pFClass.ShapeType = esriGeometryType.esriGeometryPolygon Then bProcessLayer = True
                        ' Copy Event accepts any layer whose geometry type equals that of the
                        ' target layer chosen in mUCEditTarget.
                        If mUCEditTask.cboEditTask.SelectedItem = "Copy Event" Then
                            Dim pLyr As ILayer = getLayerByName2(mUCEditTarget.cboEditTarget.SelectedItem)
                            Dim pTargetFtrLayer As IFeatureLayer = pLyr
                            Dim pTargetFClass As IFeatureClass = pTargetFtrLayer.FeatureClass
                            If pFClass.ShapeType = pTargetFClass.ShapeType Then bProcessLayer = True
                        End If
                        ' Merge and Split accept only the target layer's own feature class,
                        ' compared by object reference rather than by name.
                        If mUCEditTask.cboEditTask.SelectedItem = "Merge Events" Then
                            Dim pLyr As ILayer = getLayerByName2(mUCEditTarget.cboEditTarget.SelectedItem)
                            Dim pTargetFtrLayer As IFeatureLayer = pLyr
                            Dim pTargetFClass As IFeatureClass = pTargetFtrLayer.FeatureClass
                            If pTargetFClass Is pFClass Then bProcessLayer = True
                        End If
                        If mUCEditTask.cboEditTask.SelectedItem = "Split Event" Then
                            Dim pLyr As ILayer = getLayerByName2(mUCEditTarget.cboEditTarget.SelectedItem)
                            Dim pTargetFtrLayer As IFeatureLayer = pLyr
                            Dim pTargetFClass As IFeatureClass = pTargetFtrLayer.FeatureClass
                            If pTargetFClass Is pFClass Then bProcessLayer = True
                        End If

                        ' Any task outside these eight makes every feature layer qualify. For
                        ' example, "Create Line Event" collects from all layers here, although
                        ' that set is replaced further down.
                        If mUCEditTask.cboEditTask.SelectedItem <> "Update Line Event" _
                         And mUCEditTask.cboEditTask.SelectedItem <> "Update Point Event" _
                         And mUCEditTask.cboEditTask.SelectedItem <> "Copy Event" _
                         And mUCEditTask.cboEditTask.SelectedItem <> "Merge Events" _
                         And mUCEditTask.cboEditTask.SelectedItem <> "Split Event" _
                         And mUCEditTask.cboEditTask.SelectedItem <> "Create Area Event - Entire Waterbody" _
                         And mUCEditTask.cboEditTask.SelectedItem <> "Create Area Event - Partial Waterbody" _
                         And mUCEditTask.cboEditTask.SelectedItem <> "Update Area Event" Then bProcessLayer = True
                        'for the synchronized Local layers, if not IN the EditWorkspace, skip the layer

                        If bProcessLayer And IsInEditworkspace(pFClass) And (mUCEditTask.cboEditTask.SelectedItem <> "Create Area Event - Entire Waterbody" And mUCEditTask.cboEditTask.SelectedItem <> "Create Area Event - Partial Waterbody") And ChangeWaterbody = False And Not bIsNHDLayer Then
                            If pFeatLayer.Selectable = True Then

                                Dim pFeatSel As IFeatureSelection
                                pFeatSel = pFeatLayer
                                Dim pSelSet As ESRI.ArcGIS.Geodatabase.ISelectionSet
                                pSelSet = pFeatSel.SelectionSet
                                ' Layers with no selected features are passed over without opening
                                ' a cursor.
                                If pSelSet.Count > 0 Then
                                    'see if any events are selected
                                    Dim pCursor As IFeatureCursor

                                    pSelSet.Search(Nothing, False, pCursor)
                                    pFeat = pCursor.NextFeature

                                    ' Only the first selected feature's fields are checked. If it
                                    ' has both fields, every selected feature of the layer is
                                    ' added; otherwise none are.
                                    If pFeat.Fields.FindField("Permanent_Identifier") > -1 And pFeat.Fields.FindField("EventDate") > -1 Then
                                        While Not pFeat Is Nothing
                                            pSet.Add(pFeat)
                                            pFeat = pCursor.NextFeature
                                        End While
                                    End If
                                    pCursor = Nothing

                                    ' Forces a collection after the cursor reference is dropped,
                                    ' so the cursor's COM object is not left waiting for the
                                    ' collector.
                                    GC.Collect()
                                End If
                            End If
                        Else
                            ' Area workflows take features only from the waterbody layer, with no
                            ' field check. A missing waterbody layer shows a message and leaves
                            ' the sub, so SelEvents is not called.
                            If bProcessLayer = True And (mUCEditTask.cboEditTask.SelectedItem = "Create Area Event - Entire Waterbody" Or _
                                    mUCEditTask.cboEditTask.SelectedItem = "Create Area Event - Partial Waterbody" Or _
                                    ChangeWaterbody = True) Then
                                'for area events workflows, need to check NHDWATERBODY layer for Selected feature
                                Dim pWBLayer2 As IFeatureLayer
                                pWBLayer2 = GetWBLayer()
                                If pWBLayer2 Is Nothing Then
                                    MsgBox("Could not find NHDWATERBODY layer in TOC.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "HEM: Create Area Event")
                                    Exit Sub
                                Else
                                    If pWBLayer2.Valid Then
                                        ' Features are added only while the enumeration is
                                        ' positioned on the waterbody layer itself, so they are
                                        ' collected once.
                                        If pWBLayer2 Is pLayer Then
                                            Dim pFeatSel As IFeatureSelection
                                            pFeatSel = pWBLayer2
                                            Dim pSelSet As ESRI.ArcGIS.Geodatabase.ISelectionSet
                                            pSelSet = pFeatSel.SelectionSet
                                            If pSelSet.Count > 0 Then
                                                Dim pCursor As IFeatureCursor
                                                pSelSet.Search(Nothing, False, pCursor)
                                                pFeat = pCursor.NextFeature
                                                While Not pFeat Is Nothing
                                                    pSet.Add(pFeat)
                                                    pFeat = pCursor.NextFeature
                                                End While
                                                pCursor = Nothing
                                                GC.Collect()
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                'get next layer
                pLayer = pEnumLayer.Next
            End While

            ' For line-event creation, everything gathered by the loop is discarded and only the
            ' ROUTE layer's current selection is used.
            If mUCEditTask.cboEditTask.SelectedItem = "Create Line Event" Then
                pSet = New ESRI.ArcGIS.esriSystem.Set
                Dim pFLyr As IFeatureLayer = GetLayerFromTOC("ROUTE", "", Nothing)

                If Not pFLyr Is Nothing AndAlso pFLyr.Valid Then
                    Dim pFSel As IFeatureSelection
                    pFSel = pFLyr
                    Dim pSelSet As ESRI.ArcGIS.Geodatabase.ISelectionSet
                    pSelSet = pFSel.SelectionSet
                    If pSelSet.Count > 0 Then
                        Dim pCursor As IFeatureCursor
                        pSelSet.Search(Nothing, False, pCursor)
                        Dim pFtr As IFeature
                        pFtr = pCursor.NextFeature
                        While Not pFtr Is Nothing
                            pSet.Add(pFtr)
                            pFtr = pCursor.NextFeature
                        End While
                        pCursor = Nothing
                        GC.Collect()
                    End If
                End If
            End If

            ' Point-event creation likewise replaces the set with the NHDPOINT layer's current
            ' selection; a missing or invalid layer leaves the set empty.
            If mUCEditTask.cboEditTask.SelectedItem = "Create Point Event" Then
                pSet = New ESRI.ArcGIS.esriSystem.Set
                Dim pFLyr As IFeatureLayer = GetLayerFromTOC("NHDPOINT", "", Nothing)
                If Not pFLyr Is Nothing Then
                    If pFLyr.Valid Then
                        Dim pFSel As IFeatureSelection
                        pFSel = pFLyr
                        Dim pSelSet As ESRI.ArcGIS.Geodatabase.ISelectionSet
                        pSelSet = pFSel.SelectionSet
                        If pSelSet.Count > 0 Then
                            Dim pCursor As IFeatureCursor
                            pSelSet.Search(Nothing, False, pCursor)
                            Dim pFtr As IFeature
                            pFtr = pCursor.NextFeature
                            While Not pFtr Is Nothing
                                pSet.Add(pFtr)
                                pFtr = pCursor.NextFeature
                            End While
                            pCursor = Nothing
                            GC.Collect()
                        End If
                    End If
                End If
            End If

            ' An empty set, for example when the box hit no qualifying features, ends the gesture
            ' without calling SelEvents.
            If pSet.Count > 0 Then
                SelEvents(pSet)
            End If

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
            ' Runs after errors and after the early Exit Sub, so a failed gesture never leaves a
            ' half-drawn box or a stuck mouse-down flag.
            m_pFeedbackEnv = Nothing
            m_bIsMouseDown = False
        End Try
    End Sub


End Class
