' Stand-in for the ArcGIS host's ESRI.ArcGIS.Editor library (not the host's code).
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.SystemUI

Namespace ESRI.ArcGIS.Editor

    Public Interface IEditor
        ReadOnly Property EditState() As esriEditState
        ReadOnly Property EditWorkspace() As IWorkspace
        ReadOnly Property EditSelection() As IEnumFeature
        ReadOnly Property Map() As IMap
        ReadOnly Property Parent() As IApplication
        Function FindExtension(ByVal extensionID As UID) As IExtension
        Sub StartEditing(ByVal workspace As IWorkspace)
        Sub StopEditing(ByVal saveChanges As Boolean)
        Sub StartOperation()
        Sub StopOperation(ByVal menuText As String)
        Sub AbortOperation()
    End Interface

    Public Interface IEditor2
        Inherits IEditor
        Sub UndoOperation()
    End Interface

    Public Interface IEditor3
        Inherits IEditor2
    End Interface

    Public Interface IEditLayers
        ReadOnly Property CurrentLayer() As IFeatureLayer
        Function IsEditable(ByVal layer As IFeatureLayer) As Boolean
        Sub SetCurrentLayer(ByVal layer As IFeatureLayer, ByVal subtype As Integer)
    End Interface

    Public Interface IEditSketch3
        Property Geometry() As IGeometry
        Property GeometryType() As esriGeometryType
        ReadOnly Property ShapeConstructor() As IShapeConstructor
        Sub FinishSketch()
        Sub FinishSketchPart()
    End Interface

    Public Interface IEditEvents_Event
        Event OnStartEditing As IEditEvents_OnStartEditingEventHandler
        Event OnStopEditing As IEditEvents_OnStopEditingEventHandler
        Event OnSketchFinished As IEditEvents_OnSketchFinishedEventHandler
        Event OnCreateFeature As IEditEvents_OnCreateFeatureEventHandler
        Event OnSaveEdits As IEditEvents_OnSaveEditsEventHandler
        Event OnSketchModified As IEditEvents_OnSketchModifiedEventHandler
    End Interface

    Public Interface IEditEvents5_Event
        Event OnShapeConstructorChanged As IEditEvents5_OnShapeConstructorChangedEventHandler
    End Interface

    Public Interface ISketchTool
        ReadOnly Property Anchor() As IPoint
        ReadOnly Property Location() As IPoint
        Property AngleConstraint() As Double
        Property Constraint() As esriSketchConstraint
        Property DistanceConstraint() As Double
        Property IsStreaming() As Boolean
        Sub AddPoint(ByVal point As IPoint, ByVal Clone As Boolean, ByVal allowUndo As Boolean)
    End Interface

    Public Interface IShapeConstructor
        Inherits ISketchTool
        Sub Activate()
        Sub Deactivate()
        Sub SketchModified()
        Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Sub OnDblClick()
        Function OnContextMenu(ByVal X As Integer, ByVal Y As Integer) As Boolean
        Sub OnKeyDown(ByVal keyCode As Integer, ByVal Shift As Integer)
        Sub OnKeyUp(ByVal keyCode As Integer, ByVal Shift As Integer)
        Sub Refresh(ByVal hDC As Integer)
    End Interface

    Public Interface IShapeConstructorTool
    End Interface

    Public Interface ISketchOperation
        Property MenuString() As String
        Sub Start(ByVal editor As IEditor)
        Sub Finish(ByVal invalEnv As IEnvelope)
    End Interface

    Public Interface ISnapAgent
        ReadOnly Property Name() As String
    End Interface

    Public Interface IFeatureSnapAgent
        Inherits ISnapAgent
        Property HitType() As esriGeometryHitPartType
    End Interface

    Public Interface ISnapEnvironment
        ReadOnly Property SnapAgentCount() As Integer
        ReadOnly Property SnapAgent(ByVal index As Integer) As ISnapAgent
        Property SnapTolerance() As Double
        Property SnapToleranceUnits() As esriSnapToleranceUnits
    End Interface

    Public Interface ISnappingWindow
        Sub RefreshContents()
        Sub Show()
    End Interface

    Public Interface ITaskTool
    End Interface

    Public Delegate Sub IEditEvents_OnStartEditingEventHandler()
    Public Delegate Sub IEditEvents_OnStopEditingEventHandler(ByVal save As Boolean)
    Public Delegate Sub IEditEvents_OnSketchFinishedEventHandler()
    Public Delegate Sub IEditEvents_OnCreateFeatureEventHandler(ByVal obj As IObject)
    Public Delegate Sub IEditEvents_OnSaveEditsEventHandler()
    Public Delegate Sub IEditEvents_OnSketchModifiedEventHandler()
    Public Delegate Sub IEditEvents5_OnShapeConstructorChangedEventHandler()

    ''' <summary>
    ''' The host's Editor: one object for the edit session, its operations, its sketch, its snap
    ''' environment and its events. Creating it registers it with the application under the
    ''' editor's ProgID and CLSID and starts every class registered in the EditorExtensions
    ''' category. Row edits go through the edit workspace's own edit plumbing, so an operation's
    ''' changes are undone by the workspace.
    ''' </summary>
    Public Class Editor
        Implements IEditor, IEditor2, IEditor3, IEditLayers, IEditSketch3, ISnapEnvironment, IEditEvents_Event, IEditEvents5_Event, IExtension

        Friend Const ProgID As String = "esriEditor.Editor"
        Friend Const ClassID As String = "{F8842F20-BB23-11D0-802B-0000F8037368}"
        Friend Const SnappingWindowProgID As String = "esriEditor.SnappingWindow"

        Private m_state As esriEditState = esriEditState.esriStateNotEditing
        Private m_workspace As IWorkspace
        ' The edit workspace's own edit plumbing: the session, operations, undo and row events.
        Private WithEvents m_editWS As Global.ESRI.ArcGIS.Geodatabase.Workspace
        Private m_inOperation As Boolean
        ' Operations stopped in this session, newest last: Nothing for a row operation kept by the
        ' workspace, or the sketch operation that recorded the sketch before it.
        Private ReadOnly m_undo As New List(Of SketchOperation)
        Private m_currentLayer As IFeatureLayer
        Private ReadOnly m_extensions As New List(Of KeyValuePair(Of String(), IExtension))
        Private ReadOnly m_snapAgents As New List(Of FeatureSnapAgent)
        Private ReadOnly m_snappingWindow As SnappingWindow

        ' The sketch: its geometry type, its parts (each a list of vertices), and the geometry last
        ' set or built from them.
        Private m_sketchType As esriGeometryType = esriGeometryType.esriGeometryNull
        Private m_parts As New List(Of List(Of IPoint))
        Private m_sketchGeometry As IGeometry
        Private m_shapeConstructor As ShapeConstructor

        ' The edit task the user picked in the host's Task list; a finished sketch runs it.
        Friend Const CreateNewFeatureTask As String = "Create New Feature"
        Friend Const CutPolygonsTask As String = "Cut Polygon Features"
        Private m_taskName As String = CreateNewFeatureTask

        Public Event OnStartEditing As IEditEvents_OnStartEditingEventHandler Implements IEditEvents_Event.OnStartEditing
        Public Event OnStopEditing As IEditEvents_OnStopEditingEventHandler Implements IEditEvents_Event.OnStopEditing
        Public Event OnSketchFinished As IEditEvents_OnSketchFinishedEventHandler Implements IEditEvents_Event.OnSketchFinished
        Public Event OnCreateFeature As IEditEvents_OnCreateFeatureEventHandler Implements IEditEvents_Event.OnCreateFeature
        Public Event OnSaveEdits As IEditEvents_OnSaveEditsEventHandler Implements IEditEvents_Event.OnSaveEdits
        Public Event OnSketchModified As IEditEvents_OnSketchModifiedEventHandler Implements IEditEvents_Event.OnSketchModified
        Public Event OnShapeConstructorChanged As IEditEvents5_OnShapeConstructorChangedEventHandler Implements IEditEvents5_Event.OnShapeConstructorChanged

        ''' <summary>
        ''' Registers the editor with the application (late bound AddExtension, as the ArcMap
        ''' application offers it) and creates and starts the registered editor extensions.
        ''' </summary>
        Public Sub New(ByVal app As IApplication)
            If app Is Nothing Then Throw New ArgumentNullException("app")
            Me.Parent = app
            m_snappingWindow = New SnappingWindow(Me)
            m_shapeConstructor = New ShapeConstructor(Me)
            Dim pApp As Object = app
            pApp.AddExtension(Me, ProgID, ClassID)
            StartExtensions()
        End Sub

        ''' <summary>Creates each class registered in EditorExtensions and calls Startup(Me) on it,
        ''' in registration order. A class that cannot be created or started is left out, as the host
        ''' leaves out an extension that fails; the failure is written to the error output, as the
        ''' host program writes its other failures.</summary>
        Private Sub StartExtensions()
            For Each t As Type In ESRI.ArcGIS.ADF.CATIDs.ComponentCategories.RegisteredTypes("EditorExtensions")
                Try
                    Dim pExt As IExtension = TryCast(Activator.CreateInstance(t), IExtension)
                    If pExt Is Nothing Then Continue For
                    Dim oData As Object = Me
                    pExt.Startup(oData)
                    m_extensions.Add(New KeyValuePair(Of String(), IExtension)(New String() {"{" & t.GUID.ToString() & "}", ESRI.ArcGIS.Framework.HostClasses.ProgID(t)}, pExt))
                Catch ex As Exception
                    Dim pCause As Exception = ex
                    Do While TypeOf pCause Is Reflection.TargetInvocationException AndAlso pCause.InnerException IsNot Nothing
                        pCause = pCause.InnerException
                    Loop
                    Console.Error.WriteLine("Editor: extension " & t.FullName & " not started: " & pCause.GetType().Name & ": " & pCause.Message)
                    Console.Error.WriteLine(ex.ToString())
                End Try
            Next
        End Sub

        ' --- IExtension (the editor as the application's extension) ---

        Public ReadOnly Property Name() As String Implements IExtension.Name
            Get
                Return "Editor"
            End Get
        End Property

        Public Sub Startup(ByRef initializationData As Object) Implements IExtension.Startup
        End Sub

        ''' <summary>Closing the application: a running session is stopped without saving, the
        ''' snapping window closes, then the editor extensions are shut down, last started first.</summary>
        Public Sub Shutdown() Implements IExtension.Shutdown
            If m_state = esriEditState.esriStateEditing Then StopEditing(False)
            m_snappingWindow.Shutdown()
            For i As Integer = m_extensions.Count - 1 To 0 Step -1
                m_extensions(i).Value.Shutdown()
            Next
            m_extensions.Clear()
        End Sub

        ' --- IEditor / IEditor2 / IEditor3 ---

        Public ReadOnly Property EditState() As esriEditState Implements IEditor.EditState
            Get
                Return m_state
            End Get
        End Property

        Public ReadOnly Property EditWorkspace() As IWorkspace Implements IEditor.EditWorkspace
            Get
                Return m_workspace
            End Get
        End Property

        ''' <summary>The selected features of the map that belong to the edit workspace.</summary>
        Public ReadOnly Property EditSelection() As IEnumFeature Implements IEditor.EditSelection
            Get
                Dim lFeatures As New List(Of IFeature)
                If m_state = esriEditState.esriStateEditing Then
                    Dim pSel As IEnumFeature = Map.FeatureSelection
                    If pSel IsNot Nothing Then
                        pSel.Reset()
                        Dim pFeat As IFeature = pSel.Next()
                        Do Until pFeat Is Nothing
                            If InEditWorkspace(pFeat.Class) Then lFeatures.Add(pFeat)
                            pFeat = pSel.Next()
                        Loop
                    End If
                End If
                Return New FeatureEnumerator(lFeatures)
            End Get
        End Property

        ''' <summary>The focus map of the application's document.</summary>
        Public ReadOnly Property Map() As IMap Implements IEditor.Map
            Get
                Return CType(Parent.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).FocusMap
            End Get
        End Property

        Public ReadOnly Property Parent() As IApplication Implements IEditor.Parent

        ''' <summary>An editor extension or the snapping window, by ProgID / class name or CLSID
        ''' (ignoring case); Nothing when none matches.</summary>
        Public Function FindExtension(ByVal extensionID As UID) As IExtension Implements IEditor.FindExtension
            If extensionID Is Nothing OrElse extensionID.Value Is Nothing Then Return Nothing
            Dim sId As String = CStr(extensionID.Value).Trim()
            If String.Equals(sId, SnappingWindowProgID, StringComparison.OrdinalIgnoreCase) Then Return m_snappingWindow
            For Each kv As KeyValuePair(Of String(), IExtension) In m_extensions
                For Each s As String In kv.Key
                    If String.Equals(s, sId, StringComparison.OrdinalIgnoreCase) Then Return kv.Value
                Next
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Starts an edit session on the workspace (with undo) and raises OnStartEditing. The
        ''' current layer becomes the first editable feature layer of the map, and the sketch takes
        ''' its geometry type.
        ''' </summary>
        Public Sub StartEditing(ByVal workspace As IWorkspace) Implements IEditor.StartEditing
            If workspace Is Nothing Then Throw New ArgumentNullException("workspace")
            If m_state = esriEditState.esriStateEditing Then Throw New InvalidOperationException("Editor.StartEditing: an edit session is already running.")
            Dim pWS As Global.ESRI.ArcGIS.Geodatabase.Workspace = TryCast(workspace, Global.ESRI.ArcGIS.Geodatabase.Workspace)
            If pWS Is Nothing Then Throw New ArgumentException("Editor.StartEditing: the workspace cannot be edited.", "workspace")
            pWS.StartEditing(True)
            m_editWS = pWS
            m_workspace = workspace
            m_state = esriEditState.esriStateEditing
            m_inOperation = False
            m_undo.Clear()
            m_currentLayer = Nothing
            For Each pLayer As IFeatureLayer In FeatureLayers()
                If IsEditable(pLayer) Then
                    m_currentLayer = pLayer
                    Exit For
                End If
            Next
            ResetSketch(TaskShapeType())
            RaiseEvent OnStartEditing()
        End Sub

        ''' <summary>
        ''' Ends the session. An open operation is aborted first. With saveChanges the workspace
        ''' writes its file; without, the workspace puts back its state at StartEditing. Then
        ''' OnStopEditing(saveChanges) is raised.
        ''' </summary>
        Public Sub StopEditing(ByVal saveChanges As Boolean) Implements IEditor.StopEditing
            If m_state <> esriEditState.esriStateEditing Then Throw New InvalidOperationException("Editor.StopEditing: no edit session is running.")
            If m_inOperation Then AbortOperation()
            Dim pWS As Global.ESRI.ArcGIS.Geodatabase.Workspace = m_editWS
            m_editWS = Nothing
            pWS.StopEditing(saveChanges)
            m_workspace = Nothing
            m_state = esriEditState.esriStateNotEditing
            m_undo.Clear()
            m_currentLayer = Nothing
            ResetSketch(esriGeometryType.esriGeometryNull)
            RaiseEvent OnStopEditing(saveChanges)
        End Sub

        ''' <summary>
        ''' Save Edits: writes the session's edits to the workspace file and goes on editing (the
        ''' undo history starts again), then raises OnSaveEdits.
        ''' </summary>
        Public Sub SaveEdits()
            If m_state <> esriEditState.esriStateEditing Then Throw New InvalidOperationException("Editor.SaveEdits: no edit session is running.")
            If m_inOperation Then Throw New InvalidOperationException("Editor.SaveEdits: an edit operation is open.")
            m_editWS.StopEditing(True)
            m_editWS.StartEditing(True)
            m_undo.Clear()
            RaiseEvent OnSaveEdits()
        End Sub

        Public Sub StartOperation() Implements IEditor.StartOperation
            If m_state <> esriEditState.esriStateEditing Then Throw New InvalidOperationException("Editor.StartOperation: no edit session is running.")
            If m_inOperation Then Throw New InvalidOperationException("Editor.StartOperation: an edit operation is already open.")
            m_editWS.StartEditOperation()
            m_inOperation = True
        End Sub

        ''' <summary>Closes the open operation; its row changes become one undoable step.</summary>
        Public Sub StopOperation(ByVal menuText As String) Implements IEditor.StopOperation
            If Not m_inOperation Then Throw New InvalidOperationException("Editor.StopOperation: no edit operation is open.")
            m_editWS.StopEditOperation()
            m_inOperation = False
            m_undo.Add(Nothing)
        End Sub

        ''' <summary>Closes the open operation and puts back the rows as they were at its start.</summary>
        Public Sub AbortOperation() Implements IEditor.AbortOperation
            If Not m_inOperation Then Throw New InvalidOperationException("Editor.AbortOperation: no edit operation is open.")
            m_inOperation = False
            m_editWS.AbortEditOperation()
        End Sub

        ''' <summary>
        ''' Undoes the last stopped operation: a sketch operation puts back the sketch it recorded;
        ''' any other operation is undone by the workspace, which puts back its rows.
        ''' </summary>
        Public Sub UndoOperation() Implements IEditor2.UndoOperation
            If m_state <> esriEditState.esriStateEditing Then Throw New InvalidOperationException("Editor.UndoOperation: no edit session is running.")
            If m_inOperation Then Throw New InvalidOperationException("Editor.UndoOperation: an edit operation is open.")
            Dim pSketchOp As SketchOperation = Nothing
            If m_undo.Count > 0 Then
                pSketchOp = m_undo(m_undo.Count - 1)
                m_undo.RemoveAt(m_undo.Count - 1)
            End If
            If pSketchOp Is Nothing Then
                m_editWS.UndoEditOperation()
            Else
                m_parts = CopyParts(pSketchOp.SavedParts)
                m_sketchGeometry = Nothing
                RaiseEvent OnSketchModified()
            End If
        End Sub

        Private Sub WorkspaceRowCreated(ByVal row As IRow) Handles m_editWS.RowCreated
            If TypeOf row Is IObject Then RaiseEvent OnCreateFeature(CType(row, IObject))
        End Sub

        ' --- IEditLayers ---

        Public ReadOnly Property CurrentLayer() As IFeatureLayer Implements IEditLayers.CurrentLayer
            Get
                Return m_currentLayer
            End Get
        End Property

        ''' <summary>True while editing, for a feature layer whose feature class lies in the edit
        ''' workspace.</summary>
        Public Function IsEditable(ByVal layer As IFeatureLayer) As Boolean Implements IEditLayers.IsEditable
            If m_state <> esriEditState.esriStateEditing OrElse layer Is Nothing Then Return False
            Return InEditWorkspace(layer.FeatureClass)
        End Function

        ''' <summary>Makes an editable layer the target of new features; the sketch starts again
        ''' with the layer's geometry type.</summary>
        Public Sub SetCurrentLayer(ByVal layer As IFeatureLayer, ByVal subtype As Integer) Implements IEditLayers.SetCurrentLayer
            If Not IsEditable(layer) Then Throw New ArgumentException("Editor.SetCurrentLayer: the layer is not editable.", "layer")
            m_currentLayer = layer
            ResetSketch(TaskShapeType())
        End Sub

        Private Function InEditWorkspace(ByVal pClass As Object) As Boolean
            Dim pDS As IDataset = TryCast(pClass, IDataset)
            If pDS Is Nothing OrElse m_workspace Is Nothing Then Return False
            Return pDS.Workspace Is m_workspace
        End Function

        ''' <summary>The sketch type of the current task: a line to cut with, else the current
        ''' layer's shape type.</summary>
        Private Function TaskShapeType() As esriGeometryType
            If m_taskName = CutPolygonsTask Then Return esriGeometryType.esriGeometryPolyline
            Return CurrentLayerShapeType()
        End Function

        Private Function CurrentLayerShapeType() As esriGeometryType
            If m_currentLayer Is Nothing OrElse m_currentLayer.FeatureClass Is Nothing Then Return esriGeometryType.esriGeometryNull
            Return m_currentLayer.FeatureClass.ShapeType
        End Function

        ''' <summary>The feature layers of the map, group layers included.</summary>
        Friend Function FeatureLayers() As List(Of IFeatureLayer)
            Dim lLayers As New List(Of IFeatureLayer)
            Dim pMap As IMap = Map
            If pMap Is Nothing Then Return lLayers
            Dim pEnum As IEnumLayer = pMap.Layers(Nothing, True)
            If pEnum Is Nothing Then Return lLayers
            pEnum.Reset()
            Dim pLayer As ILayer = pEnum.Next()
            Do Until pLayer Is Nothing
                If TypeOf pLayer Is IFeatureLayer Then lLayers.Add(CType(pLayer, IFeatureLayer))
                pLayer = pEnum.Next()
            Loop
            Return lLayers
        End Function

        ' --- IEditSketch3 ---

        ''' <summary>The sketch geometry, built from the sketch's vertices (an empty geometry of the
        ''' sketch's type while it has too few). Setting it replaces the sketch.</summary>
        Public Property Geometry() As IGeometry Implements IEditSketch3.Geometry
            Get
                If m_sketchGeometry Is Nothing Then m_sketchGeometry = BuildSketchGeometry(m_sketchType, m_parts)
                Return m_sketchGeometry
            End Get
            Set(ByVal value As IGeometry)
                m_parts = New List(Of List(Of IPoint))
                If value Is Nothing Then
                    m_sketchGeometry = Nothing
                Else
                    m_sketchType = value.GeometryType
                    Dim lPart As New List(Of IPoint)
                    If TypeOf value Is IPoint Then
                        If Not value.IsEmpty Then lPart.Add(CType(value, IPoint))
                    ElseIf TypeOf value Is IPointCollection Then
                        Dim pPoints As IPointCollection = CType(value, IPointCollection)
                        For i As Integer = 0 To pPoints.PointCount - 1
                            lPart.Add(pPoints.Point(i))
                        Next
                        ' A polygon's ring repeats its first vertex at its end; the sketch keeps it once.
                        If m_sketchType = esriGeometryType.esriGeometryPolygon AndAlso lPart.Count > 1 AndAlso SamePlace(lPart(0), lPart(lPart.Count - 1)) Then lPart.RemoveAt(lPart.Count - 1)
                    End If
                    m_parts.Add(lPart)
                    m_sketchGeometry = value
                End If
                RaiseEvent OnSketchModified()
            End Set
        End Property

        ''' <summary>The sketch's geometry type (by default the current layer's shape type).
        ''' Setting it starts an empty sketch of that type.</summary>
        Public Property GeometryType() As esriGeometryType Implements IEditSketch3.GeometryType
            Get
                Return m_sketchType
            End Get
            Set(ByVal value As esriGeometryType)
                ResetSketch(value)
            End Set
        End Property

        Public ReadOnly Property ShapeConstructor() As IShapeConstructor Implements IEditSketch3.ShapeConstructor
            Get
                Return m_shapeConstructor
            End Get
        End Property

        ''' <summary>The edit task the user picked in the host's Task list: "Create New Feature"
        ''' (the default) or "Cut Polygon Features" (the sketch is a line that cuts the selected
        ''' polygons when it is finished). While editing, picking a task starts an empty sketch of
        ''' its type.</summary>
        Public Property CurrentTaskName() As String
            Get
                Return m_taskName
            End Get
            Set(ByVal value As String)
                If value <> CreateNewFeatureTask AndAlso value <> CutPolygonsTask Then Throw New ArgumentException("Editor.CurrentTaskName: no edit task named " & value & ".", "value")
                m_taskName = value
                If m_state = esriEditState.esriStateEditing Then ResetSketch(TaskShapeType())
            End Set
        End Property

        ''' <summary>Finishes the sketch: raises OnSketchFinished (the tool that drew the sketch reads
        ''' Geometry there), then starts an empty sketch. A sketch too short for its type is not
        ''' finished.</summary>
        Public Sub FinishSketch() Implements IEditSketch3.FinishSketch
            FinishSketchCore(False)
        End Sub

        ''' <summary>Ends the current part; the next vertex starts a new part.</summary>
        Public Sub FinishSketchPart() Implements IEditSketch3.FinishSketchPart
            If m_parts.Count = 0 OrElse m_parts(m_parts.Count - 1).Count = 0 Then Return
            m_parts.Add(New List(Of IPoint))
            m_sketchGeometry = Nothing
            RaiseEvent OnSketchModified()
        End Sub

        ''' <summary>
        ''' Finishes the sketch. With the task "Cut Polygon Features" and a line sketch, the selected
        ''' polygons are first cut by it (CutSelectedPolygons). Otherwise, with createFeature (the
        ''' built-in Sketch tool), a feature with the simplified sketch as its shape is first created
        ''' in the current layer in its own operation, so OnCreateFeature comes before OnSketchFinished.
        ''' </summary>
        Friend Sub FinishSketchCore(ByVal createFeature As Boolean)
            If m_state <> esriEditState.esriStateEditing Then Throw New InvalidOperationException("Editor.FinishSketch: no edit session is running.")
            Dim pGeom As IGeometry = Geometry
            If pGeom Is Nothing OrElse pGeom.IsEmpty Then Return
            ' The vertex steps of a finished sketch leave the undo history.
            DropSketchOperations()
            If m_taskName = CutPolygonsTask AndAlso pGeom.GeometryType = esriGeometryType.esriGeometryPolyline Then
                CutSelectedPolygons(CType(pGeom, GeometryBase))
            ElseIf createFeature Then
                If m_currentLayer Is Nothing Then Throw New InvalidOperationException("Editor.FinishSketch: there is no current layer to create the feature in.")
                StartOperation()
                Try
                    Dim pFeat As IFeature = m_currentLayer.FeatureClass.CreateFeature()
                    ' The shape is stored simplified (a polygon's rings oriented, as stored shapes are).
                    If TypeOf pGeom Is ITopologicalOperator AndAlso Not TypeOf pGeom Is IPoint Then CType(pGeom, ITopologicalOperator).Simplify()
                    pFeat.Shape = pGeom
                    pFeat.Store()
                Catch
                    AbortOperation()
                    Throw
                End Try
                StopOperation("Create")
            End If
            RaiseEvent OnSketchFinished()
            m_parts = New List(Of List(Of IPoint))
            m_sketchGeometry = Nothing
        End Sub

        ''' <summary>
        ''' The "Cut Polygon Features" task, in one operation: each polygon feature of the edit
        ''' selection in the current layer that the line divides is cut into its pieces (the
        ''' polygons NetTopologySuite forms from the polygon's rings noded with the line). The largest
        ''' piece stays in the feature; each other piece becomes a new feature with the feature's
        ''' editable attribute values.
        ''' </summary>
        Private Sub CutSelectedPolygons(ByVal pLine As GeometryBase)
            If m_currentLayer Is Nothing OrElse m_currentLayer.FeatureClass.ShapeType <> esriGeometryType.esriGeometryPolygon Then Return
            Dim pFC As IFeatureClass = m_currentLayer.FeatureClass
            Dim gLine As NetTopologySuite.Geometries.Geometry = GeometryOps.ToNts(pLine)
            Dim lDone As New List(Of Integer)
            StartOperation()
            Try
                Dim pSel As IEnumFeature = EditSelection
                Dim pFeat As IFeature = pSel.Next()
                Do Until pFeat Is Nothing
                    If pFeat.Class Is pFC AndAlso Not lDone.Contains(pFeat.OID) Then
                        lDone.Add(pFeat.OID)
                        Dim pShape As GeometryBase = CType(pFeat.Shape, GeometryBase)
                        Dim gPoly As NetTopologySuite.Geometries.Geometry = GeometryOps.ToNts(pShape)
                        Dim pPolygonizer As New NetTopologySuite.Operation.Polygonize.Polygonizer()
                        pPolygonizer.Add(gPoly.Boundary.Union(gLine))
                        Dim lPieces As New List(Of NetTopologySuite.Geometries.Geometry)
                        For Each g As NetTopologySuite.Geometries.Geometry In pPolygonizer.GetPolygons()
                            If gPoly.Contains(g.InteriorPoint) Then lPieces.Add(g)
                        Next
                        If lPieces.Count > 1 Then
                            lPieces.Sort(Function(a, b) b.Area.CompareTo(a.Area))
                            For i As Integer = 0 To lPieces.Count - 1
                                Dim pPart As IGeometry = GeometryOps.FromNts(lPieces(i), esriGeometryType.esriGeometryPolygon, pShape, New IGeometry() {pShape, pLine})
                                Dim pTarget As IFeature = pFeat
                                If i > 0 Then
                                    pTarget = pFC.CreateFeature()
                                    For j As Integer = 0 To pFeat.Fields.FieldCount - 1
                                        Dim pField As IField = pFeat.Fields.Field(j)
                                        If pField.Editable AndAlso pField.Type <> esriFieldType.esriFieldTypeGeometry Then pTarget.Value(j) = pFeat.Value(j)
                                    Next
                                End If
                                pTarget.Shape = pPart
                                pTarget.Store()
                            Next
                        End If
                    End If
                    pFeat = pSel.Next()
                Loop
            Catch
                AbortOperation()
                Throw
            End Try
            StopOperation(CutPolygonsTask)
        End Sub

        ''' <summary>Adds a vertex to the current part of the sketch (a point sketch holds one).</summary>
        Friend Sub AddSketchPoint(ByVal point As IPoint)
            If m_sketchType = esriGeometryType.esriGeometryPoint Then m_parts.Clear()
            If m_parts.Count = 0 Then m_parts.Add(New List(Of IPoint))
            m_parts(m_parts.Count - 1).Add(point)
            m_sketchGeometry = Nothing
            RaiseEvent OnSketchModified()
        End Sub

        ''' <summary>The last vertex of the sketch; Nothing when the sketch is empty.</summary>
        Friend Function LastSketchPoint() As IPoint
            For i As Integer = m_parts.Count - 1 To 0 Step -1
                If m_parts(i).Count > 0 Then Return m_parts(i)(m_parts(i).Count - 1)
            Next
            Return Nothing
        End Function

        ''' <summary>Deletes the sketch's vertices.</summary>
        Friend Sub ClearSketch()
            m_parts = New List(Of List(Of IPoint))
            m_sketchGeometry = Nothing
            RaiseEvent OnSketchModified()
        End Sub

        Friend Function SketchSnapshot() As List(Of List(Of IPoint))
            Return CopyParts(m_parts)
        End Function

        ''' <summary>A finished sketch operation becomes the newest undoable step.</summary>
        Friend Sub AddSketchOperation(ByVal pOp As SketchOperation)
            If m_state <> esriEditState.esriStateEditing Then Throw New InvalidOperationException("SketchOperation: no edit session is running.")
            m_undo.Add(pOp)
        End Sub

        Private Sub DropSketchOperations()
            m_undo.RemoveAll(Function(o) o IsNot Nothing)
        End Sub

        Private Sub ResetSketch(ByVal eType As esriGeometryType)
            DropSketchOperations()
            Dim bChanged As Boolean = eType <> m_sketchType
            m_sketchType = eType
            m_parts = New List(Of List(Of IPoint))
            m_sketchGeometry = Nothing
            If bChanged Then RaiseEvent OnShapeConstructorChanged()
        End Sub

        Private Shared Function CopyParts(ByVal lParts As List(Of List(Of IPoint))) As List(Of List(Of IPoint))
            Dim lCopy As New List(Of List(Of IPoint))
            For Each lPart As List(Of IPoint) In lParts
                lCopy.Add(New List(Of IPoint)(lPart))
            Next
            Return lCopy
        End Function

        Private Shared Function SamePlace(ByVal a As IPoint, ByVal b As IPoint) As Boolean
            Return a.X = b.X AndAlso a.Y = b.Y
        End Function

        ''' <summary>
        ''' The geometry of the sketch's parts, read from WKT by the geometry part's GeometryWkt: a
        ''' point (the last vertex), a multipoint, a polyline of the parts with two vertices or more,
        ''' or a polygon of the parts with three or more (each ring closed). Shorter parts are left
        ''' out; with none left the geometry is empty.
        ''' </summary>
        Friend Shared Function BuildSketchGeometry(ByVal eType As esriGeometryType, ByVal lParts As List(Of List(Of IPoint))) As IGeometry
            Dim sTag As String
            Dim iMin As Integer
            Select Case eType
                Case esriGeometryType.esriGeometryPoint
                    sTag = "POINT" : iMin = 1
                Case esriGeometryType.esriGeometryMultipoint
                    sTag = "MULTIPOINT" : iMin = 1
                Case esriGeometryType.esriGeometryPolyline
                    sTag = "MULTILINESTRING" : iMin = 2
                Case esriGeometryType.esriGeometryPolygon
                    sTag = "POLYGON" : iMin = 3
                Case Else
                    Return Nothing
            End Select
            Dim sb As New System.Text.StringBuilder
            If eType = esriGeometryType.esriGeometryPoint Then
                Dim pLast As IPoint = Nothing
                For Each lPart As List(Of IPoint) In lParts
                    If lPart.Count > 0 Then pLast = lPart(lPart.Count - 1)
                Next
                If pLast IsNot Nothing Then sb.Append(Coords(pLast))
            Else
                For Each lPart As List(Of IPoint) In lParts
                    If lPart.Count < iMin Then Continue For
                    If sb.Length > 0 Then sb.Append(", ")
                    sb.Append("(").Append(CoordList(lPart, eType = esriGeometryType.esriGeometryPolygon)).Append(")")
                Next
            End If
            If sb.Length = 0 Then Return GeometryWkt.FromWkt(sTag & " EMPTY")
            Return GeometryWkt.FromWkt(sTag & " (" & sb.ToString() & ")")
        End Function

        Private Shared Function Coords(ByVal p As IPoint) As String
            Return p.X.ToString("R", System.Globalization.CultureInfo.InvariantCulture) & " " & p.Y.ToString("R", System.Globalization.CultureInfo.InvariantCulture)
        End Function

        Private Shared Function CoordList(ByVal lPart As List(Of IPoint), ByVal bClose As Boolean) As String
            Dim sb As New System.Text.StringBuilder
            For Each p As IPoint In lPart
                If sb.Length > 0 Then sb.Append(", ")
                sb.Append(Coords(p))
            Next
            If bClose AndAlso Not SamePlace(lPart(0), lPart(lPart.Count - 1)) Then sb.Append(", ").Append(Coords(lPart(0)))
            Return sb.ToString()
        End Function

        ''' <summary>The map point under a screen position of the focus map's display.</summary>
        Friend Function ToMapPoint(ByVal X As Integer, ByVal Y As Integer) As IPoint
            Dim pAV As IActiveView = CType(Map, IActiveView)
            Return pAV.ScreenDisplay.DisplayTransformation.ToMapPoint(X, Y)
        End Function

        ''' <summary>
        ''' The sketch's point under a screen position: the map point there, moved onto the nearest
        ''' edge (agents with the boundary hit type) or vertex (vertex hit type) of a snap agent's
        ''' feature within the snap tolerance, pixels taken through the display transformation.
        ''' Agents with hit type none do not snap.
        ''' </summary>
        Friend Function SnapPoint(ByVal X As Integer, ByVal Y As Integer) As IPoint
            Dim pPoint As IPoint = ToMapPoint(X, Y)
            Dim gClick As NetTopologySuite.Geometries.Geometry = GeometryOps.ToNts(pPoint)
            Dim dBest As Double = CType(Map, IActiveView).ScreenDisplay.DisplayTransformation.FromPoints(SnapTolerance)
            Dim cBest As NetTopologySuite.Geometries.Coordinate = Nothing
            SyncSnapAgents()
            For Each pAgent As FeatureSnapAgent In m_snapAgents
                If pAgent.HitType = esriGeometryHitPartType.esriGeometryPartNone Then Continue For
                Dim pCursor As IFeatureCursor = pAgent.FeatureClass.Search(Nothing, False)
                Dim pFeat As IFeature = pCursor.NextFeature()
                Do Until pFeat Is Nothing
                    If pFeat.Shape IsNot Nothing AndAlso Not pFeat.Shape.IsEmpty Then
                        Dim gShape As NetTopologySuite.Geometries.Geometry = GeometryOps.ToNts(pFeat.Shape)
                        If pAgent.HitType = esriGeometryHitPartType.esriGeometryPartVertex Then
                            gShape = gShape.Factory.CreateMultiPointFromCoords(gShape.Coordinates)
                        ElseIf TypeOf pFeat.Shape Is IPolygon Then
                            gShape = gShape.Boundary
                        End If
                        Dim c As NetTopologySuite.Geometries.Coordinate = NetTopologySuite.Operation.Distance.DistanceOp.NearestPoints(gShape, gClick)(0)
                        If c.Distance(gClick.Coordinate) <= dBest Then
                            dBest = c.Distance(gClick.Coordinate)
                            cBest = c
                        End If
                    End If
                    pFeat = pCursor.NextFeature()
                Loop
            Next
            If cBest IsNot Nothing Then pPoint.PutCoords(cBest.X, cBest.Y)
            Return pPoint
        End Function

        ' --- ISnapEnvironment ---

        Public ReadOnly Property SnapAgentCount() As Integer Implements ISnapEnvironment.SnapAgentCount
            Get
                SyncSnapAgents()
                Return m_snapAgents.Count
            End Get
        End Property

        Public ReadOnly Property SnapAgent(ByVal index As Integer) As ISnapAgent Implements ISnapEnvironment.SnapAgent
            Get
                SyncSnapAgents()
                Return m_snapAgents(index)
            End Get
        End Property

        Public Property SnapTolerance() As Double Implements ISnapEnvironment.SnapTolerance
        Public Property SnapToleranceUnits() As esriSnapToleranceUnits = esriSnapToleranceUnits.esriSnapTolerancePixels Implements ISnapEnvironment.SnapToleranceUnits

        ''' <summary>One feature snap agent per feature class shown in the map, in layer order; an
        ''' agent keeps its hit type for as long as its feature class stays in the map.</summary>
        Private Sub SyncSnapAgents()
            Dim lAgents As New List(Of FeatureSnapAgent)
            For Each pLayer As IFeatureLayer In FeatureLayers()
                Dim pFC As IFeatureClass = pLayer.FeatureClass
                If pFC Is Nothing OrElse lAgents.Exists(Function(a) a.FeatureClass Is pFC) Then Continue For
                Dim pAgent As FeatureSnapAgent = m_snapAgents.Find(Function(a) a.FeatureClass Is pFC)
                If pAgent Is Nothing Then pAgent = New FeatureSnapAgent(pFC)
                lAgents.Add(pAgent)
            Next
            m_snapAgents.Clear()
            m_snapAgents.AddRange(lAgents)
        End Sub
    End Class

    ''' <summary>A feature snap agent: snaps to the features of one feature class; its name is the
    ''' feature class's name.</summary>
    Friend Class FeatureSnapAgent
        Implements IFeatureSnapAgent

        Friend ReadOnly FeatureClass As IFeatureClass

        Friend Sub New(ByVal pFC As IFeatureClass)
            FeatureClass = pFC
        End Sub

        Public ReadOnly Property Name() As String Implements ISnapAgent.Name
            Get
                Return CType(FeatureClass, IDataset).Name
            End Get
        End Property

        Public Property HitType() As esriGeometryHitPartType = esriGeometryHitPartType.esriGeometryPartNone Implements IFeatureSnapAgent.HitType
    End Class

    ''' <summary>The snapping window: a small modeless window listing each snap agent (its feature
    ''' class's name) with its hit type, and the snap tolerance. RefreshContents fills it again from
    ''' the editor's snap environment; Show opens it over the lower right of the application's
    ''' window (made again if the user closed it).</summary>
    Friend Class SnappingWindow
        Implements ISnappingWindow, IExtension

        Private ReadOnly m_editor As Editor
        Private m_form As System.Windows.Forms.Form
        Private m_list As System.Windows.Forms.ListBox
        Private m_tolerance As System.Windows.Forms.Label

        Friend Sub New(ByVal pEditor As Editor)
            m_editor = pEditor
        End Sub

        Public ReadOnly Property Name() As String Implements IExtension.Name
            Get
                Return "Snapping Window"
            End Get
        End Property

        Public Sub Startup(ByRef initializationData As Object) Implements IExtension.Startup
        End Sub

        Public Sub Shutdown() Implements IExtension.Shutdown
            If m_form IsNot Nothing Then m_form.Dispose()
            m_form = Nothing
        End Sub

        Public Sub RefreshContents() Implements ISnappingWindow.RefreshContents
            If m_form Is Nothing OrElse m_form.IsDisposed Then
                m_form = New System.Windows.Forms.Form With {.Text = "Snapping", .ShowInTaskbar = False, .FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow, .ClientSize = New System.Drawing.Size(240, 160)}
                m_list = New System.Windows.Forms.ListBox With {.Name = "lstSnapAgents", .Dock = System.Windows.Forms.DockStyle.Fill, .IntegralHeight = False}
                m_tolerance = New System.Windows.Forms.Label With {.Name = "lblTolerance", .Dock = System.Windows.Forms.DockStyle.Bottom}
                m_form.Controls.Add(m_list)
                m_form.Controls.Add(m_tolerance)
            End If
            m_list.Items.Clear()
            Dim pEnv As ISnapEnvironment = m_editor
            For i As Integer = 0 To pEnv.SnapAgentCount - 1
                Dim pAgent As IFeatureSnapAgent = CType(pEnv.SnapAgent(i), IFeatureSnapAgent)
                m_list.Items.Add(pAgent.Name & ": " & pAgent.HitType.ToString().Replace("esriGeometryPart", ""))
            Next
            m_tolerance.Text = "Snap tolerance: " & pEnv.SnapTolerance & " pixels"
        End Sub

        Public Sub Show() Implements ISnappingWindow.Show
            If m_form Is Nothing OrElse m_form.IsDisposed Then RefreshContents()
            If Not m_form.Visible Then
                Dim pOwner As System.Windows.Forms.Control = System.Windows.Forms.Control.FromHandle(New IntPtr(m_editor.Parent.hWnd))
                m_form.StartPosition = System.Windows.Forms.FormStartPosition.Manual
                If pOwner IsNot Nothing Then m_form.Location = New System.Drawing.Point(pOwner.Right - m_form.Width - 40, pOwner.Bottom - m_form.Height - 40)
                m_form.Show(pOwner)
            End If
            m_form.Activate()
        End Sub
    End Class

    ''' <summary>
    ''' The editor's straight-segment shape constructor. Location follows the mouse, snapped by the
    ''' editor's snap environment (Editor.SnapPoint); a left click sets it and adds it to the sketch;
    ''' a double click (or F2) finishes the sketch; Escape deletes it.
    ''' </summary>
    Friend Class ShapeConstructor
        Implements IShapeConstructor

        Private ReadOnly m_editor As Editor
        Private m_location As IPoint

        Friend Sub New(ByVal pEditor As Editor)
            m_editor = pEditor
        End Sub

        Public Sub Activate() Implements IShapeConstructor.Activate
        End Sub

        Public Sub Deactivate() Implements IShapeConstructor.Deactivate
        End Sub

        ''' <summary>The constructor keeps no state derived from the sketch, so there is nothing to
        ''' update.</summary>
        Public Sub SketchModified() Implements IShapeConstructor.SketchModified
        End Sub

        Public Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer) Implements IShapeConstructor.OnMouseDown
            If Button <> 1 Then Return
            m_location = m_editor.SnapPoint(X, Y)
            AddPoint(m_location, True, True)
        End Sub

        Public Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer) Implements IShapeConstructor.OnMouseMove
            m_location = m_editor.SnapPoint(X, Y)
        End Sub

        Public Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer) Implements IShapeConstructor.OnMouseUp
        End Sub

        Public Sub OnDblClick() Implements IShapeConstructor.OnDblClick
            m_editor.FinishSketch()
        End Sub

        ''' <summary>The constructor shows no menu of its own.</summary>
        Public Function OnContextMenu(ByVal X As Integer, ByVal Y As Integer) As Boolean Implements IShapeConstructor.OnContextMenu
            Return False
        End Function

        Public Sub OnKeyDown(ByVal keyCode As Integer, ByVal Shift As Integer) Implements IShapeConstructor.OnKeyDown
            If keyCode = System.Windows.Forms.Keys.Escape Then
                m_editor.ClearSketch()
            ElseIf keyCode = System.Windows.Forms.Keys.F2 Then
                m_editor.FinishSketch()
            End If
        End Sub

        Public Sub OnKeyUp(ByVal keyCode As Integer, ByVal Shift As Integer) Implements IShapeConstructor.OnKeyUp
        End Sub

        ''' <summary>The stand-in draws no sketch feedback.</summary>
        Public Sub Refresh(ByVal hDC As Integer) Implements IShapeConstructor.Refresh
        End Sub

        ''' <summary>Adds the point to the sketch, as a copy when Clone is set.</summary>
        Public Sub AddPoint(ByVal point As IPoint, ByVal Clone As Boolean, ByVal allowUndo As Boolean) Implements ISketchTool.AddPoint
            If point Is Nothing Then Throw New ArgumentNullException("point")
            Dim pAdd As IPoint = point
            If Clone Then
                If TypeOf point Is IClone Then
                    pAdd = CType(CType(point, IClone).Clone(), IPoint)
                Else
                    pAdd = New ESRI.ArcGIS.Geometry.Point
                    pAdd.X = point.X
                    pAdd.Y = point.Y
                End If
            End If
            Dim pOp As SketchOperation = Nothing
            If allowUndo Then
                pOp = New SketchOperation
                pOp.MenuString = "Add Vertex"
                pOp.Start(m_editor)
            End If
            m_editor.AddSketchPoint(pAdd)
            If pOp IsNot Nothing Then pOp.Finish(Nothing)
        End Sub

        ''' <summary>The last vertex of the sketch.</summary>
        Public ReadOnly Property Anchor() As IPoint Implements ISketchTool.Anchor
            Get
                Return m_editor.LastSketchPoint()
            End Get
        End Property

        ''' <summary>The (snapped) map point under the mouse at its last move or click.</summary>
        Public ReadOnly Property Location() As IPoint Implements ISketchTool.Location
            Get
                Return m_location
            End Get
        End Property

        Public Property AngleConstraint() As Double Implements ISketchTool.AngleConstraint
        Public Property Constraint() As esriSketchConstraint = esriSketchConstraint.esriConstraintNone Implements ISketchTool.Constraint
        Public Property DistanceConstraint() As Double Implements ISketchTool.DistanceConstraint
        Public Property IsStreaming() As Boolean Implements ISketchTool.IsStreaming
    End Class

    ''' <summary>
    ''' The editor's built-in Sketch tool (the CLSID src looks it up by). It works the editor's
    ''' shape constructor: clicks add vertices (a click on a point layer places the point and
    ''' finishes), a double click finishes the sketch, creating the feature in the current layer.
    ''' </summary>
    <System.Runtime.InteropServices.Guid("B479F48A-199D-11D1-9646-0000F8037368")> _
    Public Class SketchTool
        Implements ICommand, ITool, ISketchTool

        Private m_editor As Editor

        Private ReadOnly Property Constructor() As ShapeConstructor
            Get
                If m_editor Is Nothing Then Throw New InvalidOperationException("SketchTool: OnCreate has not found the editor.")
                Return CType(m_editor.ShapeConstructor, ShapeConstructor)
            End Get
        End Property

        ''' <summary>Finds the editor among the hook application's extensions.</summary>
        Public Sub OnCreate(ByVal hook As Object) Implements ICommand.OnCreate
            Dim pApp As IApplication = TryCast(hook, IApplication)
            If pApp Is Nothing Then Return
            Dim pUID As New UID
            pUID.Value = Editor.ClassID
            m_editor = TryCast(pApp.FindExtensionByCLSID(pUID), Editor)
        End Sub

        Public ReadOnly Property Bitmap() As Integer Implements ICommand.Bitmap
            Get
                Return 0
            End Get
        End Property

        Public ReadOnly Property Caption() As String Implements ICommand.Caption
            Get
                Return "Sketch Tool"
            End Get
        End Property

        Public ReadOnly Property Category() As String Implements ICommand.Category
            Get
                Return "Editor"
            End Get
        End Property

        Public ReadOnly Property Checked() As Boolean Implements ICommand.Checked
            Get
                Return False
            End Get
        End Property

        ''' <summary>Enabled while the editor is editing.</summary>
        Public ReadOnly Property Enabled() As Boolean Implements ICommand.Enabled
            Get
                Return m_editor IsNot Nothing AndAlso m_editor.EditState = esriEditState.esriStateEditing
            End Get
        End Property

        Public ReadOnly Property HelpContextID() As Integer Implements ICommand.HelpContextID
            Get
                Return 0
            End Get
        End Property

        Public ReadOnly Property HelpFile() As String Implements ICommand.HelpFile
            Get
                Return ""
            End Get
        End Property

        Public ReadOnly Property Message() As String Implements ICommand.Message
            Get
                Return "Sketch a new shape"
            End Get
        End Property

        Public ReadOnly Property Name() As String Implements ICommand.Name
            Get
                Return "Editor_SketchTool"
            End Get
        End Property

        Public ReadOnly Property Tooltip() As String Implements ICommand.Tooltip
            Get
                Return "Sketch Tool"
            End Get
        End Property

        Public Sub OnClick() Implements ICommand.OnClick
            Constructor.Activate()
        End Sub

        Public ReadOnly Property Cursor() As Integer Implements ITool.Cursor
            Get
                Return 0
            End Get
        End Property

        Public Function Deactivate() As Boolean Implements ITool.Deactivate
            Constructor.Deactivate()
            Return True
        End Function

        Public Function OnContextMenu(ByVal x As Integer, ByVal y As Integer) As Boolean Implements ITool.OnContextMenu
            Return Constructor.OnContextMenu(x, y)
        End Function

        Public Sub OnDblClick() Implements ITool.OnDblClick
            m_editor.FinishSketchCore(True)
        End Sub

        Public Sub OnKeyDown(ByVal keyCode As Integer, ByVal shift As Integer) Implements ITool.OnKeyDown
            If keyCode = System.Windows.Forms.Keys.F2 Then
                m_editor.FinishSketchCore(True)
            Else
                Constructor.OnKeyDown(keyCode, shift)
            End If
        End Sub

        Public Sub OnKeyUp(ByVal keyCode As Integer, ByVal shift As Integer) Implements ITool.OnKeyUp
            Constructor.OnKeyUp(keyCode, shift)
        End Sub

        Public Sub OnMouseDown(ByVal button As Integer, ByVal shift As Integer, ByVal x As Integer, ByVal y As Integer) Implements ITool.OnMouseDown
            Constructor.OnMouseDown(button, shift, x, y)
            If button = 1 AndAlso m_editor.GeometryType = esriGeometryType.esriGeometryPoint Then m_editor.FinishSketchCore(True)
        End Sub

        Public Sub OnMouseMove(ByVal button As Integer, ByVal shift As Integer, ByVal x As Integer, ByVal y As Integer) Implements ITool.OnMouseMove
            Constructor.OnMouseMove(button, shift, x, y)
        End Sub

        Public Sub OnMouseUp(ByVal button As Integer, ByVal shift As Integer, ByVal x As Integer, ByVal y As Integer) Implements ITool.OnMouseUp
            Constructor.OnMouseUp(button, shift, x, y)
        End Sub

        Public Sub Refresh(ByVal hdc As Integer) Implements ITool.Refresh
            Constructor.Refresh(hdc)
        End Sub

        Public Sub AddPoint(ByVal point As IPoint, ByVal Clone As Boolean, ByVal allowUndo As Boolean) Implements ISketchTool.AddPoint
            Constructor.AddPoint(point, Clone, allowUndo)
        End Sub

        Public ReadOnly Property Anchor() As IPoint Implements ISketchTool.Anchor
            Get
                Return Constructor.Anchor
            End Get
        End Property

        Public ReadOnly Property Location() As IPoint Implements ISketchTool.Location
            Get
                Return Constructor.Location
            End Get
        End Property

        Public Property AngleConstraint() As Double Implements ISketchTool.AngleConstraint
            Get
                Return Constructor.AngleConstraint
            End Get
            Set(ByVal value As Double)
                Constructor.AngleConstraint = value
            End Set
        End Property

        Public Property Constraint() As esriSketchConstraint Implements ISketchTool.Constraint
            Get
                Return Constructor.Constraint
            End Get
            Set(ByVal value As esriSketchConstraint)
                Constructor.Constraint = value
            End Set
        End Property

        Public Property DistanceConstraint() As Double Implements ISketchTool.DistanceConstraint
            Get
                Return Constructor.DistanceConstraint
            End Get
            Set(ByVal value As Double)
                Constructor.DistanceConstraint = value
            End Set
        End Property

        Public Property IsStreaming() As Boolean Implements ISketchTool.IsStreaming
            Get
                Return Constructor.IsStreaming
            End Get
            Set(ByVal value As Boolean)
                Constructor.IsStreaming = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' An undoable change of the sketch: Start records the editor's sketch, Finish makes that
    ''' record the newest step of the editor's undo, so UndoOperation puts the sketch back.
    ''' </summary>
    Public Class SketchOperation
        Implements ISketchOperation

        Private m_editor As Editor
        Friend SavedParts As List(Of List(Of IPoint))

        Public Property MenuString() As String = "" Implements ISketchOperation.MenuString

        Public Sub Start(ByVal editor As IEditor) Implements ISketchOperation.Start
            m_editor = TryCast(editor, Editor)
            If m_editor Is Nothing Then Throw New ArgumentException("SketchOperation.Start: not the host's editor.", "editor")
            SavedParts = m_editor.SketchSnapshot()
        End Sub

        Public Sub Finish(ByVal invalEnv As IEnvelope) Implements ISketchOperation.Finish
            If m_editor Is Nothing Then Throw New InvalidOperationException("SketchOperation.Finish: Start was not called.")
            m_editor.AddSketchOperation(Me)
            m_editor = Nothing
        End Sub
    End Class

    Public Enum esriEditState
        esriStateNotEditing = 0
        esriStateEditing = 1
    End Enum

    Public Enum esriSketchConstraint
        esriConstraintNone = 0
    End Enum

    Public Enum esriSnapToleranceUnits
        esriSnapTolerancePixels = 0
    End Enum

End Namespace
