' Provides an ArcMap editing tool that wraps the Editor's built-in sketch tool and sends map
' clicks to event-editing routines, chosen by the task selected in a shared task combo box.
' OnCreate finds the Editor extension and the stock sketch command, and most ITool and ISketchTool
' members simply forward to that stock tool. OnMouseDown reads the sketch location and, by task
' and modifier keys, either calls PointEvents methods itself or passes the click to the stock tool
' so a polygon can be sketched. OnClick subscribes to Editor events and Deactivate drops them, so
' OnSketchFinished handles finished sketches only while this tool is active.
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcCatalog
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Display


''' <summary>
''' The class is exposed to COM with fixed class, interface and event GUIDs so ArcMap can create it
''' by CLSID; the first GUID is repeated in the Guid attribute and must stay equal to it.
''' </summary>
<ComClass("94C0B28F-BE53-44B8-BC2C-031993CF8031", "EFF33F9E-5050-455E-97C1-F6B87E06B729", "9292472F-C184-46B4-8002-132BEA869B90")> _
<Guid("94C0B28F-BE53-44B8-BC2C-031993CF8031")> _
Public Class clsToolHEMSketcher
    Implements ESRI.ArcGIS.SystemUI.ICommand
    Implements ESRI.ArcGIS.SystemUI.ITool
    Implements ESRI.ArcGIS.Editor.ISketchTool
    Implements ESRI.ArcGIS.esriSystem.IExtension

    ''' <summary>
    ''' Keeps the managed bitmap alive for as long as the GDI handle made from it is handed to
    ''' ArcMap through the Bitmap property.
    ''' </summary>
    Dim m_bitmap As System.Drawing.Bitmap
    Dim m_hbitmap As IntPtr
    ''' <summary>
    ''' These three fields all hold the same stock Editor sketch object, seen through ICommand,
    ''' ITool and ISketchTool, so calls can be forwarded through whichever interface a member needs.
    ''' </summary>
    Dim m_pSketchCommand As ESRI.ArcGIS.SystemUI.ICommand
    Dim m_pSketchTool As ESRI.ArcGIS.SystemUI.ITool
    Dim m_pTheSketchTool As ESRI.ArcGIS.Editor.ISketchTool
    ''' <summary>
    ''' Set in OnCreate by casting the Editor extension object to IEditSketch3.
    ''' </summary>
    Dim m_pEditSketch As ESRI.ArcGIS.Editor.IEditSketch3
    Dim m_pEditor As ESRI.ArcGIS.Editor.IEditor2
    ''' <summary>
    ''' Filled in OnClick from the map's table of contents; OnClick compares its shape field's
    ''' spatial reference with the map's.
    ''' </summary>
    Dim m_pRouteFC As ESRI.ArcGIS.Geodatabase.IFeatureClass
    ''' <summary>
    ''' Declared WithEvents so that assigning the Editor here connects OnSketchFinished and setting
    ''' it to Nothing disconnects it; OnClick and Deactivate toggle it this way.
    ''' </summary>
    Dim WithEvents EditorEvents As ESRI.ArcGIS.Editor.Editor

#Region "COM Registration"
    ''' <summary>
    ''' Runs during COM registration and adds this class to the Editor extensions component
    ''' category, which is how the Editor finds it at startup.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        EditorExtensions.Register(regKey)
    End Sub

    ''' <summary>
    ''' Mirror of Reg, removing the class from the Editor extensions category when the assembly is
    ''' unregistered.
    ''' </summary>
    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        EditorExtensions.Unregister(regKey)
    End Sub
#End Region

    Public Sub New()
        MyBase.New()

        Try
            ' Loads the toolbar image from a resource embedded in this assembly; if the stream is
            ' missing the Bitmap constructor throws and the empty Catch leaves m_hbitmap at zero.
            m_bitmap = New System.Drawing.Bitmap(GetType(DORDEZO.clsToolHEMSketcher).Assembly.GetManifestResourceStream("DORDEZO.imgHEMSketch.bmp"))

            If Not m_bitmap Is Nothing Then
                'Handle transparency
                m_bitmap.MakeTransparent(m_bitmap.GetPixel(0, 0))
                ' GetHbitmap creates a separate GDI bitmap, and this handle is what ArcMap
                ' receives through the Bitmap property.
                m_hbitmap = m_bitmap.GetHbitmap()
            End If
        Catch
        End Try

    End Sub

    '***********************************************************************************
    ' Overwritten ICommand Methods
    '***********************************************************************************

