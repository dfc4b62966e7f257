' Provides an editor tool that turns map clicks and finished sketches into event features,
' choosing what to do from the exact text of the item selected in the shared edit-task combo box.
' Mouse, key, refresh and sketch-tool property calls are forwarded to the editor's current shape
' constructor, held in m_csc, so snapping and sketch feedback come from it. Point and line tasks
' act in OnMouseUp, reading the constructor's location and calling PointEvents. Area tasks and
' polygon splits instead build a sketch, and its completion raises the editor's sketch-finished
' event handled here. OnCreate must run before OnClick, which activates the constructor and hooks
' the editor events that Deactivate later unhooks.
Imports System.Diagnostics
Imports System.Math
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Editor
''' <summary>
''' The tool derives from BaseTool for its toolbar behaviour and implements the sketch interfaces,
''' so editor commands can query and constrain its sketch through the members that forward to m_csc.
''' </summary>
<ProgId("DORDEZO.clsToolHEMSketcher10")> _
<ComClass(clsToolHEMSketcher10.ClassId, clsToolHEMSketcher10.InterfaceId, clsToolHEMSketcher10.EventsId)> _
Public NotInheritable Class clsToolHEMSketcher10
    Inherits BaseTool
    Implements IShapeConstructorTool
    Implements ISketchTool

#Region "COM GUIDs"
    'These  GUIDs provide the COM identity for this class
    'and its COM interfaces. If you change them, existing
    'clients will no longer be able to access the class.
    Public Const ClassId As String = "8b3726e2-48f6-4e19-90e2-4dc18a5136eb"
    Public Const InterfaceId As String = "da117ed4-0e8f-408f-9476-8e0f7a85152b"
    Public Const EventsId As String = "968fc85b-4e3a-48b6-852c-d42e54cc82bd"
#End Region
    'A creatable COM class must have a Public Sub New() 
    'with no parameters, otherwise, the class will not be
    'registered in the COM registry and cannot be created 
    'via CreateObject.


#Region "Registration Methods"

    ''' <summary>
    ''' Run during COM registration with the class type; ComVisible(False) keeps these helpers off
    ''' the class's COM interface.
    ''' </summary>
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As System.Type)
        ArcGISCategoryRegistration(registerType)
    End Sub

    ''' <summary>
    ''' Runs when the assembly is unregistered and removes the category entry added by
    ''' RegisterFunction.
    ''' </summary>
    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As System.Type)
        ArcGISCategoryUnregistration(registerType)
    End Sub

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' Doubled braces are literal in String.Format, so the key reads
        ' HKEY_CLASSES_ROOT\CLSID\{class GUID}, with the GUID braced as the registry expects.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ' Adding the class key to the MxCommands category makes the application list the class as
        ' a command that can be placed on a toolbar.
        MxCommands.Register(regKey)
    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)
    End Sub
#End Region

#Region "Class Members"
    ''' <summary>
    ''' Set from the hook in OnCreate and used only there, to find the editor extension.
    ''' </summary>
    Private m_application As IApplication
    ''' <summary>
    ''' Editor extension; the sketch and both event fields are this same object seen through other
    ''' interfaces.
    ''' </summary>
    Private m_editor As IEditor3
    ''' <summary>
    ''' Source of OnSketchFinished and OnSketchModified.
    ''' </summary>
    Private m_editEvents As IEditEvents_Event
    ''' <summary>
    ''' Needed only for OnShapeConstructorChanged, which the older event interface does not carry.
    ''' </summary>
    Private m_editEvents5 As IEditEvents5_Event
    ''' <summary>
    ''' The editor cast to IEditSketch3 in OnClick; supplies the finished Geometry and the finish
    ''' calls used in OnDblClick.
    ''' </summary>
    Private m_edSketch As IEditSketch3
    ''' <summary>
    ''' Current shape constructor. Every mouse, key, refresh and ISketchTool call is forwarded to
    ''' it, so OnClick must set it before input arrives. OnShapeConstructorChanged swaps it for a
    ''' new one.
    ''' </summary>
    Private m_csc As IShapeConstructor
    Private m_pRouteFC As IFeatureClass
    Private m_bSketchDotOnRoute As Boolean

