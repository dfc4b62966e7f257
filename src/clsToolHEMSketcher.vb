' Wraps the editor's own sketch tool in an ArcMap tool whose clicks do different HEM edits
' depending on the task chosen in the mUCEditTask combo box: creating, updating, measuring and
' splitting point, line and area events. OnCreate finds the editor extension and a sketch command,
' and keeps that one sketch object under three interfaces. Keys, mouse moves, mouse ups,
' double-clicks, refresh and the ISketchTool members are passed straight to it, while OnMouseDown
' passes clicks on only for area and polygon-split tasks and otherwise sends the click location to
' PointEvents. OnClick hooks the editor's events and Deactivate and Shutdown unhook them, so
' OnSketchFinished finishes area and polygon-split sketches only while this tool is in use.
' Enabled, OnContextMenu, OnMouseDown and OnSketchFinished all branch on the combo's item text, so
' that text is the shared state behind most behaviour.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase

Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI

Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Editor
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display

''' <summary>
''' The three GUID constants below feed this attribute and fix the class's COM identity, so changing
''' any of them registers it as a different component.
''' </summary>
<ComClass(clsToolHEMSketcher.ClassId, clsToolHEMSketcher.InterfaceId, clsToolHEMSketcher.EventsId)> _
Public Class clsToolHEMSketcher
    Implements ESRI.ArcGIS.SystemUI.ICommand
    Implements ESRI.ArcGIS.SystemUI.ITool
    Implements ESRI.ArcGIS.Editor.ISketchTool
    Implements ESRI.ArcGIS.esriSystem.IExtension

#Region "Class Members"
    ''' <summary>
    ''' Kept alive alongside m_hbitmap, the GDI handle made from it in the constructor and returned
    ''' by the Bitmap property.
    ''' </summary>
    Private m_bitmap As System.Drawing.Bitmap
    Private m_hbitmap As IntPtr

    Private m_pEditor As ESRI.ArcGIS.Editor.IEditor2
    ''' <summary>
    ''' Declared WithEvents so that assigning an editor object here attaches
    ''' EditorEvents_OnSketchFinished and assigning Nothing detaches it.
    ''' </summary>
    Private WithEvents EditorEvents As ESRI.ArcGIS.Editor.Editor
    ''' <summary>
    ''' m_pSketchCommand, m_pSketchTool and m_pTheSketchTool all point to one object found in
    ''' OnCreate, viewed through ICommand, ITool and ISketchTool, which the forwarding members below
    ''' call.
    ''' </summary>
    Private m_pSketchCommand As ESRI.ArcGIS.SystemUI.ICommand
    Private m_pSketchTool As ESRI.ArcGIS.SystemUI.ITool
    Private m_pTheSketchTool As ESRI.ArcGIS.Editor.ISketchTool
    Private m_pEditSketch As ESRI.ArcGIS.Editor.IEditSketch3
    ''' <summary>
    ''' Filled by OnClick from the map layer found under "ROUTE" and used there only to compare its
    ''' spatial reference with the map's.
    ''' </summary>
    Private m_pRouteFC As ESRI.ArcGIS.Geodatabase.IFeatureClass

#End Region

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Registers the class in the Editor extensions component category, which the IExtension
    ''' implementation below relies on.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        'Required for ArcGIS Component Category Registrar support
        ESRI.ArcGIS.ADF.CATIDs.EditorExtensions.Register(regKey)
    End Sub

    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        'Required for ArcGIS Component Category Registrar support
        ESRI.ArcGIS.ADF.CATIDs.EditorExtensions.Unregister(regKey)
    End Sub
#End Region

#Region "Constants"
    Public Const ClassId As String = "94C0B28F-BE53-44B8-BC2C-031993CF8031"
    Public Const InterfaceId As String = "EFF33F9E-5050-455E-97C1-F6B87E06B729"
    Public Const EventsId As String = "9292472F-C184-46B4-8002-132BEA869B90"


#End Region

    ''' <summary>
    ''' Loads the tool icon from the embedded resource; any failure is swallowed, leaving m_hbitmap
    ''' as IntPtr.Zero so the Bitmap property returns 0.
    ''' </summary>
    Sub New()

        MyBase.New()

        Try

            m_bitmap = New System.Drawing.Bitmap(GetType(clsToolHEMSketcher).Assembly.GetManifestResourceStream("DORDEZO.imgHEMSketch.bmp"))
            If Not m_bitmap Is Nothing Then
                ' The colour of the top-left pixel becomes transparent, so the icon's background
                ' colour must be placed at (0, 0).
                m_bitmap.MakeTransparent(m_bitmap.GetPixel(0, 0))
                m_hbitmap = m_bitmap.GetHbitmap()
            End If
        Catch ex As Exception

        End Try

    End Sub