#Region "ICommand Methods"
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
            ' Returns zero when the constructor could not load the image, which leaves the tool
            ' without an icon.
            Return m_hbitmap.ToInt32
        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "HEM Event Sketch Tool"
        End Get
    End Property

    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Return "HEM"
        End Get
    End Property

    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Evaluated by ArcMap whenever it refreshes the toolbar, so it has to be cheap and must not
    ''' throw.
    ''' </summary>
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' Stays False, so any exception caught below leaves the tool disabled.
            Dim blReturn As Boolean
            Try
                ' UCase makes the comparisons below independent of how the combo box items are
                ' capitalised; SelectedItem is an Object, so a missing combo box or selection
                ' raises an error and lands in a Catch.
                Dim strTool As String = UCase(mdlShared.mUCEditTask.cboEditTask.SelectedItem)
                ' The tool can only be used inside an edit session, and this check runs before any
                ' task rule.
                If m_pEditor.EditState = esriEditState.esriStateNotEditing Then Return False

                ' These tasks never take clicks or sketches from this tool, so it stays disabled
                ' for them.
                If strTool = "COPY EVENT" Or strTool = "DELETE EVENT" _
                        Or strTool = "CREATE AREA EVENT - ENTIRE WATERBODY" Or strTool = "MERGE EVENTS" Then
                    Return False
                End If

                ' These tasks act on an event that must already be selected; for example, task
                ' "SPLIT EVENT" with SelEventComplete False disables the tool, while "CREATE POINT
                ' EVENT" is enabled regardless of that flag.
                If (strTool = "CREATE AREA EVENT - PARTIAL WATERBODY" Or strTool = "UPDATE AREA EVENT" _
                        Or strTool = "SPLIT EVENT" Or strTool = "UPDATE POINT EVENT" _
                        Or strTool = "UPDATE LINE EVENT") And mdlShared.SelEventComplete = False Then

                    Return False

                Else
                    Return True
                End If
            Catch COMEx As System.Runtime.InteropServices.COMException
                'unable to cast object of type A to B -- no event selected in script tool
            Catch ex As Exception
            Finally

            End Try

            Return blReturn
        End Get
    End Property

    Public ReadOnly Property HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
            ' Exit Property returns the default value, 0, so no help topic is linked.
            Exit Property
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
            ' Returns Nothing, so no help file is linked.
            Exit Property
        End Get
    End Property

    Public ReadOnly Property Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            Return "HEM Event Sketch Tool"
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Return "HEM_Event_Sketch_Tool"
        End Get
    End Property

    ''' <summary>
    ''' Runs when the user picks the tool; the checks here must pass before the editor events are
    ''' connected at the end.
    ''' </summary>
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pField As ESRI.ArcGIS.Geodatabase.IField
        Dim lngIdx As Long

        ' Finds the route feature class by name through the application's table of contents; if it
        ' cannot be found, the FindField call below throws and the error is shown.
        m_pRouteFC = GetFCFromTOC("ROUTE", "", Application)

        ' Unless the shared SyncQCIsOn flag is set, the edit workspace must hold the metadata ID
        ' table; if it does not, the method exits early and sketch-finished events are never
        ' connected.
        If Not SyncQCIsOn Then
            If GetMetadataIDTable(mdlShared.EditWorkspace) Is Nothing Then Exit Sub
        End If

        Try
            pMxDoc = Application.Document
            lngIdx = m_pRouteFC.FindField(m_pRouteFC.ShapeFieldName)
            pField = m_pRouteFC.Fields.Field(lngIdx)
            ' The two spatial references are compared only by their factory codes, and a mismatch
            ' only warns the user: the tool still activates and events are still connected.
            If pField.GeometryDef.SpatialReference.FactoryCode <> pMxDoc.FocusMap.SpatialReference.FactoryCode Then
                MsgBox("The spatial reference for the map frame does not match the stream network dataset. " & vbCrLf & "You will be unable to correctly create events.", vbExclamation + vbOKOnly, "HEM Error")
            End If

            ' Connects the WithEvents field, so from now on OnSketchFinished runs for each sketch
            ' the Editor completes.
            EditorEvents = m_pEditor


        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

    ''' <summary>
    ''' Called once when ArcMap creates the tool; it sets up the stock sketch tool that nearly every
    ''' other member forwards to.
    ''' </summary>
    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        If Not hook Is Nothing Then
            ' Application is only set when the hook is an ArcMap application; for any other hook
            ' it keeps its earlier value, and the calls below use it.
            If TypeOf hook Is ESRI.ArcGIS.ArcMapUI.IMxApplication Then
                Application = hook
            End If

            Dim UID As New ESRI.ArcGIS.esriSystem.UID
            UID.Value = "{F8842F20-BB23-11D0-802B-0000F8037368}"
            ' Looks up the Editor extension by its CLSID; it is cast to IEditor2 here and to
            ' IEditSketch3 further down.
            m_pEditor = Application.FindExtensionByCLSID(UID)

            UID.Value = "{B479F48A-199D-11D1-9646-0000F8037368}" 'This is the UID for the Sketch tool associated with the Editor
            Dim pCmdItem As ESRI.ArcGIS.Framework.ICommandItem
            ' Finds the Editor's own sketch tool on the command bars by the UID set just above.
            pCmdItem = Application.Document.CommandBars.Find(UID)
            m_pSketchCommand = pCmdItem.Command
            m_pSketchCommand.OnCreate(hook)  'This sketch tool is not a command of the Editor so we must call the OnCreate Method

            ' Each assignment is a COM interface cast of the same object; they are done once so
            ' later forwarding calls need no further casts.
            m_pSketchTool = m_pSketchCommand

            m_pTheSketchTool = m_pSketchTool

            m_pEditSketch = m_pEditor

        End If
    End Sub

    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            Return "HEM Event Sketch Tool"
        End Get
    End Property