#End Region

    ''' <summary>
    ''' Sets the toolbar texts and loads the embedded images.
    ''' </summary>
    Public Sub New()

        m_category = "HEM"
        m_caption = "HEM Event Sketch Tool 10" 'Localizable text 
        m_message = "HEM Event Sketch Tool 10"  'Localizable text 
        m_toolTip = "HEM Event Sketch Tool 10" 'Localizable text
        m_name = "HEM_Event_Sketch_Tool_10" 'any unique string

        ' Both resources are embedded resources read relative to this type. The cursor name is
        ' built from the type name, giving clsToolHEMSketcher10.cur. If the bitmap throws, the
        ' cursor line is skipped. Either failure only traces the message, so the tool is still
        ' created without an image.
        Try
            m_bitmap = New Bitmap(Me.GetType, "imgHEMSketch.bmp")

            m_cursor = New Cursor(Me.GetType, Me.GetType.Name & ".cur")

        Catch exc As Exception
            Trace.WriteLine(exc.Message, "Invalid Bitmap")
        End Try

    End Sub

    ''' <summary>
    ''' The framework calls this once, with the application as hook, before any click. The editor is
    ''' looked up by its ProgID.
    ''' </summary>
    Public Overrides Sub OnCreate(ByVal hook As Object)

        'Set the Hook
        m_application = TryCast(hook, IApplication)
        'Initialize the Application Object Variables
        Dim uid As UID = New UIDClass
        uid.Value = "esriEditor.Editor"
        m_editor = TryCast(m_application.FindExtensionByCLSID(uid), IEditor3)

        m_editEvents = TryCast(m_editor, IEditEvents_Event)
        m_editEvents5 = TryCast(m_editor, IEditEvents5_Event)

    End Sub

    ''' <summary>
    ''' Choosing the tool takes the editor's sketch and its shape constructor and hooks the three
    ''' editor events; Deactivate unhooks them. As in the other sketch tool, without SyncQCIsOn
    ''' the edit workspace's metadata ID table is loaded for the new events' IDs, and the events
    ''' are not hooked when it has none.
    ''' </summary>
    Public Overrides Sub OnClick()
        ' The editor object itself serves as the sketch; the implicit conversion to IEditSketch3
        ' happens at run time.
        m_edSketch = m_editor
        m_csc = m_edSketch.ShapeConstructor
        ' The constructor is activated before the metadata check. Even when the method exits
        ' early, it is live and Deactivate still has it to deactivate.
        m_csc.Activate()
        If Not SyncQCIsOn Then
            If GetMetadataIDTable(EditWorkspace) Is Nothing Then Exit Sub
        End If
        AddHandler m_editEvents.OnSketchFinished, AddressOf m_editEvents_OnSketchFinished
        AddHandler m_editEvents.OnSketchModified, AddressOf m_editEvents_OnSketchModified
        AddHandler m_editEvents5.OnShapeConstructorChanged, AddressOf m_editEvents5_OnShapeConstructorChanged
    End Sub

    ''' <summary>
    ''' Called when another tool becomes current. RemoveHandler on a handler that was never added,
    ''' as after the early exit in OnClick, does nothing. Returning True lets the switch go ahead.
    ''' </summary>
    Public Overrides Function Deactivate() As Boolean
        RemoveHandler m_editEvents.OnSketchFinished, AddressOf m_editEvents_OnSketchFinished
        RemoveHandler m_editEvents.OnSketchModified, AddressOf m_editEvents_OnSketchModified
        RemoveHandler m_editEvents5.OnShapeConstructorChanged, AddressOf m_editEvents5_OnShapeConstructorChanged
        m_csc.Deactivate()
        Return True
    End Function

    ''' <summary>
    ''' Polled by the framework to grey the tool out. Task names are upper-cased here, so this match
    ''' ignores case, unlike the exact-text Select Case blocks elsewhere. An exception ends in the
    ''' empty catches; since no Return runs, the property yields False and the tool is disabled.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get

            Try
                Dim SelectedTask As String
                SelectedTask = UCase(mdlShared.mUCEditTask.cboEditTask.SelectedItem)
                ' Outside an edit session the tool is never enabled.
                If m_editor.EditState = esriEditState.esriStateNotEditing Then
                    Return False
                End If

                ' These tasks are carried out by other tools, so this one stays disabled for them.
                If SelectedTask = "COPY EVENT" Or SelectedTask = "DELETE EVENT" Or SelectedTask = "CREATE AREA EVENT - ENTIRE WATERBODY" Or SelectedTask = "MERGE EVENTS" Then
                    Return False
                End If

                ' Tasks that change an existing event need a completed selection first. For
                ' example, 'SPLIT EVENT' with SelEventComplete False returns False, while the same
                ' task with True reaches Return True.
                If (SelectedTask = "CREATE AREA EVENT - PARTIAL WATERBODY" Or SelectedTask = "UPDATE AREA EVENT" Or SelectedTask = "SPLIT EVENT" Or SelectedTask = "UPDATE POINT EVENT" Or SelectedTask = "UPDATE LINE EVENT") And mdlShared.SelEventComplete = False Then
                    Return False
                End If


                Return True
            Catch exc As COMException

            Catch e As Exception

            Finally

            End Try

        End Get
    End Property


    ''' <summary>
    ''' Raised by the editor when a sketch is completed. Only area creation, area update and polygon
    ''' splits act here. Point and line tasks are handled in OnMouseUp and fall into the empty Case
    ''' Else.
    ''' </summary>
    Private Sub m_editEvents_OnSketchFinished()
        ' Sends a Tab key with Shift value 1 to the shape constructor before the finished geometry
        ' is read.
        OnKeyDown(Keys.Tab, 1)
        Try
            Dim pFeat As IFeature
            Dim pGeom As IPolygon
            Dim pFC As IFeatureClass
            Dim sTask As String
            Dim pCmdItem As ESRI.ArcGIS.Framework.ICommandItem

            ' Exact, case-sensitive match against the combo box item text.
            sTask = mUCEditTask.cboEditTask.SelectedItem
            Select Case sTask
                Case "Create Area Event - Partial Waterbody"

                    ' The layer named in the edit-target combo box supplies the feature class. The
                    ' new feature gets its shape here and is then passed to ProcessNewAreaEvent
                    ' along with the editor.
                    pFC = GetFCFromTOC("EVENT", mUCEditTarget.cboEditTarget.SelectedItem, Nothing)
                    pFeat = pFC.CreateFeature
                    pGeom = m_edSketch.Geometry
                    ' Simplify runs before the shape is assigned, so the feature receives the
                    ' simplified polygon.
                    Simplify(pGeom)

                    pFeat.Shape = pGeom
                    ' The current tool is switched to the event selection command before the new
                    ' event is processed. Changing tools makes the framework call Deactivate,
                    ' which unhooks this handler. DoEvents afterwards lets queued window messages
                    ' run.
                    pCmdItem = Application.Document.CommandBars.Find("HEM_Event_Select", False, False)
                    Application.CurrentTool = pCmdItem
                    ProcessNewAreaEvent(pFeat, m_editor)
                    System.Windows.Forms.Application.DoEvents()
                Case "Update Area Event"
                    ' Update builds its feature in the separate UpdateAreaEventClass, not the
                    ' target layer, and leaves the current tool unchanged.
                    pFC = UpdateAreaEventClass
                    pGeom = m_edSketch.Geometry
                    pFeat = pFC.CreateFeature
                    Simplify(pGeom)
                    pFeat.Shape = pGeom
                    ProcessNewAreaEvent(pFeat, m_editor)
                Case "Split Event"
                    ' Only polygon targets are split by sketch; polyline splits happen directly in
                    ' OnMouseUp.
                    If CurrTargetShapeType = esriGeometryType.esriGeometryPolygon Then
                        If AcceptAreaSplit(m_editor) = False Then
                            ' When the split is rejected, the last edit operation is undone and
                            ' temporary graphics are cleared before leaving.
                            m_editor.UndoOperation()
                            ClearElements()

                            Exit Sub
                        Else
                            UpdateSplitAreaEvents(m_editor)
                            ClearElements()

                        End If

                    End If

                Case Else

            End Select

        Catch exc As Exception
            showErrorMessage(True, exc, "HEM Error")

        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Forwards every sketch change so the constructor's state follows the sketch.
    ''' </summary>
    Private Sub m_editEvents_OnSketchModified()
        m_csc.SketchModified()
    End Sub

    ''' <summary>
    ''' The old constructor is deactivated before the one now held by the sketch is activated, so
    ''' only one handles input at a time. Errors here are swallowed.
    ''' </summary>
    Private Sub m_editEvents5_OnShapeConstructorChanged()

        Try
            m_csc.Deactivate()
            m_csc = Nothing
            m_csc = m_edSketch.ShapeConstructor
            m_csc.Activate()
        Catch exc As Exception
        End Try
    End Sub

#Region "IShapeConstructor Properties"



    ''' <summary>
    ''' The ISketchTool members below pass straight through to m_csc. Commands that add points or
    ''' set constraints on the active sketch tool therefore reach whichever constructor it holds at
    ''' that moment.
    ''' </summary>
    Public Sub AddPoint(ByVal point As ESRI.ArcGIS.Geometry.IPoint, ByVal Clone As Boolean, ByVal allowUndo As Boolean) Implements ISketchTool.AddPoint
        m_csc.AddPoint(point, Clone, allowUndo)
    End Sub

    Public ReadOnly Property Anchor() As ESRI.ArcGIS.Geometry.IPoint Implements ISketchTool.Anchor
        Get
            Anchor = m_csc.Anchor
        End Get
    End Property

    Public Property AngleConstraint() As Double Implements ISketchTool.AngleConstraint
        Get
            AngleConstraint = m_csc.AngleConstraint
        End Get
        Set(ByVal value As Double)
            m_csc.AngleConstraint = value
        End Set
    End Property

    Public Property Constraint() As ESRI.ArcGIS.Editor.esriSketchConstraint Implements ISketchTool.Constraint
        Get
            Constraint = m_csc.Constraint
        End Get
        Set(ByVal value As ESRI.ArcGIS.Editor.esriSketchConstraint)
            m_csc.Constraint = value
        End Set
    End Property

    Public Property DistanceConstraint() As Double Implements ISketchTool.DistanceConstraint
        Get
            DistanceConstraint = m_csc.DistanceConstraint
        End Get
        Set(ByVal value As Double)
            m_csc.DistanceConstraint = value
        End Set
    End Property

    Public Property IsStreaming() As Boolean Implements ISketchTool.IsStreaming
        Get
            IsStreaming = m_csc.IsStreaming
        End Get
        Set(ByVal value As Boolean)
            m_csc.IsStreaming = value
        End Set
    End Property

    ''' <summary>
    ''' OnMouseUp reads this same constructor location as its click point.
    ''' </summary>
    Public ReadOnly Property Location() As ESRI.ArcGIS.Geometry.IPoint Implements ISketchTool.Location
        Get
            Location = m_csc.Location
        End Get
    End Property


#End Region

    ''' <summary>
    ''' Forwarded for every task. OnMouseUp, by contrast, forwards the release only for area tasks
    ''' and polygon splits.
    ''' </summary>
    Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        m_csc.OnMouseDown(Button, Shift, X, Y)

    End Sub

    ''' <summary>
    ''' Gives the constructor its move feedback and snapping, which shape the Location that
    ''' OnMouseUp reads.
    ''' </summary>
    Public Overrides Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        m_csc.OnMouseMove(Button, Shift, X, Y)
    End Sub

    ''' <summary>
    ''' Carries out point and line tasks when the left button is released. The click point is the
    ''' constructor's Location, not X and Y, so snapping applies. Shift carries the modifier mask (1
    ''' Shift, 2 Ctrl, 3 both), which picks the variant of each task. The COM catch comes before the
    ''' general one; reversing them would make the COM branch unreachable.
    ''' </summary>
    Public Overrides Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Try
            Dim pEv As PointEvents
            Dim pPt As IPoint
            Dim sTask As String
            Dim pCmdItem As ESRI.ArcGIS.Framework.ICommandItem

            ' Other buttons do nothing here and are not forwarded to the constructor either.
            If Button = 1 Then
                pEv = New PointEvents

                pPt = m_csc.Location
                sTask = mUCEditTask.cboEditTask.SelectedItem
                Select Case sTask
                    Case "Create Point Event"
                        pEv.CreateEvent(pPt.X, pPt.Y, mUCEditTarget.cboEditTarget.SelectedItem, Application, 0, -1)

                    Case "Update Point Event"
                        ' After the point event is moved, the selection command becomes the
                        ' current tool again.
                        pEv.ModifyEvent(pPt.X, pPt.Y, Application, 0)
                        If Not mUCEditTask.cboEditTask.SelectedItem = "Create Area Event - Partial Waterbody" Then

                            pCmdItem = Application.Document.CommandBars.Find("HEM_Event_Select", False, False)
                            Application.CurrentTool = pCmdItem
                        End If
                    Case "Create Line Event"
                        ' A plain click passes mode 1 and a Shift-click mode 2, both with -1 as
                        ' the last argument. The separate If below adds the Ctrl+Shift case, which
                        ' clears drawn graphics and builds an event over the whole reach at the
                        ' point.
                        If Shift = 0 And Button = 1 Then
                            pEv.CreateEvent(pPt.X, pPt.Y, mUCEditTarget.cboEditTarget.SelectedItem, Application, 1, -1)
                        ElseIf Shift = 1 And Button = 1 Then
                            pEv.CreateEvent(pPt.X, pPt.Y, mUCEditTarget.cboEditTarget.SelectedItem, Application, 2, -1)
                        End If
                        If Shift = 3 And Button = 1 Then
                            ClearElements()
                            pEv.CreateWholeReachLineEvent(pPt.X, pPt.Y, mUCEditTarget.cboEditTarget.SelectedItem, Application)
                        End If
                    Case "Update Line Event"
                        If Shift = 0 And Button = 1 Then
                            pEv.ModifyEvent(pPt.X, pPt.Y, Application, 1)
                        ElseIf Shift = 1 And Button = 1 Then
                            pEv.ModifyEvent(pPt.X, pPt.Y, Application, 2)
                            ' The tool returns to selection only when the candidate event reports
                            ' a successful edit; otherwise this tool stays active for another try.
                            If m_CandidateEvtSelect.SuccessfulEdit = True Then
                                pCmdItem = Application.Document.CommandBars.Find("HEM_Event_Select", False, False)
                                Application.CurrentTool = pCmdItem
                            End If
                        ElseIf Shift = 3 And Button = 1 Then
                            ClearElements()
                            pEv.CreateWholeReachLineEvent(pPt.X, pPt.Y, mUCEditTarget.cboEditTarget.SelectedItem, Application)
                            If m_CandidateEvtSelect.SuccessfulEdit = True Then
                                pCmdItem = Application.Document.CommandBars.Find("HEM_Event_Select", False, False)
                                Application.CurrentTool = pCmdItem

                            End If
                        ElseIf Shift = 2 And Button = 1 Then
                            ' Ctrl-click moves one endpoint of the selected line event to the
                            ' click point and keeps the other. The candidate feature's shape is
                            ' taken as a polyline, and its old endpoints are kept for the rebuild.
                            Dim pPoly As IPolyline
                            Dim pOldToPoint As IPoint
                            Dim pOldFromPoint As IPoint
                            Dim pUpdateGeom As IGeometry
                            Dim pUpdateGeomClone As IGeometry
                            Dim pRelate As IRelationalOperator
                            Dim pSym As ISymbol
                            Dim pProx As IProximityOperator
                            Dim pFlashPoint As IGeometry
                            Dim pAV As IActiveView
                            Dim pMap As IMap

                            pUpdateGeom = m_CandidateEvtSelect.Feature.Shape
                            pPoly = pUpdateGeom
                            pOldFromPoint = pPoly.FromPoint
                            pOldToPoint = pPoly.ToPoint

                            Dim bDefaultStartPoint As Boolean = True 'Variable indicates if the start point of the arc is closest to user's stream source and if TRUE will force the stream sources of both update and original arc to be pPt.
                            Dim bWithinLine As Boolean = False
                            Dim dFromPtToClickPt As Double = -1
                            Dim dToPtToClickPt As Double = -1
                            ' Stays empty when the point lies on the line or the distance checks
                            ' fail, which leads to the dialog below.
                            Dim UpdatePt As String = ""

                            Try
                                'Evaluate to see if clicked point is within the line event. USE isWithin here to avoid the Relational Operator Touch complexity
                                pRelate = pPt
                                Try
                                    ' If Within throws, bWithinLine stays False and the distance
                                    ' test runs.
                                    bWithinLine = pRelate.Within(pPoly)
                                Catch ex As Exception
                                Finally
                                End Try

                                If Not bWithinLine Then 'If the clicked point is NOT within line, then proceed.
                                    pProx = pPt 'We are using the proximity operator interface because it includes the ReturnDistance method

                                    ' Both distances start at -1. If ReturnDistance throws, the
                                    ' outer catch leaves UpdatePt empty and the dialog decides.
                                    dFromPtToClickPt = pProx.ReturnDistance(pOldFromPoint)
                                    dToPtToClickPt = pProx.ReturnDistance(pOldToPoint)
                                    ' The end point is chosen only when it is strictly nearer than
                                    ' the start. For example,
                                    ' from-distance 5 and to-distance 3 picks "end". Ties fall back to
                                    ' "start".
                                    If dToPtToClickPt < dFromPtToClickPt Then
                                        bDefaultStartPoint = False
                                        UpdatePt = "end"

                                        pFlashPoint = pOldToPoint
                                    Else
                                        UpdatePt = "start"
                                        pFlashPoint = pOldFromPoint
                                    End If
                                End If
                            Catch exWithin As Exception
                            End Try

                            ' Only an automatically chosen endpoint is flashed. When the point
                            ' lies on the line, pFlashPoint stays Nothing and nothing is drawn.
                            If Not pFlashPoint Is Nothing Then
                                pSym = MakeMarkerSym(6)
                                ' With NotXOrPen, drawing the same marker again over itself
                                ' restores the pixels, so the three draws toggle it on, off, on.
                                ' The Refresh after the loop repaints the view.
                                pSym.ROP2 = esriRasterOpCode.esriROPNotXOrPen

                                pAV = GetAV()
                                pMap = pAV
                                ' Project changes the geometry it is called on. It is applied to
                                ' the Clone result rather than the event's own endpoint, bringing
                                ' the point into the map's spatial reference for drawing.
                                pUpdateGeomClone = Clone(pFlashPoint)
                                pUpdateGeomClone.Project(pMap.SpatialReference)

                                Dim pAvScreenDisplay As IScreenDisplay
                                Dim I As Long

                                ' Each pass waits 100 ms and draws straight to the screen with no
                                ' cache, fetching a fresh ScreenDisplay each time.
                                For I = 1 To 3
                                    System.Threading.Thread.Sleep(100)
                                    pAvScreenDisplay = GetAV().ScreenDisplay
                                    pAvScreenDisplay.StartDrawing(pAvScreenDisplay.hDC, esriScreenCache.esriNoScreenCache)
                                    pAvScreenDisplay.SetSymbol(pSym)
                                    pAvScreenDisplay.DrawPoint(pUpdateGeomClone)

                                    pAvScreenDisplay.FinishDrawing()

                                    pAvScreenDisplay = Nothing
                                Next
                                pAV.Refresh()
                            End If
                            ' The dialog is shown whenever no endpoint was chosen automatically.
                            ' It receives both old endpoints and defaults to the start point,
                            ' because bDefaultStartPoint is cleared only when the end was nearer.
                            If UpdatePt.Trim = "" Or bWithinLine = True Then
                                Dim pfrmUpEP As New frmUpdateSelectEndpoint(pOldFromPoint, pOldToPoint)
                                pfrmUpEP.DefaultStartEndPoint = bDefaultStartPoint
                                pfrmUpEP.ShowDialog()
                                UpdatePt = pfrmUpEP.UpdatePoint

                                pfrmUpEP.Close()
                                pfrmUpEP.Dispose()
                            End If
                            ' 'start' rebuilds the line from the click point (mode 1) to the old
                            ' to point (mode 2); 'end' keeps the old from point and ends at the
                            ' click. For example, with from at (0,0), to at (100,0) and a click at
                            ' (120,0), to-distance 20 beats from-distance 120, so the line becomes
                            ' (0,0) to (120,0). Any other value changes nothing.
                            Select Case UpdatePt
                                Case "start"
                                    pEv.ModifyEvent(pPt.X, pPt.Y, Application, 1)
                                    pEv.ModifyEvent(pOldToPoint.X, pOldToPoint.Y, Application, 2)
                                Case "end"
                                    pEv.ModifyEvent(pOldFromPoint.X, pOldFromPoint.Y, Application, 1)
                                    pEv.ModifyEvent(pPt.X, pPt.Y, Application, 2)

                            End Select
                            pRelate = Nothing
                            pProx = Nothing
                            pSym = Nothing

                            pMap = Nothing
                            pFlashPoint = Nothing
                            pUpdateGeomClone = Nothing
                            pAV = Nothing
                            pOldToPoint = Nothing
                            pOldFromPoint = Nothing
                            pPoly = Nothing

                            pUpdateGeom = Nothing
                        End If
                    ' VB cases don't fall through, so the entire-waterbody task does nothing here.
                    Case "Create Area Event - Entire Waterbody"
                    Case "Create Area Event - Partial Waterbody"
                        ' Area tasks hand the release to the constructor, which builds the sketch.
                        ' The polygon itself is handled when the sketch finishes.
                        m_csc.OnMouseUp(Button, Shift, X, Y)
                        Exit Sub
                    Case "Update Area Event"
                        m_csc.OnMouseUp(Button, Shift, X, Y)
                        Exit Sub
                    Case "Create Multiple Events Upstream"
                        ' Modes 3 and 4 go with the upstream and downstream variants of event
                        ' creation.
                        pEv.CreateEvent(pPt.X, pPt.Y, mUCEditTarget.cboEditTarget.SelectedItem, Application, 3, -1)
                    Case "Create Multiple Events Downstream"
                        pEv.CreateEvent(pPt.X, pPt.Y, mUCEditTarget.cboEditTarget.SelectedItem, Application, 4, -1)
                    Case "Copy Event"

                    Case "Delete Event"
                    Case "Measure Linear Distance"
                        If Shift = 0 And Button = 1 Then
                            ' The start is kept in the shared MeasureStartX and MeasureStartY. A
                            ' later Shift-click therefore relies on an earlier plain click having
                            ' set them.
                            MeasureStartX = pPt.X
                            MeasureStartY = pPt.Y
                            pEv.MeasureEvent(pPt.X, pPt.Y, mUCEditTarget.cboEditTarget.SelectedItem, Application, 1)
                        ElseIf Shift = 1 And Button = 1 Then
                            Dim MeasureEndX, MeasureEndY As Double
                            Dim dStartX, dStartY As Double

                            pEv.MeasureEvent(pPt.X, pPt.Y, mUCEditTarget.cboEditTarget.SelectedItem, Application, 2)
                            Dim iRetLineEvt As Integer
                            ' On Yes, the measured span becomes a line event: the stored start
                            ' with mode 1, then this click with mode 2, the same order Create Line
                            ' Event uses.
                            iRetLineEvt = MsgBox("Convert results to a line event?", MsgBoxStyle.YesNo, "HEM: Create Event?")
                            If iRetLineEvt = MsgBoxResult.Yes Then
                                dStartX = MeasureStartX
                                dStartY = MeasureStartY
                                MeasureEndX = pPt.X
                                MeasureEndY = pPt.Y
                                pEv.CreateEvent(dStartX, dStartY, mUCEditTarget.cboEditTarget.SelectedItem, Application, 1, -1)
                                pEv.CreateEvent(MeasureEndX, MeasureEndY, mUCEditTarget.cboEditTarget.SelectedItem, Application, 2, -1)
                            End If

                        End If


                    Case "Go X Distance"
                        Dim aNumberDlg As INumberDialog
                        Dim aNumberValue As Double
                        Dim ok As Boolean
                        aNumberDlg = New NumberDialog()
                        ' A plain click clears graphics and calls GoXDistance with mode 1, while
                        ' aNumberValue is still 0.
                        If Shift = 0 And Button = 1 Then
                            ClearElements()
                            pEv.GoXDistance(pPt.X, pPt.Y, Application, 1, aNumberValue)
                        ElseIf Shift = 1 And Button = 1 Then

                            ' A Shift-click asks for a distance. Abs turns an entry of -250 into
                            ' 250, and a cancelled dialog does nothing.
                            ok = aNumberDlg.DoModal("Enter Distance from Point", 0.0, 12, 0)

                            If ok Then
                                aNumberValue = aNumberDlg.Value
                                aNumberValue = System.Math.Abs(aNumberValue)
                                pEv.GoXDistance(pPt.X, pPt.Y, Application, 2, aNumberValue)
                            End If
                        End If
                    Case "Merge Events"
                    Case "Split Event" 'Call Split Linear or Area Event Subroutine.
                        ' A split needs a selected candidate event. Polygon events are split by
                        ' sketch: the release goes to the constructor and the work finishes in
                        ' OnSketchFinished. Polyline events are split at the click point with mode
                        ' 0.
                        If m_CandidateEvtSelect Is Nothing Then
                            MsgBox("No event selected to split.", MsgBoxStyle.Information, "HEM: Split Event")
                            Exit Sub
                        ElseIf CurrTargetShapeType = esriGeometryType.esriGeometryPolygon Then
                            m_csc.OnMouseUp(Button, Shift, X, Y)

                        ElseIf CurrTargetShapeType = esriGeometryType.esriGeometryPolyline Then
                            pEv.SplitEvent(pPt.X, pPt.Y, Application, 0)

                        End If
                        Exit Sub
                End Select
            End If
        Catch exc As COMException
            showErrorMessage(True, exc, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' During the two area sketch tasks, the constructor's own context menu is used. For every
    ''' other task, a shortcut menu of fixed commands identified by ProgID is built and popped up.
    ''' Returning True reports the right-click as handled; after an exception the message is shown
    ''' and the function returns False.
    ''' </summary>
    Public Overrides Function OnContextMenu(ByVal X As Integer, ByVal Y As Integer) As Boolean
            Try

                If mUCEditTask.cboEditTask.SelectedItem <> "Create Area Event - Partial Waterbody" And mUCEditTask.cboEditTask.SelectedItem <> "Update Area Event" Then
                    Dim pMxBar As ICommandBar
                    Dim pUidContext As UID
                    ' The menu is created anew on every right-click.
                    pMxBar = Application.Document.CommandBars.Create("HEMShortcut", ESRI.ArcGIS.SystemUI.esriCmdBarType.esriCmdBarTypeShortcutMenu)
                    pUidContext = New UIDClass
                    pUidContext.Value = "DORDEZO.clsClearElements"
                    pMxBar.Add(pUidContext)
                    pUidContext = New UIDClass
                    pUidContext.Value = "esriEditor.AttributionCommand"
                    pMxBar.Add(pUidContext)
                    pUidContext = New UIDClass
                    pUidContext.Value = "esriArcMapUI.ZoomToSelectedCommand"
                    pMxBar.Add(pUidContext)
                    pUidContext = New UIDClass
                    pUidContext.Value = "esriArcMapUI.ZoomInFixedCommand"
                    pMxBar.Add(pUidContext)
                    pUidContext = New UIDClass
                    pUidContext.Value = "esriArcMapUI.ZoomOutFixedCommand"
                    pMxBar.Add(pUidContext)


                    pUidContext = New UIDClass
                    pUidContext.Value = "esriArcMapUI.PageLeftCommand"
                    pMxBar.Add(pUidContext)
                    pUidContext = New UIDClass
                    pUidContext.Value = "esriArcMapUI.PageRightCommand"
                    pMxBar.Add(pUidContext)
                    pUidContext = New UIDClass
                    pUidContext.Value = "esriArcMapUI.PageUpCommand"
                    pMxBar.Add(pUidContext)
                    pUidContext = New UIDClass
                    pUidContext.Value = "esriArcMapUI.PageDownCommand"
                    pMxBar.Add(pUidContext)
                    pMxBar.Popup(0, 0)

                    OnContextMenu = True
                Else
                    OnContextMenu = m_csc.OnContextMenu(X, Y)
                    Exit Function

                End If
                OnContextMenu = True
                Exit Function
            Catch ex As Exception
                MsgBox(ex.Message)
                Exit Function

            End Try

    End Function

    ''' <summary>
    ''' Key presses go to the constructor as well, including the Tab sent from OnSketchFinished.
    ''' </summary>
    Public Overrides Sub OnKeyDown(ByVal keyCode As Integer, ByVal Shift As Integer)
        m_csc.OnKeyDown(keyCode, Shift)
    End Sub

    Public Overrides Sub OnKeyUp(ByVal keyCode As Integer, ByVal Shift As Integer)
        m_csc.OnKeyUp(keyCode, Shift)
    End Sub
    ''' <summary>
    ''' Lets the constructor redraw its sketch feedback when the display is refreshed.
    ''' </summary>
    Public Overrides Sub Refresh(ByVal hDC As Integer)
        m_csc.Refresh(hDC)
    End Sub

    ''' <summary>
    ''' Always returns the handle of the standard cross cursor.
    ''' </summary>
    Public Overrides ReadOnly Property Cursor() As Integer
        Get
            Dim Temp_Cursor As Cursor = Cursors.Cross
            Try
                Cursor = Temp_Cursor.Handle.ToInt64
            Catch ex As Exception

            End Try

        End Get
    End Property


    ''' <summary>
    ''' Double-click completes the sketch. Only when Shift alone is held (ModifierKeys must equal
    ''' Keys.Shift, so Ctrl+Shift doesn't count) is just the current part finished. That step is
    ''' wrapped in a sketch operation so it appears as one undoable step labelled 'Finish Sketch
    ''' Part'; Start must precede the change and Finish follow it. A full FinishSketch raises the
    ''' editor's sketch-finished event handled above.
    ''' </summary>
    Public Overrides Sub OnDblClick()
        If Control.ModifierKeys = Keys.Shift Then
            Dim pOp As ISketchOperation
            pOp = New SketchOperation
            pOp.MenuString = "Finish Sketch Part"
            pOp.Start(m_editor)
            m_edSketch.FinishSketchPart()
            pOp.Finish(Nothing)
        Else
            m_edSketch.FinishSketch()
        End If


    End Sub

    ''' <summary>
    ''' Returns the M value of the point on pPolyline nearest to pInPoint. With no segment
    ''' extension, the result stays on the line itself. True makes the returned distance a ratio
    ''' along the curve rather than a length. On error, the message is shown and the function
    ''' returns 0.
    ''' </summary>
    Private Function GetMeasureAtPoint(ByVal pPolyline _
      As IPolyline, ByVal pInPoint As IPoint) As Double
        Dim bRightSide As Boolean
        Dim dDist, dMeas As Double
        Try
            Dim pOutPoint As IPoint = New PointClass
            pPolyline.QueryPointAndDistance(esriSegmentExtension.esriNoExtension, pInPoint, _
              True, pOutPoint, dDist, dMeas, bRightSide)
            GetMeasureAtPoint = pOutPoint.M
        Catch exc As COMException
            showErrorMessage(True, exc, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try

    End Function

End Class