#Region "public properties"
    ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
            Return m_hbitmap.ToInt32
        End Get
    End Property
    ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "HEM Event Sketch Tool"
        End Get
    End Property
    ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Return "HEM"
        End Get
    End Property
    ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Returns False outside an edit session, for tasks handled without sketching, and for update
    ''' or split tasks until SelEventComplete is set. Any exception leaves the property at its
    ''' default False, so a missing editor disables the tool instead of raising an error.
    ''' </summary>
    ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            Dim sEditEvent As String
            Try
                ' Upper-casing makes these comparisons ignore case, unlike the exact-case Select
                ' Case statements elsewhere in the class.
                sEditEvent = UCase(mUCEditTask.cboEditTask.SelectedItem)
                If m_pEditor.EditState = esriEditState.esriStateNotEditing Then
                    Enabled = False
                ElseIf sEditEvent = "COPY EVENT" Or sEditEvent = "DELETE EVENT" _
                    Or sEditEvent = "CREATE AREA EVENT - ENTIRE WATERBODY" Or sEditEvent = "MERGE EVENTS" Then
                    Enabled = False
                ElseIf (sEditEvent = "CREATE AREA EVENT - PARTIAL WATERBODY" Or sEditEvent = "UPDATE AREA EVENT" _
                    Or sEditEvent = "SPLIT EVENT" Or sEditEvent = "UPDATE POINT EVENT" _
                    Or sEditEvent = "UPDATE LINE EVENT") And Not SelEventComplete Then
                    Enabled = False
                Else
                    Enabled = True
                End If
            Catch COMex As COMException
            Catch ex As Exception
            Finally
            End Try
        End Get
    End Property


    ReadOnly Property HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get

        End Get
    End Property

    ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get

        End Get
    End Property
    ReadOnly Property Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            Return "HEM Event Sketch Tool"
        End Get
    End Property
    ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Return "HEM_Event_Sketch_Tool"
        End Get
    End Property

    ''' <summary>
    ''' Runs when the tool is picked. It checks the metadata table, warns when the map and the route
    ''' data use different coordinate systems, and then attaches to editor events.
    ''' </summary>
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pRouteFields As IField

        m_pRouteFC = GetFCFromTOC("ROUTE", "", Application)

        ' With SyncQC off, a workspace without a metadata ID table ends the click here, so
        ' EditorEvents is never hooked and sketches finish without HEM processing.
        If Not SyncQCIsOn Then
            If GetMetadataIDTable(EditWorkspace) Is Nothing Then
                Exit Sub
            End If
        End If

        Try
            pMxDoc = Application.Document
            pRouteFields = m_pRouteFC.Fields.Field(m_pRouteFC.FindField(m_pRouteFC.ShapeFieldName))
            ' Only the numeric factory codes are compared. A mismatch shows a warning but does not
            ' stop the tool.
            If pRouteFields.GeometryDef.SpatialReference.FactoryCode <> pMxDoc.FocusMap.SpatialReference.FactoryCode Then
                MsgBox("The spatial reference for the map frame does not match the stream network dataset. " & vbCrLf & _
                "You will be unable to correctly create events.", vbExclamation, "HEM Error")
            End If
            ' Attaching the events here, and detaching them in Deactivate, keeps OnSketchFinished
            ' from firing for sketches made with other tools.
            EditorEvents = m_pEditor

        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

    ''' <summary>
    ''' Must run before any tool method, because every forwarding member below uses the objects it
    ''' fills in; a Nothing hook leaves them all unset.
    ''' </summary>
    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        Dim pUID As UID
        Dim pCommandItem As ICommandItem

        If hook Is Nothing Then Exit Sub
        ' Application is set only for an ArcMap hook; for any other hook the calls below use
        ' whatever value Application already holds.
        If TypeOf hook Is ESRI.ArcGIS.ArcMapUI.IMxApplication Then
            Application = hook
        End If


        'Obtain IEditor2 and initialize the command tool
        pUID = New UID
        pUID.Value = "{F8842F20-BB23-11D0-802B-0000F8037368}"
        ' The extension found under this CLSID is used as IEditor2 here and as IEditSketch3 at the
        ' end of this method.
        m_pEditor = Application.FindExtensionByCLSID(pUID)
        pUID.Value = "{B479F48A-199D-11D1-9646-0000F8037368}"


        ' Finds the command under the second CLSID on the document's command bars; it must be
        ' initialised with the same hook before its tool members are used.
        pCommandItem = Application.Document.CommandBars.Find(pUID, False, False)
        m_pSketchCommand = pCommandItem.Command
        m_pSketchCommand.OnCreate(hook)
        m_pSketchTool = m_pSketchCommand


        m_pTheSketchTool = m_pSketchTool


        m_pEditSketch = m_pEditor
    End Sub

    ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            Return "HEM Event Sketch Tool"
        End Get
    End Property

    ''' <summary>
    ''' Implements IExtension.Name, which is separate from the ICommand.Name returned above.
    ''' </summary>
    ReadOnly Property Name2() As String Implements ESRI.ArcGIS.esriSystem.IExtension.Name
        Get
            Return "HEM_Sketch_EditEveents"
        End Get
    End Property

    Public Sub Startup(ByRef initializationData As Object) Implements ESRI.ArcGIS.esriSystem.IExtension.Startup

    End Sub

    ''' <summary>
    ''' Drops the editor reference and, by clearing the WithEvents field, detaches the
    ''' sketch-finished handler.
    ''' </summary>
    Public Sub Shutdown() Implements ESRI.ArcGIS.esriSystem.IExtension.Shutdown
        Try
            m_pEditor = Nothing
            EditorEvents = Nothing
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Editor Events"
    ''' <summary>
    ''' Finishes sketches drawn through the wrapped tool. The task name is matched with its exact
    ''' case, so a differently cased combo item matches no case and nothing happens.
    ''' </summary>
    Private Sub EditorEvents_OnSketchFinished() Handles EditorEvents.OnSketchFinished
        Dim sTask As String
        Dim pCmdItm As ICommandItem
        Try

            Try
                sTask = mUCEditTask.cboEditTask.SelectedItem

                Select Case sTask
                    Case "Create Area Event - Partial Waterbody"
                        ' The selection tool is made current before the new area is processed, so
                        ' the user ends up back in selection when the event is done.
                        pCmdItm = Application.Document.CommandBars.Find("HEM_Event_Select", False, False)
                        Application.CurrentTool = pCmdItm
                        'This is the AreaTypePartial condition
                        ProcessNewAreaEvent(NewHEMFeat, m_pEditor)
                        ' Lets pending window messages, such as the tool switch and redraws, run
                        ' before control returns.
                        System.Windows.Forms.Application.DoEvents()
                    Case "Update Area Event"
                        ProcessNewAreaEvent(NewHEMFeat, m_pEditor)

                    Case "Split Event"
                        If CurrTargetShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon Then

                            ' If the user rejects the polygon split, the editor operation is
                            ' undone and any temporary graphics are cleared before leaving, so no
                            ' half-finished split stays in the edit session.
                            If AcceptAreaSplit(m_pEditor) = False Then
                                m_pEditor.UndoOperation()
                                ClearElements()
                                Exit Sub
                            End If
                            UpdateSplitAreaEvents(m_pEditor)
                            ClearElements()
                        End If

                    Case Else

                End Select
            Catch ex As Exception
                Call showErrorMessage(True, ex, "HEM Error")
            Finally

            End Try

        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "ISketchTool Implementations"
    ''' <summary>
    ''' Uses the standard cross-hair cursor; the handle is narrowed to Integer because the interface
    ''' needs that type.
    ''' </summary>
    Public ReadOnly Property Cursor() As Integer Implements ESRI.ArcGIS.SystemUI.ITool.Cursor
        Get
            Dim mCursor As System.Windows.Forms.Cursor = System.Windows.Forms.Cursors.Cross
            Try
                Cursor = CInt(mCursor.Handle.ToInt64)
            Catch ex As Exception

            End Try
        End Get
    End Property

    ''' <summary>
    ''' Unhooks editor events so that sketches finished with other tools are not treated as HEM
    ''' edits; OnClick hooks them again.
    ''' </summary>
    Public Function Deactivate() As Boolean Implements ESRI.ArcGIS.SystemUI.ITool.Deactivate
        EditorEvents = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Shows a HEM shortcut menu for most tasks but passes the call to the sketch tool's own menu
    ''' for the two area-sketching tasks. Returns True on both paths, so ArcMap shows no menu of its
    ''' own; an exception shows its message and leaves the result False.
    ''' </summary>
    Public Function OnContextMenu(ByVal x As Integer, ByVal y As Integer) As Boolean Implements ESRI.ArcGIS.SystemUI.ITool.OnContextMenu
        Dim pCmdBar As ICommandBar
        Dim pUid As UID
        Dim pUid2 As UID
        Dim pUidZoomSel As UID
        Dim pUidZoomIn As UID
        Dim pUidZoomOut As UID
        Dim pidPageLeft As UID
        Dim pidPageRight As UID
        Dim pidPageUp As UID
        Dim pidPageDown As UID
        Try

            If (mUCEditTask.cboEditTask.SelectedItem <> "Create Area Event - Partial Waterbody") And _
              (mUCEditTask.cboEditTask.SelectedItem <> "Update Area Event") Then
                'Create a popup menu with application specific shortcut to clear event selection
                pCmdBar = Application.Document.CommandBars.Create("HEMShortcut", esriCmdBarType.esriCmdBarTypeShortcutMenu)

                pUid2 = New UID
                pUid2.Value = "DORDEZO.clsClearElements"
                pCmdBar.Add(pUid2)

                pUid = New UID
                pUid.Value = "esriEditor.AttributionCommand"
                pCmdBar.Add(pUid)


                pUidZoomSel = New UID
                pUidZoomSel.Value = "esriArcMapUI.ZoomToSelectedCommand"
                pCmdBar.Add(pUidZoomSel)
                pUidZoomIn = New UID
                pUidZoomIn.Value = "esriArcMapUI.ZoomInFixedCommand"
                pCmdBar.Add(pUidZoomIn)
                pUidZoomOut = New UID
                pUidZoomOut.Value = "esriArcMapUI.ZoomOutFixedCommand"
                pCmdBar.Add(pUidZoomOut)

                pidPageLeft = New UID
                pidPageLeft.Value = "esriArcMapUI.PageLeftCommand"
                pCmdBar.Add(pidPageLeft)
                pidPageRight = New UID
                pidPageRight.Value = "esriArcMapUI.PageRightCommand"
                pCmdBar.Add(pidPageRight)
                pidPageUp = New UID
                pidPageUp.Value = "esriArcMapUI.PageUpCommand"
                pCmdBar.Add(pidPageUp)
                pidPageDown = New UID
                pidPageDown.Value = "esriArcMapUI.PageDownCommand"
                pCmdBar.Add(pidPageDown)


                pCmdBar.Popup(0, 0)
                OnContextMenu = True
            Else
                m_pSketchTool.OnContextMenu(x, y)
            End If
            OnContextMenu = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' OnDblClick, OnKeyDown, OnKeyUp, OnMouseMove, OnMouseUp and Refresh always pass through
    ''' unchanged, so sketch editing keys and rubber-banding keep working even in tasks where
    ''' OnMouseDown does not pass clicks on.
    ''' </summary>
    Public Sub OnDblClick() Implements ESRI.ArcGIS.SystemUI.ITool.OnDblClick

        m_pSketchTool.OnDblClick()

    End Sub

    Public Sub OnKeyDown(ByVal keyCode As Integer, ByVal shift As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnKeyDown

        m_pSketchTool.OnKeyDown(keyCode, shift)

    End Sub

    Public Sub OnKeyUp(ByVal keyCode As Integer, ByVal shift As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnKeyUp

        m_pSketchTool.OnKeyUp(keyCode, shift)

    End Sub

    ''' <summary>
    ''' Handles left clicks only, at the location reported by the wrapped sketch tool. The shift
    ''' value is the modifier mask: 0 none, 1 Shift, 2 Ctrl, 3 Shift+Ctrl. The last argument to
    ''' CreateEvent is the mode this method picks: 0 for a point, 1 to start a line, 2 to extend it,
    ''' 3 for upstream and 4 for downstream.
    ''' </summary>
    Public Sub OnMouseDown(ByVal button As Integer, ByVal shift As Integer, ByVal x As Integer, ByVal y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseDown

        Dim pPointEvents As PointEvents
        Dim mPoint As IPoint
        Dim sEditObject As String
        Dim pCmdItm As ICommandItem

        Dim bStartPoint As Boolean
        Dim bWithinGeom As Boolean

        Dim dStartPtDist As Double
        Dim dEndPtDist As Double
        Dim sUpdPoint As String

        Dim pPolyline As IPolyline
        Dim pRouteGeom As IGeometry
        Dim pPointProxOp As IProximityOperator
        Dim pRelOp As IRelationalOperator

        Dim pNearPt As IGeometry
        Dim pNearPtSym As ISymbol

        Dim pMap As IMap
        Dim inputDist As INumberDialog
        Dim pDisplayPt As IGeometry
        Dim pDistance As Double

        Dim pScrDisp As IScreenDisplay
        Dim pActiveView As IActiveView
        Dim i As Long

        Dim iMsgBoxAnswer As Integer

        Try
            If button = 1 Then

                'Obtain the event generation object with respect to the current cursor position

                pPointEvents = New PointEvents
                ' The map point comes from the wrapped sketch tool instead of from the x and y
                ' screen values.
                mPoint = m_pTheSketchTool.Location

                sEditObject = mUCEditTask.cboEditTask.SelectedItem
                Select Case sEditObject
                    Case "Create Point Event"
                        pPointEvents.CreateEvent(mPoint.X, mPoint.Y, mUCEditTarget.cboEditTarget.SelectedItem, Application, 0, -1)

                    Case "Update Point Event"
                        pPointEvents.ModifyEvent(mPoint.X, mPoint.Y, Application, 0)

                        'Switch to the original task
                        If Not (mUCEditTask.cboEditTask.SelectedItem = "Create Area Event - Partial Waterbody") Then
                            pCmdItm = Application.Document.CommandBars.Find("HEM_Event_Select", False, False)
                            Application.CurrentTool = pCmdItm
                        End If

                    Case "Create Line Event"
                        'Handle the creation of point or line event source point for a line event
                        'A shift condition of 2 would be a change in propety even within the reach, but is not supported at this time
                        If (shift = 0) And (button = 1) Then 'Create a line event from scratch
                            pPointEvents.CreateEvent(mPoint.X, mPoint.Y, mUCEditTarget.cboEditTarget.SelectedItem, Application, 1, -1)
                        ElseIf shift = 1 And (button = 1) Then 'Append a point to the event endpoint
                            pPointEvents.CreateEvent(mPoint.X, mPoint.Y, mUCEditTarget.cboEditTarget.SelectedItem, Application, 2, -1)
                        End If
                        ' This is a separate If, not a branch of the one above, so Shift+Ctrl
                        ' first clears the selection graphics and then builds a whole-reach event.
                        If shift = 3 And button = 1 Then 'Add an event the length of the whole reach downstream
                            'Clear the selected event
                            ClearElements()
                            pPointEvents.CreateWholeReachLineEvent(mPoint.X, mPoint.Y, mUCEditTarget.cboEditTarget.SelectedItem, Application)
                        End If

                    Case "Update Line Event"
                        'Extend either end of a selected line event or trim the selected end of the line event to a new position
                        'along this same reach
                        If shift = 0 And button = 1 Then 'Attempt to extend the endpoint of the selected event if the query point is closer to the stream 
                            'endpoint than the current selected line
                            pPointEvents.ModifyEvent(mPoint.X, mPoint.Y, Application, 1)
                        ElseIf shift = 1 And button = 1 Then 'Change the selection to the start point of a line event
                            pPointEvents.ModifyEvent(mPoint.X, mPoint.Y, Application, 2)

                            'Return to original selection tool
                            If m_CandidateEvtSelect.SuccessfulEdit Then
                                pCmdItm = Application.Document.CommandBars.Find("HEM_Event_Select", False, False)
                                Application.CurrentTool = pCmdItm
                            End If
                        ElseIf shift = 3 And button = 1 Then 'Add an event the length of the whole reach downstream from a selected route event
                            'Clear the selected event
                            ClearElements()
                            Call pPointEvents.CreateWholeReachLineEvent(mPoint.X, mPoint.Y, mUCEditTarget.cboEditTarget.SelectedItem, Application)
                            'Return to original selection tool
                            If m_CandidateEvtSelect.SuccessfulEdit Then
                                pCmdItm = Application.Document.CommandBars.Find("HEM_Event_Select", False, False)
                                Application.CurrentTool = pCmdItm
                            End If
                        ElseIf shift = 2 And button = 1 Then
                            'Reestablish the start and end points
                            'Forcing the selected event to be the larger of the start and end points 
                            'Following line added 9/18/2012 as a workaround for an ArcObjects that removes measures from GetSubCurve
                            'Note that shape is already going to be projected

                            pRouteGeom = m_CandidateEvtSelect.Feature.Shape
                            pPolyline = pRouteGeom
                            Dim pRouteStartPoint As IPoint = pPolyline.FromPoint
                            Dim pRouteEndPoint As IPoint = pPolyline.ToPoint


                            ' These defaults mean that, if the click is on the line or a geometry
                            ' call fails, sUpdPoint stays empty and the endpoint dialog below is
                            ' shown with "start" pre-selected.
                            bStartPoint = True
                            bWithinGeom = False
                            dEndPtDist = -1
                            dStartPtDist = -1
                            sUpdPoint = ""
                            Try
                                pRelOp = mPoint
                                Try
                                    bWithinGeom = pRelOp.Within(pPolyline)
                                Catch ex As Exception
                                    'Ignore the result
                                End Try
                                ' Worked example: a click 40 units from the start and 25 from the
                                ' end gives 25 < 40, so "end" is chosen and the route's end point
                                ' is flashed.
                                If bWithinGeom = False Then
                                    pPointProxOp = mPoint
                                    dStartPtDist = pPointProxOp.ReturnDistance(pRouteStartPoint)
                                    dEndPtDist = pPointProxOp.ReturnDistance(pRouteEndPoint)
                                    ' The end point is chosen only when the click is strictly
                                    ' nearer the end. A tie falls to "start".
                                    If (dEndPtDist < dStartPtDist) Then
                                        bStartPoint = False
                                        sUpdPoint = "end"
                                        pNearPt = pRouteEndPoint
                                    Else
                                        sUpdPoint = "start"
                                        pNearPt = pRouteStartPoint
                                    End If
                                    'Handle vertex shift condtions of an exact match in start or end points
                                End If
                            Catch ex As Exception
                                'Ignore these errros
                            End Try
                            ' pNearPt is set only on the distance path, so a click on the line
                            ' gets no flash.
                            If Not pNearPt Is Nothing Then
                                'Provide the point graphical feedback 
                                pNearPtSym = MakeMarkerSym(6)
                                ' With a NOT-XOR pen each draw inverts the pixels under the
                                ' marker, so the three draws 100 ms apart flicker it; the Refresh
                                ' afterwards repaints the view.
                                pNearPtSym.ROP2 = ESRI.ArcGIS.Display.esriRasterOpCode.esriROPNotXOrPen
                                pActiveView = GetAV()
                                pMap = pActiveView

                                'Added 9/18/2012 to handle clone set to true by default as of 10.1
                                'Note that Shape is already projected

                                pDisplayPt = Clone(pNearPt)
                                pDisplayPt.Project(pMap.SpatialReference)

                                For i = 1 To 3
                                    Call System.Threading.Thread.Sleep(100)
                                    pScrDisp = GetAV.ScreenDisplay
                                    pScrDisp.StartDrawing(pScrDisp.hDC, esriScreenCache.esriNoScreenCache)
                                    pScrDisp.SetSymbol(pNearPtSym)

                                    pScrDisp.DrawPoint(pDisplayPt)
                                    pScrDisp.FinishDrawing()
                                    pScrDisp = Nothing
                                Next i
                                pActiveView.Refresh()
                            End If
                            ' The dialog lets the user pick or reverse the end to move, starting
                            ' from bStartPoint. Its UpdatePoint must return exactly "start" or
                            ' "end"; any other value changes nothing.
                            If sUpdPoint.Trim = "" Or bWithinGeom = True Then
                                'Offer the reverse as an option
                                Dim NewTermini As New frmUpdateSelectEndpoint(pRouteStartPoint, pRouteEndPoint)
                                NewTermini.DefaultStartEndPoint = bStartPoint
                                NewTermini.ShowDialog()
                                sUpdPoint = NewTermini.UpdatePoint
                                NewTermini.Close()
                                NewTermini.Dispose()
                            End If
                            ' ModifyEvent mode 1 sets the first endpoint and mode 2 the second.
                            ' "start" sends the click, then the route end; "end" sends the route
                            ' start, then the click. The untouched end keeps its old position.
                            Select Case sUpdPoint
                                Case "start"
                                    pPointEvents.ModifyEvent(mPoint.X, mPoint.Y, Application, 1)
                                    pPointEvents.ModifyEvent(pRouteEndPoint.X, pRouteEndPoint.Y, Application, 2)
                                Case "end"
                                    pPointEvents.ModifyEvent(pRouteStartPoint.X, pRouteStartPoint.Y, Application, 1)
                                    pPointEvents.ModifyEvent(mPoint.X, mPoint.Y, Application, 2)

                                Case Else
                            End Select
                            pRelOp = Nothing
                            pPointProxOp = Nothing
                            pNearPtSym = Nothing
                            pMap = Nothing
                            pNearPt = Nothing
                            pDisplayPt = Nothing
                            pActiveView = Nothing
                            pRouteEndPoint = Nothing
                            pRouteStartPoint = Nothing

                            pPolyline = Nothing
                            pRouteGeom = Nothing

                        End If



                    ' VB Select Case does not fall through, so this empty case and the empty Copy,
                    ' Delete and Merge cases below take no action on click.
                    Case "Create Area Event - Entire Waterbody"
                    Case "Create Area Event - Partial Waterbody"

                        ' Area tasks pass the click to the wrapped sketch tool to build a polygon;
                        ' the result is handled in EditorEvents_OnSketchFinished.
                        m_pSketchTool.OnMouseDown(button, shift, x, y)
                    Case "Update Area Event"
                        m_pSketchTool.OnMouseDown(button, shift, x, y)

                    Case "Create Multiple Events Upstream"
                        pPointEvents.CreateEvent(mPoint.X, mPoint.Y, mUCEditTarget.cboEditTarget.SelectedItem, Application, 3, -1)

                    Case "Create Multiple Events Downstream"
                        pPointEvents.CreateEvent(mPoint.X, mPoint.Y, mUCEditTarget.cboEditTarget.SelectedItem, Application, 4, -1)

                    Case "Copy Event"
                    Case "Delete Event"
                    Case "Measure Linear Distance"

                        If (shift = 0) And (button = 1) Then 'Initialize the measurement of distance

                            'Not a query - but the first measure from the mpoint
                            MeasureStartX = mPoint.X
                            MeasureStartY = mPoint.Y
                            pPointEvents.MeasureEvent(mPoint.X, mPoint.Y, mUCEditTarget.cboEditTarget.SelectedItem, Application, 1)
                        ElseIf shift = 1 And (button = 1) Then 'Perform the measurement of linear distance 
                            pPointEvents.MeasureEvent(mPoint.X, mPoint.Y, mUCEditTarget.cboEditTarget.SelectedItem, Application, 2)
                            iMsgBoxAnswer = MsgBox("Convert results to a line event?", vbYesNo, "HEM: Create Event?")
                            If iMsgBoxAnswer = vbYes Then
                                Dim dX1 As Double = MeasureStartX
                                Dim dY1 As Double = MeasureStartY
                                Dim dX3 As Double = mPoint.X
                                Dim dY3 As Double = mPoint.Y
                                ' The stored start creates the line (mode 1) and the current click
                                ' extends it (mode 2), the same order as a plain click followed by
                                ' a Shift+click in Create Line Event.
                                pPointEvents.CreateEvent(dX1, dY1, mUCEditTarget.cboEditTarget.SelectedItem, Application, 1, -1)
                                pPointEvents.CreateEvent(dX3, dY3, mUCEditTarget.cboEditTarget.SelectedItem, Application, 2, -1)
                            End If
                        End If

                    Case "Go X Distance"
                        inputDist = New NumberDialog
                        If (shift = 0) And (button = 1) Then 'Initialize the measurement of distance 
                            ClearElements()

                            ' pDistance has not been given a value on this path, so the first
                            ' GoXDistance call gets 0 and serves only as the starting click.
                            pPointEvents.GoXDistance(mPoint.X, mPoint.Y, Application, 1, pDistance)
                        ElseIf shift = 1 And (button = 1) Then 'Perform the measurement of linear distance 
                            If inputDist.DoModal("Enter Distance from Point", 0, 12, 0) Then
                                pDistance = inputDist.Value
                                ' A negative entry is made positive, so -250 and 250 give the same
                                ' result; cancelling the dialog skips the move.
                                pDistance = System.Math.Abs(pDistance)
                                pPointEvents.GoXDistance(mPoint.X, mPoint.Y, Application, 2, pDistance)
                            End If

                        End If

                    Case "Merge Events"
                    Case "Split Event"

                        ' Polygon events are split by sketching a line through the wrapped tool,
                        ' finished in OnSketchFinished; line events are split directly at the
                        ' clicked point.
                        If m_CandidateEvtSelect Is Nothing Then
                            MsgBox("No event selected to split.", MsgBoxStyle.Information, "HEM: Split Event")
                            Exit Sub
                        ElseIf CurrTargetShapeType = esriGeometryType.esriGeometryPolygon Then
                            m_pSketchTool.OnMouseDown(button, shift, x, y)
                        ElseIf CurrTargetShapeType = esriGeometryType.esriGeometryPolyline Then
                            pPointEvents.SplitEvent(mPoint.X, mPoint.Y, Application, 0)
                        End If
                        Exit Sub

                End Select
            End If


        Catch COMex As COMException

            ' COM errors are caught first so their message is shown under a separate title from
            ' other errors.
            Call showErrorMessage(True, COMex, "COM Error.")

        Catch ex As Exception

            Call showErrorMessage(True, ex, "HEM Error")

        Finally

        End Try
    End Sub

    Public Sub OnMouseMove(ByVal button As Integer, ByVal shift As Integer, ByVal x As Integer, ByVal y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseMove

        m_pSketchTool.OnMouseMove(button, shift, x, y)

    End Sub

    Public Sub OnMouseUp(ByVal button As Integer, ByVal shift As Integer, ByVal x As Integer, ByVal y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseUp

        m_pSketchTool.OnMouseUp(button, shift, x, y)

    End Sub

    Public Sub Refresh(ByVal hdc As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.Refresh

        m_pSketchTool.Refresh(hdc)

    End Sub

    ''' <summary>
    ''' The caller's allowUndo flag is not passed on; the wrapped tool always gets True.
    ''' </summary>
    Public Sub AddPoint(ByVal point As ESRI.ArcGIS.Geometry.IPoint, ByVal Clone As Boolean, ByVal allowUndo As Boolean) Implements ESRI.ArcGIS.Editor.ISketchTool.AddPoint

        m_pTheSketchTool.AddPoint(point, Clone, True)

    End Sub

    ''' <summary>
    ''' This and the remaining ISketchTool members read and write the wrapped tool's state, so
    ''' constraints set through this class apply to the same sketch.
    ''' </summary>
    ReadOnly Property Anchor() As ESRI.ArcGIS.Geometry.IPoint Implements ESRI.ArcGIS.Editor.ISketchTool.Anchor
        Get
            Return m_pTheSketchTool.Anchor
        End Get
    End Property

    Public Property AngleConstraint() As Double Implements ESRI.ArcGIS.Editor.ISketchTool.AngleConstraint
        Get
            Return m_pTheSketchTool.AngleConstraint
        End Get
        Set(ByVal Value As Double)
            m_pTheSketchTool.AngleConstraint = Value
        End Set
    End Property

    Public Property Constraint() As ESRI.ArcGIS.Editor.esriSketchConstraint Implements ESRI.ArcGIS.Editor.ISketchTool.Constraint
        Get
            Return m_pTheSketchTool.Constraint
        End Get
        Set(ByVal Value As ESRI.ArcGIS.Editor.esriSketchConstraint)
            m_pTheSketchTool.Constraint = Value
        End Set
    End Property

    Public Property DistanceConstraint() As Double Implements ESRI.ArcGIS.Editor.ISketchTool.DistanceConstraint
        Get
            Return m_pTheSketchTool.DistanceConstraint
        End Get
        Set(ByVal Value As Double)
            m_pTheSketchTool.DistanceConstraint = Value
        End Set
    End Property

    Public Property IsStreaming() As Boolean Implements ESRI.ArcGIS.Editor.ISketchTool.IsStreaming
        Get
            Return m_pTheSketchTool.IsStreaming
        End Get
        Set(ByVal Value As Boolean)
            m_pTheSketchTool.IsStreaming = Value
        End Set
    End Property

    ReadOnly Property Location() As ESRI.ArcGIS.Geometry.IPoint Implements ESRI.ArcGIS.Editor.ISketchTool.Location
        Get
            Return m_pTheSketchTool.Location
        End Get
    End Property

#End Region
    ''' <summary>
    ''' Snaps pInPoint to the nearest point on the polyline, without extending the ends, and returns
    ''' that point's M value. The True argument makes the distance along the curve a ratio from 0 to
    ''' 1, but only the M is used.
    ''' </summary>
    Private Function GetMeasureAtPoint(ByVal pPolyline As IPolyline, ByVal pInPoint As IPoint) As Double

        Dim dOutMeas As Double
        Dim dDistOutDist As Double
        Dim dDistOutFromStart As Double
        Dim bRightSite As Boolean
        Dim pM1Point As IPoint

        Try
            pM1Point = New PointClass
            pPolyline.QueryPointAndDistance(esriSegmentExtension.esriNoExtension, pInPoint, _
                True, pM1Point, dDistOutFromStart, dDistOutDist, bRightSite)

            dOutMeas = pM1Point.M
            GetMeasureAtPoint = dOutMeas

        Catch COMex As COMException

            ' After an error is reported, the function returns the Double default of 0, which a
            ' caller cannot tell apart from a real measure of 0.
            Call showErrorMessage(True, COMex, "COM Error.")

        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
        Finally

        End Try


    End Function

End Class