#End Region

    '*************************************************************************************
    ' Overwritten IExtension Methods
    '*************************************************************************************

#Region "IExtension Methods"
    ''' <summary>
    ''' IExtension also has a member called Name, so this one is given a different .NET name to
    ''' avoid clashing with ICommand.Name.
    ''' </summary>
    Public ReadOnly Property Name2() As String Implements ESRI.ArcGIS.esriSystem.IExtension.Name
        Get
            Return "HEM_Sketch_EditEveents"
        End Get
    End Property

    Public Sub Startup(ByRef initializationData As Object) Implements ESRI.ArcGIS.esriSystem.IExtension.Startup

    End Sub

    ''' <summary>
    ''' Releases the Editor reference and disconnects its events when the extension shuts down.
    ''' </summary>
    Public Sub Shutdown() Implements ESRI.ArcGIS.esriSystem.IExtension.Shutdown
        Try
            m_pEditor = Nothing
            Me.EditorEvents = Nothing

        Catch ex As Exception

        End Try
    End Sub

#End Region

    '*************************************************************************************
    ' Editor Events
    '*************************************************************************************

#Region "Editor Events"

    ''' <summary>
    ''' Fires only while EditorEvents is connected, that is, between OnClick and Deactivate, and
    ''' handles only the three task names in the Select Case; every other task ignores finished
    ''' sketches.
    ''' </summary>
    Private Sub EditorEvents_OnSketchFinished() Handles EditorEvents.OnSketchFinished
        '***************************************************************************
        ' AFTER A SKETCH IS CREATED
        '***************************************************************************
        Dim strTask As String
        Dim pCmdItem As ESRI.ArcGIS.Framework.ICommandItem

        Try
            '*****************************************************************
            '  Determine edit task
            '*****************************************************************
            strTask = mdlShared.mUCEditTask.cboEditTask.SelectedItem

            '***************************************************************************
            ' PROCESS SKETCHES
            '***************************************************************************

            Select Case strTask
                ' The task text is matched exactly, with capitals as shown, unlike the UCase
                ' comparison in Enabled.
                Case "Create Area Event - Partial Waterbody"
                    pCmdItem = Application.Document.CommandBars.Find("HEM_Event_Select")
                    ' Switches to the event-selection tool before the new area is processed, so
                    ' the next click selects instead of starting another sketch.
                    Application.CurrentTool = pCmdItem
                    ' NewHEMFeat is shared state; it is passed on together with the Editor.
                    ProcessNewAreaEvent(NewHEMFeat, m_pEditor)
                    ' Lets pending window messages, such as those from the tool change and redraw,
                    ' be handled before the handler returns.
                    System.Windows.Forms.Application.DoEvents()
                Case "Update Area Event"
                    ProcessNewAreaEvent(NewHEMFeat, m_pEditor)
                Case "Split Event"
                    ' Polygon targets are the only ones split by sketching; line events are split
                    ' by a single click in OnMouseDown.
                    If CurrTargetShapeType = esriGeometryType.esriGeometryPolygon Then
                        If AcceptAreaSplit(m_pEditor) = False Then
                            ' When the user turns the split down, the Editor's last operation is
                            ' undone so the data goes back to how it was before the sketch, and
                            ' the drawn elements are cleared.
                            m_pEditor.UndoOperation()
                            ClearElements()
                        Else
                            ' An accepted split updates the split area events, and then the drawn
                            ' elements are cleared the same way.
                            UpdateSplitAreaEvents(m_pEditor)
                            ClearElements()
                        End If
                    End If
            End Select

        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally

        End Try
    End Sub

