' Stand-in for the ArcGIS host's ESRI.ArcGIS.Editor library (not the host's code).
Namespace ESRI.ArcGIS.Editor

    Public Interface IEditor
        ReadOnly Property EditState() As esriEditState
        ReadOnly Property EditWorkspace() As ESRI.ArcGIS.Geodatabase.IWorkspace
        ReadOnly Property EditSelection() As ESRI.ArcGIS.Geodatabase.IEnumFeature
        ReadOnly Property Map() As ESRI.ArcGIS.Carto.IMap
        ReadOnly Property Parent() As ESRI.ArcGIS.Framework.IApplication
        Function FindExtension(ByVal extensionID As ESRI.ArcGIS.esriSystem.UID) As ESRI.ArcGIS.esriSystem.IExtension
        Sub StartEditing(ByVal workspace As ESRI.ArcGIS.Geodatabase.IWorkspace)
        Sub StopEditing(ByVal saveChanges As Boolean)
        Sub StartOperation()
        Sub StopOperation(ByVal menuText As String)
    End Interface

    Public Interface IEditor2
        Inherits IEditor
        Sub UndoOperation()
    End Interface

    Public Interface IEditor3
        Inherits IEditor2
    End Interface

    Public Interface IEditLayers
        ReadOnly Property CurrentLayer() As ESRI.ArcGIS.Carto.IFeatureLayer
        Function IsEditable(ByVal layer As ESRI.ArcGIS.Carto.IFeatureLayer) As Boolean
    End Interface

    Public Interface IEditSketch3
        Property Geometry() As ESRI.ArcGIS.Geometry.IGeometry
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
        ReadOnly Property Anchor() As ESRI.ArcGIS.Geometry.IPoint
        ReadOnly Property Location() As ESRI.ArcGIS.Geometry.IPoint
        Property AngleConstraint() As Double
        Property Constraint() As esriSketchConstraint
        Property DistanceConstraint() As Double
        Property IsStreaming() As Boolean
        Sub AddPoint(ByVal point As ESRI.ArcGIS.Geometry.IPoint, ByVal Clone As Boolean, ByVal allowUndo As Boolean)
    End Interface

    Public Interface IShapeConstructor
        Inherits ISketchTool
        Sub Activate()
        Sub Deactivate()
        Sub SketchModified()
        Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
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
        Sub Finish(ByVal invalEnv As ESRI.ArcGIS.Geometry.IEnvelope)
    End Interface

    Public Interface ISnapAgent
        ReadOnly Property Name() As String
    End Interface

    Public Interface IFeatureSnapAgent
        Inherits ISnapAgent
        Property HitType() As ESRI.ArcGIS.Geometry.esriGeometryHitPartType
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
    Public Delegate Sub IEditEvents_OnCreateFeatureEventHandler(ByVal obj As ESRI.ArcGIS.Geodatabase.IObject)
    Public Delegate Sub IEditEvents_OnSaveEditsEventHandler()
    Public Delegate Sub IEditEvents_OnSketchModifiedEventHandler()
    Public Delegate Sub IEditEvents5_OnShapeConstructorChangedEventHandler()

    ''' <summary>The host's Editor: one object for the session, its sketch and its events.</summary>
    Public Class Editor
        Implements IEditor, IEditor2, IEditor3, IEditLayers, IEditSketch3, ISnapEnvironment, IEditEvents_Event, IEditEvents5_Event

        Private m_snapTolerance As Double
        Private m_snapToleranceUnits As esriSnapToleranceUnits = esriSnapToleranceUnits.esriSnapTolerancePixels

        Public Event OnStartEditing As IEditEvents_OnStartEditingEventHandler Implements IEditEvents_Event.OnStartEditing
        Public Event OnStopEditing As IEditEvents_OnStopEditingEventHandler Implements IEditEvents_Event.OnStopEditing
        Public Event OnSketchFinished As IEditEvents_OnSketchFinishedEventHandler Implements IEditEvents_Event.OnSketchFinished
        Public Event OnCreateFeature As IEditEvents_OnCreateFeatureEventHandler Implements IEditEvents_Event.OnCreateFeature
        Public Event OnSaveEdits As IEditEvents_OnSaveEditsEventHandler Implements IEditEvents_Event.OnSaveEdits
        Public Event OnSketchModified As IEditEvents_OnSketchModifiedEventHandler Implements IEditEvents_Event.OnSketchModified
        Public Event OnShapeConstructorChanged As IEditEvents5_OnShapeConstructorChangedEventHandler Implements IEditEvents5_Event.OnShapeConstructorChanged

        ' --- IEditor / IEditor2 / IEditor3 ---

        Public ReadOnly Property EditState() As esriEditState Implements IEditor.EditState
            Get
                Throw New NotImplementedException("Editor.EditState")
            End Get
        End Property

        Public ReadOnly Property EditWorkspace() As ESRI.ArcGIS.Geodatabase.IWorkspace Implements IEditor.EditWorkspace
            Get
                Throw New NotImplementedException("Editor.EditWorkspace")
            End Get
        End Property

        Public ReadOnly Property EditSelection() As ESRI.ArcGIS.Geodatabase.IEnumFeature Implements IEditor.EditSelection
            Get
                Throw New NotImplementedException("Editor.EditSelection")
            End Get
        End Property

        Public ReadOnly Property Map() As ESRI.ArcGIS.Carto.IMap Implements IEditor.Map
            Get
                Throw New NotImplementedException("Editor.Map")
            End Get
        End Property

        Public ReadOnly Property Parent() As ESRI.ArcGIS.Framework.IApplication Implements IEditor.Parent
            Get
                Throw New NotImplementedException("Editor.Parent")
            End Get
        End Property

        Public Function FindExtension(ByVal extensionID As ESRI.ArcGIS.esriSystem.UID) As ESRI.ArcGIS.esriSystem.IExtension Implements IEditor.FindExtension
            Throw New NotImplementedException("Editor.FindExtension")
        End Function

        Public Sub StartEditing(ByVal workspace As ESRI.ArcGIS.Geodatabase.IWorkspace) Implements IEditor.StartEditing
            Throw New NotImplementedException("Editor.StartEditing")
        End Sub

        Public Sub StopEditing(ByVal saveChanges As Boolean) Implements IEditor.StopEditing
            Throw New NotImplementedException("Editor.StopEditing")
        End Sub

        Public Sub StartOperation() Implements IEditor.StartOperation
            Throw New NotImplementedException("Editor.StartOperation")
        End Sub

        Public Sub StopOperation(ByVal menuText As String) Implements IEditor.StopOperation
            Throw New NotImplementedException("Editor.StopOperation")
        End Sub

        Public Sub UndoOperation() Implements IEditor2.UndoOperation
            Throw New NotImplementedException("Editor.UndoOperation")
        End Sub

        ' --- IEditLayers ---

        Public ReadOnly Property CurrentLayer() As ESRI.ArcGIS.Carto.IFeatureLayer Implements IEditLayers.CurrentLayer
            Get
                Throw New NotImplementedException("Editor.CurrentLayer")
            End Get
        End Property

        Public Function IsEditable(ByVal layer As ESRI.ArcGIS.Carto.IFeatureLayer) As Boolean Implements IEditLayers.IsEditable
            Throw New NotImplementedException("Editor.IsEditable")
        End Function

        ' --- IEditSketch3 ---

        Public Property Geometry() As ESRI.ArcGIS.Geometry.IGeometry Implements IEditSketch3.Geometry
            Get
                Throw New NotImplementedException("Editor.Geometry")
            End Get
            Set(ByVal value As ESRI.ArcGIS.Geometry.IGeometry)
                Throw New NotImplementedException("Editor.Geometry")
            End Set
        End Property

        Public ReadOnly Property ShapeConstructor() As IShapeConstructor Implements IEditSketch3.ShapeConstructor
            Get
                Throw New NotImplementedException("Editor.ShapeConstructor")
            End Get
        End Property

        Public Sub FinishSketch() Implements IEditSketch3.FinishSketch
            Throw New NotImplementedException("Editor.FinishSketch")
        End Sub

        Public Sub FinishSketchPart() Implements IEditSketch3.FinishSketchPart
            Throw New NotImplementedException("Editor.FinishSketchPart")
        End Sub

        ' --- ISnapEnvironment ---

        Public ReadOnly Property SnapAgentCount() As Integer Implements ISnapEnvironment.SnapAgentCount
            Get
                Throw New NotImplementedException("Editor.SnapAgentCount")
            End Get
        End Property

        Public ReadOnly Property SnapAgent(ByVal index As Integer) As ISnapAgent Implements ISnapEnvironment.SnapAgent
            Get
                Throw New NotImplementedException("Editor.SnapAgent")
            End Get
        End Property

        Public Property SnapTolerance() As Double Implements ISnapEnvironment.SnapTolerance
            Get
                Return m_snapTolerance
            End Get
            Set(ByVal value As Double)
                m_snapTolerance = value
            End Set
        End Property

        Public Property SnapToleranceUnits() As esriSnapToleranceUnits Implements ISnapEnvironment.SnapToleranceUnits
            Get
                Return m_snapToleranceUnits
            End Get
            Set(ByVal value As esriSnapToleranceUnits)
                m_snapToleranceUnits = value
            End Set
        End Property
    End Class

    ''' <summary>An undoable sketch operation; its menu text is a plain setting.</summary>
    Public Class SketchOperation
        Implements ISketchOperation

        Private m_menuString As String = ""

        Public Property MenuString() As String Implements ISketchOperation.MenuString
            Get
                Return m_menuString
            End Get
            Set(ByVal value As String)
                m_menuString = value
            End Set
        End Property

        Public Sub Start(ByVal editor As IEditor) Implements ISketchOperation.Start
            Throw New NotImplementedException("SketchOperation.Start")
        End Sub

        Public Sub Finish(ByVal invalEnv As ESRI.ArcGIS.Geometry.IEnvelope) Implements ISketchOperation.Finish
            Throw New NotImplementedException("SketchOperation.Finish")
        End Sub
    End Class

    Public Enum esriEditState
        esriStateEditing = 0
        esriStateNotEditing = 1
    End Enum

    Public Enum esriSketchConstraint
        esriConstraintNone = 0
    End Enum

    Public Enum esriSnapToleranceUnits
        esriSnapTolerancePixels = 0
    End Enum

End Namespace
