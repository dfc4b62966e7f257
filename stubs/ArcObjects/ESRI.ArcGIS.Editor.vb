' Stand-in for the ArcGIS host's ESRI.ArcGIS.Editor library (not the host's code).
Namespace ESRI.ArcGIS.Editor

    Public Interface IEditor
    End Interface

    Public Interface IEditor2
    End Interface

    Public Interface IEditor3
    End Interface

    Public Interface IEditLayers
    End Interface

    Public Interface IEditSketch3
    End Interface

    Public Interface IEditEvents_Event
        Event OnStartEditing As IEditEvents_OnStartEditingEventHandler
        Event OnStopEditing As IEditEvents_OnStopEditingEventHandler
        Event OnSketchFinished As IEditEvents_OnSketchFinishedEventHandler
        Event OnCreateFeature As IEditEvents_OnCreateFeatureEventHandler
    End Interface

    Public Interface IEditEvents5_Event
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
    End Interface

    Public Interface IShapeConstructorTool
    End Interface

    Public Interface ISketchOperation
    End Interface

    Public Interface ISnapEnvironment
    End Interface

    Public Interface ISnappingWindow
    End Interface

    Public Interface IFeatureSnapAgent
    End Interface

    Public Interface ITaskTool
    End Interface

    Public Delegate Sub IEditEvents_OnStartEditingEventHandler()
    Public Delegate Sub IEditEvents_OnStopEditingEventHandler(ByVal save As Boolean)
    Public Delegate Sub IEditEvents_OnSketchFinishedEventHandler()
    Public Delegate Sub IEditEvents_OnCreateFeatureEventHandler(ByVal obj As ESRI.ArcGIS.Geodatabase.IObject)

    ''' <summary>The host's Editor: one object for the session, its sketch and its events.</summary>
    Public Class Editor
        Implements IEditor, IEditEvents_Event
        Public Event OnStartEditing As IEditEvents_OnStartEditingEventHandler Implements IEditEvents_Event.OnStartEditing
        Public Event OnStopEditing As IEditEvents_OnStopEditingEventHandler Implements IEditEvents_Event.OnStopEditing
        Public Event OnSketchFinished As IEditEvents_OnSketchFinishedEventHandler Implements IEditEvents_Event.OnSketchFinished
        Public Event OnCreateFeature As IEditEvents_OnCreateFeatureEventHandler Implements IEditEvents_Event.OnCreateFeature
    End Class

    Public Class SketchOperation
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
