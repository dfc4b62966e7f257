Imports System.Windows.Forms
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.SystemUI

''' <summary>
''' The Select Event tool and HEM Event Sketch Tool 10 as the host joins them,
''' in an edit session with the task and target chosen in the toolbar's combos, clicks in map
''' coordinates. The flowlines are three reaches along y = 0, digitized west to east (the flow
''' direction), each 100 long and measured the NHD way (100 at the from end, 0 at the to end):
''' R1 x 0-100, R2 x 100-200, R3 x 200-300. Waterbody W1 is the square x 20-60, y 10-50. The
''' search tolerance is 3 map units.
''' </summary>
Public Class EventTests
    Implements IDisposable

    Private ReadOnly m_pWS As IWorkspace
    Private ReadOnly m_pApp As ESRI.ArcGIS.ArcMap.Application
    Private ReadOnly m_pEditor As Editor
    Private ReadOnly m_pSketch As ITool
    Private ReadOnly m_pSelect As ITool

    Public Sub New()
        ToggleSrcFtrAutoStart = False
        MetadataAutoStart = False
        ImportQCIsOn = False
        SyncQCIsOn = False
        CalcSrcFeatID = False
        SrcFeatIdIsSet = False
        PreviousTarget = ""
        ChangeWaterbody = False
        m_CandidateEvtSelect = Nothing
        StartLineFlag = Nothing
        MetaIDTab = Nothing
        If mUCEditTask IsNot Nothing Then mUCEditTask.Dispose()
        If mUCEditTarget IsNot Nothing Then mUCEditTarget.Dispose()
        mUCEditTask = Nothing
        mUCEditTarget = Nothing

        m_pWS = NewWorkspace()
        Dim pFL As IFeatureClass = NewClass(m_pWS, "NHDFlowline", esriGeometryType.esriGeometryPolyline, "ReachCode", "FType", "FCode", "Permanent_Identifier")
        For i As Integer = 0 To 2
            AddFeature(pFL, Line(i * 100, 0, 100, i * 100 + 100, 0, 0), "R" & (i + 1), "460", "46000", "F" & (i + 1))
        Next
        Dim pWB As IFeatureClass = NewClass(m_pWS, "NHDWaterbody", esriGeometryType.esriGeometryPolygon, "ReachCode", "FType", "FCode", "Permanent_Identifier")
        AddFeature(pWB, Square(20, 10, 40), "W1", "390", "39004", "WB1")
        ' The reaches' dates (GetReachSMDate).
        Dim pFields As IFieldsEdit = New Fields
        pFields.AddField(NewField("OBJECTID", esriFieldType.esriFieldTypeOID))
        pFields.AddField(NewField("ReachCode", esriFieldType.esriFieldTypeString))
        pFields.AddField(NewField("ReachSMDate", esriFieldType.esriFieldTypeDate))
        Dim pRC As ITable = CType(m_pWS, IFeatureWorkspace).CreateTable("NHDReachCode_ComID", pFields, Nothing, Nothing, "")
        For Each s As String In New String() {"R1", "R2", "R3", "W1"}
            Dim r As IRow = pRC.CreateRow()
            r.Value(1) = s
            r.Value(2) = #1/2/2003#
            r.Store()
        Next
        Dim pSetupApp As ESRI.ArcGIS.ArcMap.Application = NewArcMap()
        For Each sClass As String In New String() {"HEMPoint:POINT", "HEMLine:LINE", "HEMMulti:LINE", "HEMArea:AREA"}
            Dim s() As String = sClass.Split(":"c)
            CreateEventObjects(pSetupApp, m_pWS, s(0), s(1), s(0) = "HEMMulti", False, New ProjectedCoordinateSystem)
        Next

        m_pApp = NewArcMap(m_pWS)
        Dim pUNA As New ESRI.ArcGIS.EditorExt.UtilityNetworkAnalysisExt(m_pApp)
        m_pEditor = NewEditorWithHEMExtension(m_pApp)
        CommandItem(m_pApp, "DORDEZO.clsCmdEditTask")
        CommandItem(m_pApp, "DORDEZO.clsCmdEditTarget")
        m_pSelect = CType(CommandItem(m_pApp, "DORDEZO.clsToolSelectEvent").Command, ITool)
        m_pSketch = CType(CommandItem(m_pApp, "DORDEZO.clsToolHEMSketcher10").Command, ITool)
        m_pEditor.StartEditing(m_pWS)
        DrawHEMElements = True
        AllowNullBlankReach = False
        ValidateAreaEvents = True
        RouteLocationCandidateOpt = "EXPLICIT"
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_pApp.CurrentTool = Nothing
        ShutDownEditorWithHEMExtension(m_pEditor)
        m_CandidateEvtSelect = Nothing
        m_Candidate = Nothing
    End Sub

#Region "Builders"

    Private Shared Function AddFeature(ByVal fc As IFeatureClass, ByVal g As IGeometry, ByVal ParamArray sValues() As String) As IFeature
        Dim f As IFeature = fc.CreateFeature()
        f.Shape = g
        For i As Integer = 0 To sValues.Length - 1
            f.Value(i + 2) = sValues(i)
        Next
        f.Store()
        Return f
    End Function

    Private Function FC(ByVal sName As String) As IFeatureClass
        Return CType(m_pWS, IFeatureWorkspace).OpenFeatureClass(sName)
    End Function

    ''' <summary>The rows of a class or table as "field=value" joined, in OID order.</summary>
    Private Function Rows(ByVal sName As String, ByVal ParamArray sFields() As String) As List(Of String)
        Dim pTab As ITable = CType(m_pWS, IFeatureWorkspace).OpenTable(sName)
        Dim l As New List(Of String)
        Dim pCur As ICursor = pTab.Search(Nothing, False)
        Dim r As IRow = pCur.NextRow()
        Do Until r Is Nothing
            Dim s As New List(Of String)
            For Each f As String In sFields
                Dim v As Object
                If f = "AREA" Then v = CType(CType(r, IFeature).Shape, IArea).Area Else v = r.Value(r.Fields.FindField(f))
                If TypeOf v Is Double Then v = Math.Round(CDbl(v), 4)
                s.Add(CStr(v))
            Next
            l.Add(String.Join(" ", s))
            r = pCur.NextRow()
        Loop
        Return l
    End Function

    ''' <summary>Chooses the task and target in the toolbar's combos, as the user does.</summary>
    Private Sub Task(ByVal sTask As String, Optional ByVal sTarget As String = Nothing)
        TaskCombo().SelectedItem = sTask
        If sTarget IsNot Nothing Then TargetCombo().SelectedItem = sTarget
    End Sub

    ''' <summary>Makes the sketch tool current (the host clicks it) and clicks at (x, y).</summary>
    Private Sub Click(ByVal x As Integer, ByVal y As Integer, Optional ByVal iShift As Integer = 0)
        m_pApp.CurrentTool = CommandItem(m_pApp, "DORDEZO.clsToolHEMSketcher10")
        m_pSketch.OnMouseDown(1, iShift, x, y)
        m_pSketch.OnMouseUp(1, iShift, x, y)
    End Sub

    Private Sub SelectAt(ByVal x As Integer, ByVal y As Integer)
        m_pApp.CurrentTool = CommandItem(m_pApp, "DORDEZO.clsToolSelectEvent")
        m_pSelect.OnMouseDown(1, 0, x, y)
        m_pSelect.OnMouseUp(1, 0, x, y)
    End Sub

    Private Shared Sub NoDialogs(ByVal d As DialogAnswerer)
        If d.Seen.Count > 0 Then Throw New Xunit.Sdk.XunitException("Dialogs: " & String.Join(" | ", d.Seen))
    End Sub

#End Region

    <Fact>
    Public Sub CreatePointEvent_AtAClickOnAFlowline()
        Task("Create Point Event", "HEMPoint")
        Using d As New DialogAnswerer()
            ' 30 along R2, 2 off it: measure 70. (130, 5) is beyond the tolerance, (150, 40) off every flowline.
            ' The sketch tool, the first tool used, takes the IDs from HEMMetadataIDs.
            Click(130, 2)
            Click(230, -1)
            Click(130, 5)
            Click(150, 40)
            NoDialogs(d)
        End Using
        Assert.Equal(New String() {"R2 70 -200", "R3 70 -201"}, Rows("HEMPoint", "ReachCode", "Measure", "ComID").ToArray())
        Assert.Equal(New String() {"-202"}, Rows("HEMMetadataIDs", "ComID").ToArray())
        Dim pShape As IPoint = CType(FC("HEMPoint").GetFeature(1).Shape, IPoint)
        Assert.Equal(130, pShape.X, 6)
        Assert.Equal(0, pShape.Y, 6)
    End Sub

    ''' <summary>Fills a dialog's controls on its own thread turn and clicks the named button.</summary>
    Private Shared Function Press(ByVal sButton As String, Optional ByVal fill As Action(Of Form) = Nothing) As Func(Of Form, DialogResult)
        Return Function(f)
                   f.BeginInvoke(New MethodInvoker(Sub()
                                                       If fill IsNot Nothing Then fill(f)
                                                       CType(f.Controls.Find(sButton, True)(0), Button).PerformClick()
                                                   End Sub))
                   Return DialogResult.None
               End Function
    End Function

    Private Shared Sub SelectAll(ByVal f As Form)
        Dim lst As ListBox = CType(f.Controls.Find("lstCandidates", True)(0), ListBox)
        For i As Integer = 0 To lst.Items.Count - 1
            lst.SetSelected(i, True)
        Next
    End Sub

    Private Sub Sketch(ByVal ParamArray xy() As Integer)
        For i As Integer = 0 To xy.Length - 1 Step 2
            m_pSketch.OnMouseDown(1, 0, xy(i), xy(i + 1))
            m_pSketch.OnMouseUp(1, 0, xy(i), xy(i + 1))
        Next
    End Sub

    <Fact>
    Public Sub CreateLineEvent_FromTwoClicksOnConnectedFlowlines()
        ' From 50 along R2 (measure 50) to 50 along R3 (measure 50): two reaches.
        Task("Create Line Event", "HEMLine")
        Using d As New DialogAnswerer()
            Click(150, 2)
            Click(250, -2, 1)
            ' The multi-route class: one event, its reaches in HEMMulti_M.
            Task("Create Line Event", "HEMMulti")
            Click(150, 2)
            Click(250, -2, 1)
            NoDialogs(d)
        End Using
        Assert.Equal(New String() {"R2 0 50", "R3 50 100"}, Rows("HEMLine", "ReachCode", "FMeasure", "TMeasure").ToArray())
        Assert.Equal(New String() {"R2 50 R3 50"}, Rows("HEMMulti", "FReachCode", "FMeasure", "TReachCode", "TMeasure").ToArray())
        Dim sPID As String = Rows("HEMMulti", "Permanent_Identifier")(0)
        Assert.Equal(New String() {"R2 0 50 " & sPID, "R3 50 100 " & sPID}, Rows("HEMMulti_M", "ReachCode", "FMeasure", "TMeasure", "Permanent_Identifier").ToArray())
        Assert.Equal(100, CType(FC("HEMMulti").GetFeature(1).Shape, IPolyline).Length, 6)
    End Sub

    <Fact>
    Public Sub UpdatePointAndLineEvents_TheSelectedEventMovesToTheClicks()
        Task("Create Point Event", "HEMPoint")
        Using d As New DialogAnswerer()
            Click(130, 2)
            Task("Create Line Event", "HEMLine")
            Click(120, 1)
            Click(140, 1, 1)
            Dim sPointPID As String = Rows("HEMPoint", "Permanent_Identifier")(0)
            Dim sLinePID As String = Rows("HEMLine", "Permanent_Identifier")(0)

            ' The select tool makes the event under the click the one to update, then hands over
            ' to the sketch tool; its click moves the point to 70 along R2 (measure 30). A click
            ' within the search tolerance of the point selects it.
            Task("Update Point Event", "HEMPoint")
            SelectAt(131, 1)
            Assert.True(SelEventComplete)
            Assert.Same(CommandItem(m_pApp, "DORDEZO.clsToolHEMSketcher10"), m_pApp.CurrentTool)
            Sketch(170, 1)
            Assert.Equal(New String() {"R2 30 " & sPointPID}, Rows("HEMPoint", "ReachCode", "Measure", "Permanent_Identifier").ToArray())
            Assert.Same(CommandItem(m_pApp, "DORDEZO.clsToolSelectEvent"), m_pApp.CurrentTool)

            ' The line's from end goes to x 160, its to end to x 190: R2 10-40, same identifier.
            Task("Update Line Event", "HEMLine")
            SelectAt(130, 0)
            Sketch(160, 1)
            m_pSketch.OnMouseDown(1, 1, 190, 1)
            m_pSketch.OnMouseUp(1, 1, 190, 1)
            NoDialogs(d)
            Assert.Equal(New String() {"R2 10 40 " & sLinePID}, Rows("HEMLine", "ReachCode", "FMeasure", "TMeasure", "Permanent_Identifier").ToArray())
            Assert.True(m_CandidateEvtSelect.SuccessfulEdit)
        End Using
    End Sub

    <Fact>
    Public Sub WholeReachLineEvent_ShiftCtrlClickTakesTheReachUnderIt()
        Task("Create Line Event", "HEMLine")
        Using d As New DialogAnswerer()
            Click(150, 1, 3)
            NoDialogs(d)
        End Using
        Assert.Equal(New String() {"R2 0 100"}, Rows("HEMLine", "ReachCode", "FMeasure", "TMeasure").ToArray())
        Assert.Equal(100, CType(FC("HEMLine").GetFeature(1).Shape, IPolyline).Length, 6)
    End Sub

    <Fact>
    Public Sub MultipleEvents_UpstreamAndDownstreamOfTheClick()
        Using d As New DialogAnswerer()
            ' Downstream of 50 along R2: the rest of R2 and all of R3, one event per reach.
            Task("Create Multiple Events Downstream", "HEMLine")
            Click(150, 1)
            ' Upstream into the multi-route class: one event, R1 and the upper half of R2 in its _M table.
            Task("Create Multiple Events Upstream", "HEMMulti")
            Click(150, 1)
            NoDialogs(d)
        End Using
        Dim l As List(Of String) = Rows("HEMLine", "ReachCode", "FMeasure", "TMeasure")
        l.Sort()
        Assert.Equal(New String() {"R2 0 50", "R3 0 100"}, l.ToArray())
        Assert.Equal(New String() {"R2 50 NA -1"}, Rows("HEMMulti", "FReachCode", "FMeasure", "TReachCode", "TMeasure").ToArray())
        l = Rows("HEMMulti_M", "ReachCode", "FMeasure", "TMeasure")
        l.Sort()
        Assert.Equal(New String() {"R1 0 100", "R2 50 100"}, l.ToArray())
    End Sub

    <Fact>
    Public Sub AreaEvents_EntireAndPartialWaterbodyThenUpdate()
        Using d As New DialogAnswerer()
            ' A click in the waterbody with the select tool makes an event of all of it.
            Task("Create Area Event - Entire Waterbody", "HEMArea")
            SelectAt(40, 30)
            Assert.Equal(New String() {"W1 1600"}, Rows("HEMArea", "ReachCode", "AREA").ToArray())

            ' Partial: the waterbody is chosen with the select tool, the area sketched with the
            ' sketch tool and finished with a double click.
            Task("Create Area Event - Partial Waterbody", "HEMArea")
            SelectAt(40, 30)
            Assert.Same(CommandItem(m_pApp, "DORDEZO.clsToolHEMSketcher10"), m_pApp.CurrentTool)
            Sketch(25, 15, 25, 45, 45, 45)
            m_pSketch.OnDblClick()
            NoDialogs(d)
        End Using
        Assert.Equal(New String() {"W1 1600", "W1 300"}, Rows("HEMArea", "ReachCode", "AREA").ToArray())
        Dim sPID As String = Rows("HEMArea", "Permanent_Identifier")(1)

        ' Update: the select tool hands both events under the click to the candidates dialog,
        ' where the partial one is picked (keeping its waterbody); it is then sketched anew.
        Using d As New DialogAnswerer()
            d.Answer(Press("cmdOK", Sub(f) CType(f.Controls.Find("lstCandidates", True)(0), ListBox).SelectedIndex = 1))
            d.Answer(DialogResult.No)
            Task("Update Area Event", "HEMArea")
            SelectAt(26, 40)
            Assert.Equal(New String() {"Select Event: ", "HEM: Update Area Event: Change to new Waterbody?"}, d.Seen.ToArray())
            Assert.Same(CommandItem(m_pApp, "DORDEZO.clsToolHEMSketcher10"), m_pApp.CurrentTool)
            Sketch(30, 20, 30, 40, 50, 40, 50, 20)
            m_pSketch.OnDblClick()
            Assert.Equal(New String() {"Select Event: ", "HEM: Update Area Event: Change to new Waterbody?"}, d.Seen.ToArray())
        End Using
        Assert.Equal(New String() {"W1 1600", "W1 400"}, Rows("HEMArea", "ReachCode", "AREA").ToArray())
        Assert.Equal(sPID, Rows("HEMArea", "Permanent_Identifier")(1))
    End Sub

    <Fact>
    Public Sub CopyDeleteMergeSplit_OfLineAndAreaEvents()
        Using d As New DialogAnswerer()
            Task("Create Line Event", "HEMLine")
            Click(120, 1)
            Click(150, 1, 1)
            Click(150, 1)
            Click(180, 1, 1)

            ' Split: the selected event (x 120-150) at the click, 10 along it (measure 70).
            Task("Split Event", "HEMLine")
            SelectAt(125, 0)
            Sketch(130, 1)
            Dim l As List(Of String) = Rows("HEMLine", "ReachCode", "FMeasure", "TMeasure")
            l.Sort()
            Assert.Equal(New String() {"R2 20 50", "R2 50 70", "R2 70 80"}, l.ToArray())

            ' Merge the two events either side of x 150 (a box over both): the dialog lists them,
            ' both are chosen, then the attributes of the first are kept.
            d.Answer(Press("cmdOK", AddressOf SelectAll))
            d.Answer(Press("cmdOK"))
            Task("Merge Events", "HEMLine")
            m_pApp.CurrentTool = CommandItem(m_pApp, "DORDEZO.clsToolSelectEvent")
            m_pSelect.OnMouseDown(1, 0, 140, -1)
            m_pSelect.OnMouseMove(1, 0, 160, 1)
            m_pSelect.OnMouseUp(1, 0, 160, 1)
            Assert.Equal(New String() {"Select Two Events: ", "Select Attributes for Merge Events: "}, d.Seen.ToArray())
            l = Rows("HEMLine", "ReachCode", "FMeasure", "TMeasure")
            l.Sort()
            Assert.Equal(New String() {"R2 20 70", "R2 70 80"}, l.ToArray())

            ' Delete the event at x 125; copy an area event into its own class.
            Task("Delete Event", "HEMLine")
            SelectAt(125, 0)
            ' The deleted event has left the selection, which the map reads to draw it.
            Dim pSel As IEnumFeature = CType(m_pApp.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).FocusMap.FeatureSelection
            Do Until pSel.Next() Is Nothing
            Loop
            Task("Create Area Event - Entire Waterbody", "HEMArea")
            SelectAt(40, 30)
            Task("Copy Event", "HEMArea")
            SelectAt(40, 30)
            Assert.Equal(New String() {"Select Two Events: ", "Select Attributes for Merge Events: "}, d.Seen.ToArray())
        End Using
        Assert.Equal(New String() {"R2 20 70"}, Rows("HEMLine", "ReachCode", "FMeasure", "TMeasure").ToArray())
        Assert.Equal(New String() {"W1 1600", "W1 1600"}, Rows("HEMArea", "ReachCode", "AREA").ToArray())
        Dim lPIDs As List(Of String) = Rows("HEMArea", "Permanent_Identifier")
        Assert.NotEqual(lPIDs(0), lPIDs(1))

        ' Merge the area event and its copy, keeping the second's attributes.
        Using d As New DialogAnswerer()
            d.Answer(Press("cmdOK", AddressOf SelectAll))
            d.Answer(Press("cmdOK", Sub(f) CType(f.Controls.Find("radFeat2", True)(0), RadioButton).Checked = True))
            Task("Merge Events", "HEMArea")
            SelectAt(40, 30)
            Assert.Equal(2, d.Seen.Count)
        End Using
        Assert.Equal(New String() {"W1 1600 " & lPIDs(1)}, Rows("HEMArea", "ReachCode", "AREA", "Permanent_Identifier").ToArray())
    End Sub

    <Fact>
    Public Sub SplitAreaEvent_TheHostCutsIt_RejectedThenAccepted()
        ' The whole-waterbody event (x 20-60, y 10-50) cut by a line along x = 30, the host's edit
        ' task being "Cut Polygon Features": pieces of 1200 (kept in the event) and 400.
        Task("Create Area Event - Entire Waterbody", "HEMArea")
        SelectAt(40, 30)
        Dim sPID As String = Rows("HEMArea", "Permanent_Identifier")(0)
        m_pEditor.CurrentTaskName = "Cut Polygon Features"
        Task("Split Event", "HEMArea")
        Using d As New DialogAnswerer()
            d.Answer(DialogResult.No)
            SelectAt(40, 30)
            Sketch(30, 0, 30, 60)
            m_pSketch.OnDblClick()
            ' Rejected: the cut is undone.
            Assert.Equal(New String() {"HEM: Split Event: Accept these split geometries?"}, d.Seen.ToArray())
            Assert.Equal(New String() {"W1 1600 " & sPID}, Rows("HEMArea", "ReachCode", "AREA", "Permanent_Identifier").ToArray())

            d.Answer(DialogResult.Yes)
            Sketch(30, 0, 30, 60)
            m_pSketch.OnDblClick()
            Assert.Equal(3, d.Seen.Count)
            Assert.Equal(New String() {"W1 1200", "W1 400"}, Rows("HEMArea", "ReachCode", "AREA").ToArray())
            ' Accepted: each piece gets its own new identifier, listed in the closing message.
            Dim lPIDs As List(Of String) = Rows("HEMArea", "Permanent_Identifier")
            Assert.DoesNotContain(sPID, lPIDs)
            Assert.NotEqual(lPIDs(0), lPIDs(1))
            Assert.Contains("PermID: " & UCase(lPIDs(0)), d.Seen(2))
            Assert.Contains("PermID: " & UCase(lPIDs(1)), d.Seen(2))
        End Using
    End Sub

    <Fact>
    Public Sub MeasureLinearDistanceAndGoXDistance()
        Task("Measure Linear Distance", "HEMLine")
        Dim sMeters As String = Nothing
        Using d As New DialogAnswerer()
            d.Answer(Function(f)
                         sMeters = CType(f.Controls.Find("txtMetersVal", True)(0), Label).Text
                         Return DialogResult.OK
                     End Function)
            d.Answer(DialogResult.No)
            Click(150, 1)
            Click(250, 1, 1)
            Assert.Equal(2, d.Seen.Count)
            Assert.Equal("HEM: Create Event?: Convert results to a line event?", d.Seen(1))
        End Using
        Assert.Equal("100", sMeters)
        Assert.Empty(Rows("HEMLine", "ReachCode"))

        ' 30 downstream of 50 along R2.
        Task("Go X Distance", "HEMLine")
        Using d As New DialogAnswerer()
            d.Answer(Function(f)
                         f.Controls.OfType(Of TextBox)().First().Text = "-30"
                         Return DialogResult.OK
                     End Function)
            Click(150, 1)
            Click(150, 1, 1)
            Assert.Equal(New String() {"Enter Distance from Point: "}, d.Seen.ToArray())
        End Using
        Dim pGC As IGraphicsContainer = CType(CType(m_pApp.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).FocusMap, IGraphicsContainer)
        pGC.Reset()
        Dim pElem As IElement = pGC.Next()
        Do Until pElem Is Nothing OrElse CType(pElem, IElementProperties).Name = "GOX"
            pElem = pGC.Next()
        Loop
        Assert.Equal(180, CType(pElem.Geometry, IPoint).X, 6)
        Assert.Equal(0, CType(pElem.Geometry, IPoint).Y, 6)
    End Sub

    <Fact>
    Public Sub AnEventClassOutsideTheEditWorkspaceIsRefused()
        ' A point event class of another workspace, shown in the map.
        Dim pFC As IFeatureClass = CreateEventObjects(NewArcMap(), NewWorkspace(), "OtherPoints", "POINT", False, False, New ProjectedCoordinateSystem)
        Dim pLayer As New FeatureLayer
        pLayer.FeatureClass = pFC
        pLayer.Name = "OtherPoints"
        CType(m_pApp.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).FocusMap.AddLayer(pLayer)
        DORDEZO.mdlShared.Application = m_pApp
        Using d As New DialogAnswerer()
            Call New PointEvents().CreateEvent(130, 2, "OtherPoints", m_pApp, 0, -1)
            Assert.Equal(New String() {"HEM Error: Event featureclass OtherPoints is not in the edit workspace."}, d.Seen.ToArray())
        End Using
        Assert.Equal(0, pFC.FeatureCount(Nothing))
    End Sub

End Class