#End Region

    '*************************************************************************************
    ' Overwritten ISketchTool Methods
    '*************************************************************************************

#Region "ISketchTool Methods"
    ''' <summary>
    ''' Shows the standard crosshair cursor whenever this tool is active.
    ''' </summary>
    Public ReadOnly Property Cursor() As Integer Implements ESRI.ArcGIS.SystemUI.ITool.Cursor
        Get
            Dim System_WinForms_Cursor As System.Windows.Forms.Cursor = System.Windows.Forms.Cursors.Cross
            Try
                Return System_WinForms_Cursor.Handle.ToInt64
            Catch
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Disconnects the editor events when another tool takes over, so finished sketches are not
    ''' processed until OnClick runs again.
    ''' </summary>
    Public Function Deactivate() As Boolean Implements ESRI.ArcGIS.SystemUI.ITool.Deactivate
        Me.EditorEvents = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Returns True when the menu is handled here; if an exception is shown it returns the default
    ''' False.
    ''' </summary>
    Public Function OnContextMenu(ByVal x As Integer, ByVal y As Integer) As Boolean Implements ESRI.ArcGIS.SystemUI.ITool.OnContextMenu
        'IMPLEMENT THE SKETCH TOOL'S CONTEXT MENU AS EXTENDED WITH ZOOM, PAN,  ETC
        Try
            ' For every task except the two area sketch tasks, a fixed shortcut menu is built and
            ' shown; the area tasks use the stock sketch tool's own context menu instead, with its
            ' vertex editing commands.
            If mUCEditTask.cboEditTask.SelectedItem <> "Create Area Event - Partial Waterbody" And _
             mUCEditTask.cboEditTask.SelectedItem <> "Update Area Event" Then
                Dim pBar As ESRI.ArcGIS.Framework.ICommandBar
                Dim pUID As ESRI.ArcGIS.esriSystem.UID
                ' Creates a new shortcut bar named HEMShortcut each time the menu is opened, and
                ' then fills it with commands by ProgID.
                pBar = Application.Document.CommandBars.Create("HEMShortcut", esriCmdBarType.esriCmdBarTypeShortcutMenu)
                'Need menu to have a command because the bar will not popup unless one ic checked.
                pUID = New ESRI.ArcGIS.esriSystem.UID
                pUID.Value = "DORDEZO.clsClearElements"
                pBar.Add(pUID)
                pUID = New ESRI.ArcGIS.esriSystem.UID
                pUID.Value = "esriEditor.AttributionCommand"
                pBar.Add(pUID)
                pUID = New ESRI.ArcGIS.esriSystem.UID
                pUID.Value = "esriArcMapUI.ZoomToSelectedCommand"
                pBar.Add(pUID)
                pUID = New ESRI.ArcGIS.esriSystem.UID
                pUID.Value = "esriArcMapUI.ZoomInFixedCommand"
                pBar.Add(pUID)
                pUID = New ESRI.ArcGIS.esriSystem.UID
                pUID.Value = "esriArcMapUI.ZoomOutFixedCommand"
                pBar.Add(pUID)
                pUID = New ESRI.ArcGIS.esriSystem.UID
                pUID.Value = "esriArcMapUI.PageLeftCommand"
                pBar.Add(pUID)
                pUID = New ESRI.ArcGIS.esriSystem.UID
                pUID.Value = "esriArcMapUI.PageRightCommand"
                pBar.Add(pUID)
                pUID = New ESRI.ArcGIS.esriSystem.UID
                pUID.Value = "esriArcMapUI.PageUpCommand"
                pBar.Add(pUID)
                pUID = New ESRI.ArcGIS.esriSystem.UID
                pUID.Value = "esriArcMapUI.PageDownCommand"
                pBar.Add(pUID)
                ' The menu is shown at screen position (0, 0); the click coordinates x and y are
                ' not used on this branch.
                pBar.Popup(0, 0)
                Return True
            Else
                ' Whatever the stock tool returns is ignored; True is returned after it.
                m_pSketchTool.OnContextMenu(x, y)
            End If
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, , Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Double-click, key and mouse-move events all go to the stock sketch tool so sketch finishing
    ''' and keyboard shortcuts keep working while this tool is active.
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
    ''' Only left clicks (button 1) do anything; the shift argument is the ArcObjects key mask (1 =
    ''' Shift, 2 = Ctrl, 3 = Shift+Ctrl), and each task responds only to the combinations it tests.
    ''' </summary>
    Public Sub OnMouseDown(ByVal button As Integer, ByVal shift As Integer, ByVal x As Integer, ByVal y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseDown
        Try
            Dim pPointEvents As PointEvents
            Dim pPoint As IPoint
            Dim strTask As String
            Dim pCmdItem As ESRI.ArcGIS.Framework.ICommandItem
            If button = 1 Then
                ' A new PointEvents is made for every click, so nothing is carried between clicks
                ' in it; state between clicks is kept in shared fields.
                pPointEvents = New PointEvents
                'Get the sketch location
                pPoint = m_pTheSketchTool.Location

                '**************** Get current task
                strTask = mdlShared.mUCEditTask.cboEditTask.SelectedItem

                Select Case strTask
                    Case "Create Point Event"
                        ' The chosen edit target from the shared target combo box is passed with
                        ' every create call.
                        pPointEvents.CreateEvent(pPoint.X, pPoint.Y, mdlShared.mUCEditTarget.cboEditTarget.SelectedItem, Application, 0, -1)
                    Case "Update Point Event"
                        pPointEvents.ModifyEvent(pPoint.X, pPoint.Y, Application, 0)
                        ' The task was just read as "Update Point Event", so this test is always
                        ' true here and the tool always switches to event selection after the
                        ' modify call.
                        If Not mdlShared.mUCEditTask.cboEditTask.SelectedItem = "Create Area Event - Partial Waterbody" Then
                            pCmdItem = Application.Document.CommandBars.Find("HEM_Event_Select")
                            Application.CurrentTool = pCmdItem
                        End If
                    Case "Create Line Event"
                        ' Plain click and Shift-click call the same creation routine with
                        ' different mode values (1 and 2), so one line event is built by two
                        ' clicks.
                        If shift = 0 And button = 1 Then pPointEvents.CreateEvent(pPoint.X, pPoint.Y, mdlShared.mUCEditTarget.cboEditTarget.SelectedItem, Application, 1, -1)
                        If shift = 1 And button = 1 Then pPointEvents.CreateEvent(pPoint.X, pPoint.Y, mdlShared.mUCEditTarget.cboEditTarget.SelectedItem, Application, 2, -1)
                        ' Shift+Ctrl clears the drawn elements and creates a line event covering a
                        ' whole reach from a single click.
                        If shift = 3 And button = 1 Then
                            ClearElements()

                            pPointEvents.CreateWholeReachLineEvent(pPoint.X, pPoint.Y, mdlShared.mUCEditTarget.cboEditTarget.SelectedItem, Application)

                        End If
                    Case "Update Line Event"
                        Dim pCmdItem2 As ESRI.ArcGIS.Framework.ICommandItem
                        If shift = 0 And button = 1 Then pPointEvents.ModifyEvent(pPoint.X, pPoint.Y, Application, 1)
                        If shift = 1 And button = 1 Then
                            pPointEvents.ModifyEvent(pPoint.X, pPoint.Y, Application, 2)
                            ' Switches back to event selection only when the shared selected-event
                            ' object reports the edit as successful.
                            If m_CandidateEvtSelect.SuccessfulEdit = True Then
                                pCmdItem2 = Application.Document.CommandBars.Find("HEM_Event_Select")
                                Application.CurrentTool = pCmdItem2
                            End If
                        End If
                        If shift = 3 And button = 1 Then
                            ClearElements()
                            pPointEvents.CreateWholeReachLineEvent(pPoint.X, pPoint.Y, mdlShared.mUCEditTarget.cboEditTarget.SelectedItem, Application)
                            If m_CandidateEvtSelect.SuccessfulEdit = True Then
                                pCmdItem2 = Application.Document.CommandBars.Find("HEM_Event_Select")
                                Application.CurrentTool = pCmdItem2
                            End If
                        End If
                        ' Ctrl-click moves one end of the selected line event to the clicked
                        ' point. If the click lies on the line, the user is asked which end to
                        ' move; otherwise the nearer end is chosen and flashed on screen.
                        If shift = 2 And button = 1 Then
                            Dim bolDefaultStart As Boolean = True
                            Dim bolWithin As Boolean = False
                            Dim dblDistToStartPt As Double = -1
                            Dim dblDistToEndPt As Double = -1
                            Dim strWhichPoint As String = ""
                            Dim dblFindPoint As IPoint
                            Dim pGeom As IGeometry
                            Dim polyline As IPolyline
                            Dim fromPt As IPoint
                            Dim toPt As IPoint
                            Dim proximityOp As IProximityOperator
                            Dim relationalOp As IRelationalOperator
                            Dim av As IActiveView
                            Dim pdisplayPt As IGeometry
                            Dim pMap As IMap
                            Dim pMarkerSymbol As ISymbol
                            Dim pScreenDisp As IScreenDisplay
                            Dim i As Long
                            'store start and endpoints
                            pGeom = m_CandidateEvtSelect.Feature.Shape
                            polyline = pGeom
                            fromPt = polyline.FromPoint
                            toPt = polyline.ToPoint

                            'highlight selected endpoint
                            Try
                                relationalOp = pPoint
                                Try
                                    ' If Within fails, bolWithin stays False and the code goes on
                                    ' with the nearest-end choice.
                                    bolWithin = relationalOp.Within(polyline)
                                Catch exinner As Exception
                                    'just leave it false
                                End Try
                                If bolWithin = False Then 'only display if not within

                                    proximityOp = pPoint
                                    dblDistToStartPt = proximityOp.ReturnDistance(fromPt)
                                    dblDistToEndPt = proximityOp.ReturnDistance(toPt)

                                    'is close point to the end point
                                    If dblDistToEndPt < dblDistToStartPt Then
                                        bolDefaultStart = False
                                        dblFindPoint = toPt
                                        strWhichPoint = "end"
                                    Else 'default to start
                                        strWhichPoint = "start"
                                        dblFindPoint = fromPt
                                    End If
                                End If
                            Catch exouter As Exception

                            End Try

                            ' dblFindPoint stays Nothing when the click is on the line or the
                            ' distance step failed, and then no flash is drawn.
                            If Not dblFindPoint Is Nothing Then
                                pMarkerSymbol = mdlShared.MakeMarkerSym(6)
                                ' With the NotXOrPen raster operation, drawing the same marker
                                ' twice removes it again, so the three draws 100 ms apart make it
                                ' blink and the Refresh afterwards repaints the view.
                                pMarkerSymbol.ROP2 = esriRasterOpCode.esriROPNotXOrPen
                                av = mdlShared.GetAV
                                pMap = av
                                'project output
                                pdisplayPt = mdlShared.Clone(dblFindPoint)
                                pdisplayPt.Project(pMap.SpatialReference)

                                'display start
                                For i = 1 To 3
                                    Threading.Thread.Sleep(100)

                                    pScreenDisp = mdlShared.GetAV().ScreenDisplay
                                    pScreenDisp.StartDrawing(pScreenDisp.hDC, esriScreenCache.esriNoScreenCache)
                                    pScreenDisp.SetSymbol(pMarkerSymbol)
                                    pScreenDisp.DrawPoint(pdisplayPt)
                                    pScreenDisp.FinishDrawing()
                                    pScreenDisp = Nothing
                                Next i
                                av.Refresh()
                            End If


                            ' The dialog is also shown when no end was chosen above, with
                            ' bolDefaultStart suggesting the start end by default.
                            If strWhichPoint.Trim = "" Or bolWithin = True Then 'prompt for which
                                Dim updateFrm As New frmUpdateSelectEndpoint(fromPt, toPt)
                                updateFrm.DefaultStartEndPoint = bolDefaultStart
                                updateFrm.ShowDialog()
                                strWhichPoint = updateFrm.UpdatePoint
                                updateFrm.Close()
                                updateFrm.Dispose()

                            End If

                            ' Each choice keeps one existing end and puts the click in place of
                            ' the other: for "start" the click goes in as mode 1 and the old end
                            ' point as mode 2, and for "end" the old start goes in as mode 1 and
                            ' the click as mode 2. Any other dialog result changes nothing.
                            Select Case strWhichPoint
                                Case "start"
                                    pPointEvents.ModifyEvent(pPoint.X, pPoint.Y, Application, 1)
                                    pPointEvents.ModifyEvent(toPt.X, toPt.Y, Application, 2)
                                Case "end"
                                    pPointEvents.ModifyEvent(fromPt.X, fromPt.Y, Application, 1)
                                    pPointEvents.ModifyEvent(pPoint.X, pPoint.Y, Application, 2)
                            End Select

                            'clean up objects
                            relationalOp = Nothing
                            proximityOp = Nothing
                            pMarkerSymbol = Nothing
                            pMap = Nothing
                            dblFindPoint = Nothing
                            pdisplayPt = Nothing
                            av = Nothing
                            toPt = Nothing
                            fromPt = Nothing
                            polyline = Nothing
                            pGeom = Nothing
                        End If
                    ' These tasks do not use map clicks in this tool, so the click is dropped
                    ' without reaching the stock sketch tool.
                    Case "Create Area Event - Entire Waterbody"
                        Exit Sub
                    Case "Create Area Event - Partial Waterbody"
                        ' The area tasks pass the click to the stock sketch tool, which builds the
                        ' polygon sketch; OnSketchFinished then processes it.
                        m_pSketchTool.OnMouseDown(button, shift, x, y)
                        Exit Sub
                    Case "Update Area Event"
                        m_pSketchTool.OnMouseDown(button, shift, x, y)
                        Exit Sub
                    Case "Create Multiple Events Upstream"
                        ' Upstream and downstream creation call the same routine as point
                        ' creation, with mode values 3 and 4.
                        pPointEvents.CreateEvent(pPoint.X, pPoint.Y, mdlShared.mUCEditTarget.cboEditTarget.SelectedItem, Application, 3, -1)
                    Case "Create Multiple Events Downstream"
                        pPointEvents.CreateEvent(pPoint.X, pPoint.Y, mdlShared.mUCEditTarget.cboEditTarget.SelectedItem, Application, 4, -1)
                    Case "Copy Event"
                        Exit Sub
                    Case "Delete Event"
                        Exit Sub
                    Case "Measure Linear Distance"
                        ' A plain click saves the start point in the shared MeasureStartX and
                        ' MeasureStartY; a later Shift-click measures to its own point and relies
                        ' on these saved values.
                        If shift = 0 And button = 1 Then
                            MeasureStartX = pPoint.X
                            MeasureStartY = pPoint.Y
                            pPointEvents.MeasureEvent(pPoint.X, pPoint.Y, mdlShared.mUCEditTarget.cboEditTarget.SelectedItem, Application, 1)
                        End If
                        If shift = 1 And button = 1 Then
                            Dim intResult As Integer
                            Dim dblStartX As Double
                            Dim dblEndX As Double
                            Dim dblStartY As Double
                            Dim dblEndY As Double

                            pPointEvents.MeasureEvent(pPoint.X, pPoint.Y, mdlShared.mUCEditTarget.cboEditTarget.SelectedItem, Application, 2)

                            'Ask if user wants to convert to event
                            intResult = MsgBox("Convert results to a line event?", MsgBoxStyle.YesNo, "HEM: Create Event?")

                            ' On Yes, the measured span becomes a line event through the same two
                            ' calls as a plain click and a Shift-click under "Create Line Event":
                            ' the saved start with mode 1, then this click with mode 2.
                            If intResult = MsgBoxResult.Yes Then
                                dblStartX = MeasureStartX
                                dblStartY = MeasureStartY
                                dblEndX = pPoint.X
                                dblEndY = pPoint.Y
                                pPointEvents.CreateEvent(dblStartX, dblStartY, mdlShared.mUCEditTarget.cboEditTarget.SelectedItem, Application, 1, -1)
                                pPointEvents.CreateEvent(dblEndX, dblEndY, mdlShared.mUCEditTarget.cboEditTarget.SelectedItem, Application, 2, -1)
                            End If
                        End If
                    Case "Go X Distance"
                        Dim dblDist As Double
                        Dim frmNumDig As ESRI.ArcGIS.Framework.INumberDialog = New ESRI.ArcGIS.Framework.NumberDialogClass
                        Dim bolOk As Boolean

                        ' A plain click clears drawn elements and passes dblDist, still 0, as the
                        ' starting call of the routine.
                        If shift = 0 And button = 1 Then
                            mdlShared.ClearElements()
                            pPointEvents.GoXDistance(pPoint.X, pPoint.Y, Application, 1, dblDist)
                        End If
                        If shift = 1 And button = 1 Then
                            ' The number dialog's result decides whether anything happens;
                            ' cancelling leaves the event unchanged.
                            bolOk = frmNumDig.DoModal("Enter Distance from Point", 0, 12, 0)
                            If bolOk = True Then
                                dblDist = frmNumDig.Value
                                ' Only the size of the distance is used, so an entry of -25
                                ' becomes 25.
                                dblDist = Math.Abs(dblDist)
                                pPointEvents.GoXDistance(pPoint.X, pPoint.Y, Application, 2, dblDist)
                            End If
                        End If
                    Case "Merge Events"
                        Exit Sub
                    Case "Split Event"

                        ' Split needs an already selected event, and this is the only task that
                        ' checks for one before using it.
                        If m_CandidateEvtSelect Is Nothing Then
                            MsgBox("No event selected to split.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "HEM: Split Event")
                            Exit Sub
                        End If
                        ' Polygon events are split with a sketch that goes to the stock tool and
                        ' is processed in OnSketchFinished; polyline events split at the clicked
                        ' point right away.
                        If CurrTargetShapeType = esriGeometryType.esriGeometryPolygon Then
                            m_pSketchTool.OnMouseDown(button, shift, x, y)
                            Exit Sub
                        ElseIf CurrTargetShapeType = esriGeometryType.esriGeometryPolyline Then
                            pPointEvents.SplitEvent(pPoint.X, pPoint.Y, Application, 0)

                        End If
                End Select
            End If

            Exit Sub

        Catch COMExc As System.Runtime.InteropServices.COMException
            showErrorMessage(True, COMExc, "COM Error.")
            Exit Sub
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

    ''' <summary>
    ''' Mouse moves and releases are always forwarded, even for tasks whose mouse-down was handled
    ''' here, so the stock tool's rubber-banding and snapping keep working.
    ''' </summary>
    Public Sub OnMouseMove(ByVal button As Integer, ByVal shift As Integer, ByVal x As Integer, ByVal y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseMove
        m_pSketchTool.OnMouseMove(button, shift, x, y)
    End Sub

    Public Sub OnMouseUp(ByVal button As Integer, ByVal shift As Integer, ByVal x As Integer, ByVal y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseUp
        m_pSketchTool.OnMouseUp(button, shift, x, y)
    End Sub

    ''' <summary>
    ''' Lets the stock tool redraw its sketch feedback on the device context ArcMap supplies.
    ''' </summary>
    Public Sub Refresh(ByVal hdc As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.Refresh
        m_pSketchTool.Refresh(hdc)
    End Sub

    ''' <summary>
    ''' Forwards to the stock sketch tool but always passes True for allowUndo, whatever the caller
    ''' supplied.
    ''' </summary>
    Public Sub AddPoint(ByVal point As ESRI.ArcGIS.Geometry.IPoint, ByVal Clone As Boolean, ByVal allowUndo As Boolean) Implements ESRI.ArcGIS.Editor.ISketchTool.AddPoint
        m_pTheSketchTool.AddPoint(point, Clone, True)
    End Sub

    ''' <summary>
    ''' This property and the ones after it read from and write to the stock sketch tool, so
    ''' constraints set by the Editor apply to this tool's sketches.
    ''' </summary>
    Public ReadOnly Property Anchor() As ESRI.ArcGIS.Geometry.IPoint Implements ESRI.ArcGIS.Editor.ISketchTool.Anchor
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

    Public ReadOnly Property Location() As ESRI.ArcGIS.Geometry.IPoint Implements ESRI.ArcGIS.Editor.ISketchTool.Location
        Get
            Return m_pTheSketchTool.Location
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Snaps the input point to the closest place on the polyline, without extending its ends, and
    ''' returns the M value there; on an error the message is shown and 0 is returned.
    ''' </summary>
    Private Function GetMeasureAtPoint(ByVal pPolyline As IPolyline, ByVal pInPoint As IPoint) As Double
        Try
            Dim pPoint As IPoint
            pPoint = New ESRI.ArcGIS.Geometry.PointClass

            Dim bOnLeft As Boolean
            Dim dbOffSet As Double, dbSideOffset As Double
            ' Besides the snapped point, the distance along the line, the side offset and the side
            ' flag are also returned, but only the M value of the point is used.
            pPolyline.QueryPointAndDistance(esriSegmentExtension.esriNoExtension, pInPoint, True, pPoint, dbOffSet, dbSideOffset, bOnLeft)
            Return pPoint.M
        Catch COMexc As System.Runtime.InteropServices.COMException
            showErrorMessage(True, COMexc, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Function

End Class
