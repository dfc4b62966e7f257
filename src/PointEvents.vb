Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.EditorExt
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' Creates and edits HEM events at a map point or for a set of candidates. x and y are map
''' coordinates; the target is the BrowseName of the event class chosen in the Edit Target combo.
''' Type codes: 0 point event, 1 line start, 2 line end, 3 multiple events upstream, 4 multiple
''' events downstream. Flags are placed on the flowlines with MakeFlag and traced with
''' SolveNHDTrace; the events are written by the module's routines, each in its own edit operation.
''' </summary>
Public Class PointEvents

    ''' <summary>
    ''' The editor extension, looked up again by StartEditor on every public call; each edit
    ''' operation in this class is started, stopped or aborted on it.
    ''' </summary>
    Private m_pEditor As IEditor
    ''' <summary>
    ''' The flowline feature class found by StartFlags; MakeFlag snaps flags onto it, and
    ''' GetHEMRouteGeometry reads whole reaches from it.
    ''' </summary>
    Private m_pRtFC As IFeatureClass
    ''' <summary>
    ''' The network flag set that SolveNHDTrace works from; callers clear it before placing flags so
    ''' that a trace sees only the flags of the current action.
    ''' </summary>
    Private m_pNAFlags As INetworkAnalysisExtFlags
    ''' <summary>
    ''' The document's search tolerance, read in StartFlags; it is used both as the snap distance
    ''' for flags and as the distance within which two end points count as touching.
    ''' </summary>
    Private m_dTol As Double

    ''' <summary>Creates an event of the given type at the point; dInMeas -1 means no given measure.</summary>
    Public Sub CreateEvent(ByVal dX As Double, ByVal dY As Double, ByVal sTarget As String, ByVal pApp As IApplication, ByVal iType As Integer, ByVal dInMeas As Double)
        Dim pEvtFC As IFeatureClass
        Dim pFlag As clsEMFlag
        Dim pLine As IPolyline
        Dim sPID As String
        Try
            ' StartFlags re-reads the editor, the flowlines, the flags and the tolerance on each
            ' call, so a change to the map between clicks is picked up; when it fails, nothing is
            ' placed.
            If Not StartFlags(pApp) Then Exit Sub
            ' GetTargetFC shows its own message and returns Nothing when the class is missing or
            ' is outside the edit workspace.
            pEvtFC = GetTargetFC(sTarget)
            If pEvtFC Is Nothing Then Exit Sub

            Select Case iType
                Case 0
                    ' Only the point's own flag may be on the network, because the event is built
                    ' from that single flag.
                    m_pNAFlags.ClearFlags()
                    pFlag = PlaceFlag(dX, dY, 0, dInMeas)
                    If pFlag Is Nothing Then Exit Sub
                    ' The event takes the flag's snapped geometry, not the clicked coordinates.
                    CreateHEMEvent(pFlag.Geometry, pEvtFC, "POINT", pFlag)
                Case 1
                    ' Type 1 only records StartLineFlag, which persists between calls; nothing is
                    ' written until a later type 2 call traces from it.
                    PlaceStartFlag(dX, dY, dInMeas)
                Case 2
                    ' TraceToEnd shows a message and returns Nothing if no type 1 call has set a
                    ' start flag yet.
                    pLine = TraceToEnd(dX, dY, dInMeas)
                    If pLine Is Nothing Then Exit Sub
                    ' CreateHEMEvent returns the new event's identifier; an empty string means
                    ' nothing was written, so the _M table step is skipped.
                    sPID = CreateHEMEvent(pLine, pEvtFC, "LINE", StartLineFlag, EndLineFlag)
                    ' A multi-route event keeps its reaches in the class's _M table.
                    If sPID <> "" And IsMultiEvent(pEvtFC) Then UpdateMultiRouteEvtTab(pEvtFC, sPID)
                Case 3, 4
                    m_pNAFlags.ClearFlags()
                    pFlag = PlaceFlag(dX, dY, 0, dInMeas)
                    If pFlag Is Nothing Then Exit Sub
                    ' SolveNHDTrace: 2 traces upstream, 3 downstream.
                    pLine = SolveNHDTrace(iType - 1)
                    ' The traced polyline is only checked here to detect a failed trace; the
                    ' events themselves come from the reach collection the trace fills.
                    If pLine Is Nothing Then Exit Sub
                    CreateMultipleEvents(GetFinalReachColl, pEvtFC, pFlag)
            End Select

        Catch ex As COMException
            ' COMException is caught before Exception because it derives from it; in the other
            ' order the COM branch could never run.
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

    ''' <summary>Moves the selected event (m_CandidateEvtSelect) or one end of it to the point.</summary>
    Public Sub ModifyEvent(ByVal dX As Double, ByVal dY As Double, ByVal pApp As IApplication, ByVal iType As Integer)
        Dim pFeat As IFeature
        Dim pEvtFC As IFeatureClass
        Dim pFlag As clsEMFlag
        Dim pLine As IPolyline
        Dim sPID As String = ""
        Try
            ' Modifying requires an event chosen beforehand; with none, the call does nothing.
            If m_CandidateEvtSelect Is Nothing Then Exit Sub
            ' SuccessfulEdit is reset before any check, so every early exit or caught error leaves
            ' it False for the caller to read.
            m_CandidateEvtSelect.SuccessfulEdit = False
            If Not StartFlags(pApp) Then Exit Sub
            pFeat = m_CandidateEvtSelect.Feature
            ' The class comes from the selected feature itself, not from the Edit Target combo, so
            ' the event is updated in whichever class holds it.
            pEvtFC = pFeat.Class
            If Not InEditWorkspace(pEvtFC) Then Exit Sub

            Select Case iType
                Case 0
                    m_pNAFlags.ClearFlags()
                    pFlag = PlaceFlag(dX, dY, 0, -1)
                    If pFlag Is Nothing Then Exit Sub
                    sPID = UpdateHEMEvent(pFeat, pFlag.Geometry, "POINT", pFlag)
                Case 1
                    ' The from end only sets the start; the to end (type 2) writes the event.
                    m_CandidateEvtSelect.SuccessfulEdit = Not PlaceStartFlag(dX, dY, -1) Is Nothing
                    Exit Sub
                Case 2
                    pLine = TraceToEnd(dX, dY, -1)
                    If pLine Is Nothing Then Exit Sub
                    sPID = UpdateHEMEvent(pFeat, pLine, "LINE", StartLineFlag, EndLineFlag)
                    If sPID <> "" And IsMultiEvent(pEvtFC) Then UpdateMultiRouteEvtTab(pEvtFC, sPID)
            End Select
            ' A type 0 or type 2 call succeeds only when an identifier came back; any other iType
            ' leaves sPID empty and so reports failure.
            m_CandidateEvtSelect.SuccessfulEdit = (sPID <> "")

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

    ''' <summary>
    ''' Creates a line event over the whole reach at the point. Under the Update Line Event task the
    ''' selected event (m_CandidateEvtSelect) takes the whole reach instead.
    ''' </summary>
    Public Sub CreateWholeReachLineEvent(ByVal dX As Double, ByVal dY As Double, ByVal sTarget As String, ByVal pApp As IApplication)
        Dim pEvtFC As IFeatureClass
        Dim pFeat As IFeature = Nothing
        Dim pFlag As clsEMFlag
        Dim pLine As IPolyline
        Dim pReach As clsReach
        Dim pColl As Collection
        Dim sPID As String
        Dim bUpdate As Boolean
        Try
            If Not StartFlags(pApp) Then Exit Sub
            ' AndAlso keeps the combo from being read when nothing is selected; update mode needs
            ' both a selection and that exact task text.
            bUpdate = Not m_CandidateEvtSelect Is Nothing AndAlso mUCEditTask.cboEditTask.SelectedItem = "Update Line Event"
            If bUpdate Then
                m_CandidateEvtSelect.SuccessfulEdit = False
                pFeat = m_CandidateEvtSelect.Feature
                pEvtFC = pFeat.Class
                ' In update mode the event's own class is used, and the sTarget argument is
                ' ignored.
                If Not InEditWorkspace(pEvtFC) Then Exit Sub
            Else
                pEvtFC = GetTargetFC(sTarget)
                If pEvtFC Is Nothing Then Exit Sub
            End If

            m_pNAFlags.ClearFlags()
            ' Symbol 1 is the same start-flag symbol that PlaceStartFlag uses; the flag serves
            ' only to find which reach was clicked.
            pFlag = PlaceFlag(dX, dY, 1, -1)
            If pFlag Is Nothing Then Exit Sub
            ' The whole reach for the flag's route; if it cannot be read, nothing is written.
            pLine = GetHEMRouteGeometry(pFlag.Route, m_pRtFC)
            If pLine Is Nothing Then Exit Sub

            ' The reach from end to end: the flags carry its end measures and it is the one reach
            ' of the event, as a trace between its ends would leave it.
            pFlag.GetPointMeas = pLine.FromPoint.M
            StartLineFlag = pFlag
            ' The end flag is built by hand and never added to the network flags, because no trace
            ' is run here.
            EndLineFlag = New clsEMFlag
            EndLineFlag.Route = pFlag.Route
            EndLineFlag.ReachSMDate = pFlag.ReachSMDate
            EndLineFlag.Geometry = pLine.ToPoint
            EndLineFlag.GetPointMeas = pLine.ToPoint.M
            pReach = New clsReach
            pReach.ReachCode = pFlag.Route
            ' Min and Max order the reach's measures whatever way it is digitized: a FromPoint M
            ' of 100 and a ToPoint M of 0 give FMeas 0 and TMeas 100.
            pReach.FMeas = Math.Min(pLine.FromPoint.M, pLine.ToPoint.M)
            pReach.TMeas = Math.Max(pLine.FromPoint.M, pLine.ToPoint.M)
            pReach.ReachSMDate = pFlag.ReachSMDate
            pReach.Geometry = pLine
            pColl = New Collection
            pColl.Add(pReach)
            ' Replacing GetFinalReachColl drops the reaches left by any earlier trace, so only
            ' this reach is held for the event.
            GetFinalReachColl = pColl

            If bUpdate Then
                ' The event is given a Clone of the line, while pReach keeps pLine itself.
                sPID = UpdateHEMEvent(pFeat, Clone(pLine), "LINE", StartLineFlag, EndLineFlag)
                m_CandidateEvtSelect.SuccessfulEdit = (sPID <> "")
            Else
                sPID = CreateHEMEvent(Clone(pLine), pEvtFC, "LINE", StartLineFlag, EndLineFlag)
            End If
            ' The _M table is refreshed for both the update and the create path whenever an
            ' identifier came back.
            If sPID <> "" And IsMultiEvent(pEvtFC) Then UpdateMultiRouteEvtTab(pEvtFC, sPID)

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

    ''' <summary>Type 1 sets the start point, type 2 measures the linear distance to the point.</summary>
    Public Sub MeasureEvent(ByVal dX As Double, ByVal dY As Double, ByVal sTarget As String, ByVal pApp As IApplication, ByVal iType As Integer)
        Dim pLine As IPolyline
        Dim sUOM As String
        Try
            If Not StartFlags(pApp) Then Exit Sub
            If iType = 1 Then
                ' A start click here is the same as CreateEvent type 1, so the same StartLineFlag
                ' serves both tools.
                PlaceStartFlag(dX, dY, -1)
            ElseIf iType = 2 Then
                ' StartLineFlag is not reset by a type 2 click, so repeated end clicks each
                ' measure from the same start.
                pLine = TraceToEnd(dX, dY, -1)
                If pLine Is Nothing Then Exit Sub
                ' The length is in map units; the results form converts feet or meters.
                If CType(pApp.Document, IMxDocument).FocusMap.MapUnits = esriUnits.esriFeet Then
                    sUOM = "FOOT"
                Else
                    sUOM = "METER"
                End If
                Dim pfrmResults As New frmMeasureResults(sUOM, pLine.Length)
                pfrmResults.ShowDialog()
                ' A form shown with ShowDialog is not disposed when it closes, so it is disposed
                ' here.
                pfrmResults.Dispose()
            End If

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

    ''' <summary>Type 1 sets the start point, type 2 goes dDistance downstream along the network from it.</summary>
    Public Sub GoXDistance(ByVal dX As Double, ByVal dY As Double, ByVal pApp As IApplication, ByVal iType As Integer, ByVal dDistance As Double)
        Dim pLine As IPolyline
        Dim pPt As IPoint
        Try
            If Not StartFlags(pApp) Then Exit Sub
            If iType = 1 Then
                ' Unlike PlaceStartFlag, this start does not call ClearElements, so the GOX
                ' markers from earlier runs remain on the map.
                m_pNAFlags.ClearFlags()
                EndLineFlag = Nothing
                StartLineFlag = PlaceFlag(dX, dY, 1, -1)
                Exit Sub
            End If
            If StartLineFlag Is Nothing Then
                MsgBox("Click the start point first.", MsgBoxStyle.Information, "HEM: Go X Distance")
                Exit Sub
            End If
            m_pNAFlags.ClearFlags()
            ' The downstream trace starts from the start flag alone.
            m_pNAFlags.AddEdgeFlag(StartLineFlag)
            pLine = SolveNHDTrace(3)
            If pLine Is Nothing Then Exit Sub

            ' The reaches traced are walked from the start flag, each from the end where the last
            ' one left off (whichever way its geometry runs) to its other end.
            Dim pAt As IPoint = StartLineFlag.Geometry
            Dim pReach As clsReach
            Dim pNext As IPolyline
            Dim bReversed As Boolean
            ' The walked reaches are keyed by ReachCode so that no reach is taken twice, even
            ' though every pass rescans the whole collection.
            Dim pDone As New Collection
            ' dGo keeps the requested distance for the message, because dDistance is reduced reach
            ' by reach.
            Dim dGo As Double = dDistance
            Do
                pNext = Nothing
                ' Each pass takes the first unwalked reach in collection order that has an end
                ' within tolerance of pAt; where the trace branches, that collection order decides
                ' which branch is followed.
                For Each pReach In GetFinalReachColl
                    If pDone.Contains(pReach.ReachCode) Then Continue For
                    pLine = pReach.Geometry
                    ' FromPoint is tested first; when only ToPoint touches pAt, the reach's
                    ' geometry runs toward the walk, and bReversed records this.
                    If CType(pAt, IProximityOperator).ReturnDistance(pLine.FromPoint) <= m_dTol Then
                        bReversed = False
                    ElseIf CType(pAt, IProximityOperator).ReturnDistance(pLine.ToPoint) <= m_dTol Then
                        bReversed = True
                    Else
                        Continue For
                    End If
                    pNext = pLine
                    pDone.Add(pReach.ReachCode, pReach.ReachCode)
                    Exit For
                Next
                ' No touching reach is left, so the traced network ran out before the distance was
                ' covered.
                If pNext Is Nothing Then
                    MsgBox("The network downstream of the start point is shorter than " & dGo & ".", MsgBoxStyle.Information, "HEM: Go X Distance")
                    Exit Sub
                End If
                ' The walk stops on the reach that holds the remaining distance: for 1500 over
                ' reaches of 1000 and 800, the first leaves 500, and the second (800 ≥ 500) holds
                ' the point.
                If dDistance <= pNext.Length Then Exit Do
                dDistance = dDistance - pNext.Length
                ' The next reach must touch the end of this reach that lies away from the walk's
                ' entry point.
                If bReversed Then pAt = pNext.FromPoint Else pAt = pNext.ToPoint
            Loop
            ' QueryPoint measures from FromPoint, so on a reversed reach the distance is flipped:
            ' 500 into a reversed reach of 800 is queried at 300.
            If bReversed Then dDistance = pNext.Length - dDistance
            pPt = New Point
            ' With asRatio False the distance is an absolute length along the reach, not a
            ' fraction of it.
            pNext.QueryPoint(esriSegmentExtension.esriNoExtension, dDistance, False, pPt)

            Dim pElement As IElement = New MarkerElement
            pElement.Geometry = pPt
            CType(pElement, IMarkerElement).Symbol = MakeMarkerSym(3)
            ' The name GOX marks these markers as this tool's graphics.
            CType(pElement, IElementProperties).Name = "GOX"
            CType(CType(pApp.Document, IMxDocument).FocusMap, IGraphicsContainer).AddElement(pElement, 0)
            ' Only the graphics phase is redrawn, since no feature has changed.
            GetAV().PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, Nothing)
            pApp.StatusBar.Message(0) = "Go X Distance: X: " & pPt.X & ",  Y: " & pPt.Y

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

    ''' <summary>
    ''' Splits the selected line event (m_CandidateEvtSelect) at the point: it keeps the part
    ''' before the point, a new event with its attributes takes the part after it.
    ''' </summary>
    Public Sub SplitEvent(ByVal dX As Double, ByVal dY As Double, ByVal pApp As IApplication, ByVal iType As Integer)
        Dim pFeat, pNewFeat As IFeature
        Dim pEvtFC As IFeatureClass
        Dim pFlag As clsEMFlag
        Dim pLine As IPolyline
        Dim pPart1, pPart2 As ICurve
        Dim pPt As IPoint
        Dim dAlong, dFrom As Double
        Dim bRight As Boolean
        Dim bOpen As Boolean = False
        Try
            ' Splitting requires a selected event; with none, the call does nothing.
            If m_CandidateEvtSelect Is Nothing Then Exit Sub
            If Not StartFlags(pApp) Then Exit Sub
            pFeat = m_CandidateEvtSelect.Feature
            pEvtFC = pFeat.Class
            If Not InEditWorkspace(pEvtFC) Then Exit Sub

            m_pNAFlags.ClearFlags()
            ' The flag supplies the snapped split point together with its route and measure, which
            ' SplitMeasures uses.
            pFlag = PlaceFlag(dX, dY, 2, -1)
            If pFlag Is Nothing Then Exit Sub
            pLine = pFeat.ShapeCopy
            pPt = New Point
            ' dAlong is the distance along the event to the nearest point, and dFrom is how far
            ' the flag lies off the event.
            pLine.QueryPointAndDistance(esriSegmentExtension.esriNoExtension, pFlag.Geometry, False, pPt, dAlong, dFrom, bRight)
            ' A flag beyond the tolerance, or at or past either end, would leave one part empty,
            ' so it is refused. For an event of length 100, dAlong must be above 0 and below 100.
            If dFrom > m_dTol Or dAlong <= 0 Or dAlong >= pLine.Length Then
                MsgBox("The split point must lie inside the selected event.", MsgBoxStyle.Information, "HEM: Split Event")
                Exit Sub
            End If
            ' pPart1 runs from the event's start to the split, and pPart2 from the split to its
            ' end.
            pLine.GetSubcurve(0, dAlong, False, pPart1)
            pLine.GetSubcurve(dAlong, pLine.Length, False, pPart2)

            ' Creating the new feature and changing the old one inside one operation makes the
            ' split a single undo step.
            m_pEditor.StartOperation()
            ' bOpen lets the error handlers abort the operation only after it has actually
            ' started.
            bOpen = True
            pNewFeat = pEvtFC.CreateFeature
            pNewFeat.Shape = pPart2
            ' Measures are written to both features before attributes are calculated for the new
            ' feature.
            SplitMeasures(pFeat, pNewFeat, pPart1, pFlag)
            CalcAttributes(pNewFeat, pFlag.Route, "")
            ' The new feature takes the original's attributes with SPLIT as the mode, and its
            ' identifier comes from that call.
            UpdateAttributes(pNewFeat, pFeat, "SPLIT")
            pNewFeat.Store()
            ' The original feature is shortened only after the new part has been stored.
            pFeat.Shape = pPart1
            pFeat.Store()
            m_pEditor.StopOperation("Split HEM Event")
            bOpen = False

            ' The old selection state is cleared, and both halves are then selected by their
            ' identifiers.
            SelEventComplete = False
            m_CandidateEvtSelect = Nothing
            ' Single quotes in identifiers are doubled so the where clause stays valid.
            SelectNewFeature("Permanent_Identifier = '" & Replace(CStr(pFeat.Value(pFeat.Fields.FindField("Permanent_Identifier"))), "'", "''") & "' OR Permanent_Identifier = '" & _
                             Replace(CStr(pNewFeat.Value(pNewFeat.Fields.FindField("Permanent_Identifier"))), "'", "''") & "'", pEvtFC)
            ClearElements()

        Catch ex As COMException
            If bOpen Then m_pEditor.AbortOperation()
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            If bOpen Then m_pEditor.AbortOperation()
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

    ''' <summary>Copies the candidates' events to the target class.</summary>
    Public Sub CopyEventMultiple(ByVal sTarget As String, ByVal cCandidates As Collection, ByVal pApp As IApplication)
        Dim pEvtFC As IFeatureClass
        Dim pCand As clsCandidate
        Dim pNewFeat As IFeature
        Dim pMTab, pNewMTab As ITable
        Dim pQF As IQueryFilter
        Dim pCur As ICursor
        Dim pRow, pNewRow As IRow
        Dim sPID, sOldPID, sFilter As String
        Dim i As Integer
        Dim bOpen As Boolean = False
        Try
            ' Copying needs only the editor, not flowlines or flags, so StartEditor is used
            ' instead of StartFlags.
            If Not StartEditor(pApp) Then Exit Sub
            pEvtFC = GetTargetFC(sTarget)
            If pEvtFC Is Nothing Then Exit Sub
            ' The target's _M table is looked up once; Nothing means the target keeps no reach
            ' rows.
            pNewMTab = GetMTabForEvtFC(pEvtFC)
            ' sFilter collects one " OR Permanent_Identifier = '…'" clause for each copied event;
            ' the leading OR is removed before use.
            sFilter = ""

            m_pEditor.StartOperation()
            bOpen = True
            ' All copies share one operation, so an error on any candidate aborts every copy.
            For Each pCand In cCandidates
                pNewFeat = pEvtFC.CreateFeature
                pNewFeat.Shape = pCand.Feature.ShapeCopy
                ' UpdateAttributes in COPY mode fills the new feature from the source feature and
                ' returns the new identifier.
                sPID = UpdateAttributes(pNewFeat, pCand.Feature, "COPY")
                pNewFeat.Store()
                sFilter = sFilter & " OR Permanent_Identifier = '" & Replace(sPID, "'", "''") & "'"

                ' A multi-route event takes its reach rows along to the target's _M table.
                pMTab = GetMTabForEvtFC(pCand.Feature.Class)
                ' Reach rows are copied only when both the source class and the target class have
                ' an _M table.
                If Not pMTab Is Nothing And Not pNewMTab Is Nothing Then
                    sOldPID = CStr(pCand.Feature.Value(pCand.Feature.Fields.FindField("Permanent_Identifier")))
                    pQF = New QueryFilter
                    pQF.WhereClause = "Permanent_Identifier = '" & Replace(sOldPID, "'", "''") & "'"
                    pCur = pMTab.Search(pQF, False)
                    pRow = pCur.NextRow
                    Do Until pRow Is Nothing
                        pNewRow = pNewMTab.CreateRow
                        ' Every field is copied by name except the object ID; fields the target
                        ' table lacks are skipped.
                        For i = 0 To pRow.Fields.FieldCount - 1
                            If pRow.Fields.Field(i).Type <> esriFieldType.esriFieldTypeOID And pNewRow.Fields.FindField(pRow.Fields.Field(i).Name) > -1 Then
                                pNewRow.Value(pNewRow.Fields.FindField(pRow.Fields.Field(i).Name)) = pRow.Value(i)
                            End If
                        Next
                        ' The field copy brings along the source's Permanent_Identifier;
                        ' CalcAttributes is then given the new identifier sPID and the row's
                        ' ReachCode.
                        CalcAttributes(pNewRow, CStr(pRow.Value(pRow.Fields.FindField("ReachCode"))), sPID)
                        pNewRow.Store()
                        pRow = pCur.NextRow
                    Loop
                End If
            Next
            m_pEditor.StopOperation("Copy HEM Events")
            bOpen = False

            ' Mid from position 5 strips the leading " OR ": " OR Permanent_Identifier = 'A' OR …"
            ' becomes "Permanent_Identifier = 'A' OR …".
            If sFilter <> "" Then SelectNewFeature(Mid(sFilter, 5), pEvtFC)
            ' The count is the number of candidates, since each one produced one event.
            pApp.StatusBar.Message(0) = "Copied " & cCandidates.Count & " event(s) to " & sTarget

        Catch ex As COMException
            If bOpen Then m_pEditor.AbortOperation()
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            If bOpen Then m_pEditor.AbortOperation()
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

    ''' <summary>Deletes the candidates' events (and the reach rows of multi-route events).</summary>
    Public Sub DeleteEventMultiple(ByVal pApp As IApplication, ByVal cCandidates As Collection)
        Dim pCand As clsCandidate
        Dim bOpen As Boolean = False
        Try
            If Not StartEditor(pApp) Then Exit Sub
            ' Every candidate is checked before the operation starts, so nothing is deleted if any
            ' one of them lies outside the edit workspace.
            For Each pCand In cCandidates
                If Not InEditWorkspace(pCand.Feature.Class) Then Exit Sub
            Next
            m_pEditor.StartOperation()
            bOpen = True
            For Each pCand In cCandidates
                ' The reach rows are deleted before the feature, because DeleteMRows reads the
                ' feature's identifier.
                DeleteMRows(pCand.Feature)
                pCand.Feature.Delete()
            Next
            m_pEditor.StopOperation("Delete HEM Events")
            bOpen = False

            ' The selected event may be among the deleted ones, so the selection is cleared.
            m_CandidateEvtSelect = Nothing
            GetAV().PartialRefresh(esriViewDrawPhase.esriViewGeography, Nothing, Nothing)
            pApp.StatusBar.Message(0) = "Deleted " & cCandidates.Count & " event(s)"

        Catch ex As COMException
            If bOpen Then m_pEditor.AbortOperation()
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            If bOpen Then m_pEditor.AbortOperation()
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

    ''' <summary>Creates an entire-waterbody area event for each candidate.</summary>
    Public Sub CreateEntireAreaEventMultiple(ByVal sTarget As String, ByVal cCandidates As Collection, ByVal pApp As IApplication)
        Dim pCand As clsCandidate
        For Each pCand In cCandidates
            ' CreateEntireAreaEvent reads the module-level m_Candidate, which is left set to the
            ' last candidate. Each candidate gets its own operation, and an error on one does not
            ' stop the loop.
            m_Candidate = pCand
            CreateEntireAreaEvent(pApp, sTarget)
        Next
    End Sub

    ''' <summary>Creates an entire-waterbody area event for m_Candidate: its shape and reach.</summary>
    Public Sub CreateEntireAreaEvent(ByVal pApp As IApplication, ByVal sTarget As String)
        Dim pEvtFC As IFeatureClass
        Dim pFeat As IFeature
        Dim sRch, sPID As String
        Dim bOpen As Boolean = False
        Try
            ' The event is built from m_Candidate, which must be set before this call.
            If m_Candidate Is Nothing Then Exit Sub
            If Not StartEditor(pApp) Then Exit Sub
            pEvtFC = GetTargetFC(sTarget)
            If pEvtFC Is Nothing Then Exit Sub

            sRch = m_Candidate.Route
            ' Unless the AllowNullBlankReach option permits it, a blank reach code stops the event
            ' before any edit begins.
            If AllowNullBlankReach = False And Trim(sRch) = "" Then
                MsgBox("Null or Blank values for Reachcode are not permitted." & vbCr & _
                "Use 'Edit Tools>Options' to adjust Area Event validation rules.", _
                MsgBoxStyle.Information, "HEM: Area Events")
                Exit Sub
            End If
            ' The Source_FeatureID dialog runs before the edit operation opens, and only when that
            ' option is on and the target has the field.
            If CalcSrcFeatID = True And pEvtFC.Fields.FindField("Source_FeatureID") > -1 Then
                Dim pfrmSrcFeatID As New frmSrcFeatID
                pfrmSrcFeatID.ShowDialog()
            End If

            m_pEditor.StartOperation()
            bOpen = True
            pFeat = pEvtFC.CreateFeature
            pFeat.Shape = m_Candidate.Feature.ShapeCopy
            ' Concatenating with "" turns a Nothing reach code into an empty string before it is
            ' stored.
            If pFeat.Fields.FindField("ReachCode") > -1 Then pFeat.Value(pFeat.Fields.FindField("ReachCode")) = sRch & ""
            ' CalcAttributes returns the new identifier, which is used for the selection
            ' afterwards.
            sPID = CalcAttributes(pFeat, sRch, "")
            pFeat.Store()
            m_pEditor.StopOperation("Create Area Event - Entire Waterbody")
            bOpen = False

            SelectNewFeature("Permanent_Identifier = '" & Replace(sPID, "'", "''") & "'", pEvtFC)
            GetAV().PartialRefresh(esriViewDrawPhase.esriViewGeography, Nothing, Nothing)

        Catch ex As COMException
            If bOpen Then m_pEditor.AbortOperation()
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            If bOpen Then m_pEditor.AbortOperation()
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

    ''' <summary>
    ''' Merges the two candidates' events into one event of the target class, with the attributes
    ''' of the event chosen in frmSelAtts; both originals are deleted.
    ''' </summary>
    Public Sub MergeEvents(ByVal sTarget As String, ByVal cCandidates As Collection, ByVal pApp As IApplication)
        Dim pEvtFC As IFeatureClass
        Dim pFeat1, pFeat2, pOrig, pNewFeat As IFeature
        Dim pGeom As IGeometry
        Dim pMTab As ITable
        Dim pQF As IQueryFilter
        Dim sPID As String
        Dim bOpen As Boolean = False
        Try
            If Not StartEditor(pApp) Then Exit Sub
            pEvtFC = GetTargetFC(sTarget)
            If pEvtFC Is Nothing Then Exit Sub
            ' Collection items are numbered from 1; only the first two candidates are merged, and
            ' with fewer than two the lookup raises an error that is caught below.
            pFeat1 = CType(cCandidates.Item(1), clsCandidate).Feature
            pFeat2 = CType(cCandidates.Item(2), clsCandidate).Feature

            Dim pfrmSelAtts As New frmSelAtts
            pfrmSelAtts.Feature1 = pFeat1
            pfrmSelAtts.Feature2 = pFeat2
            pfrmSelAtts.ShowDialog()
            ' Cancelling the attribute choice leaves before any edit.
            If Not pfrmSelAtts.m_bOK Then Exit Sub
            pOrig = pfrmSelAtts.SelectedFeat

            ' The union is built from shape copies and then simplified before it becomes the new
            ' event's shape.
            pGeom = CType(pFeat1.ShapeCopy, ITopologicalOperator).Union(pFeat2.ShapeCopy)
            Simplify(pGeom)

            m_pEditor.StartOperation()
            bOpen = True
            pNewFeat = pEvtFC.CreateFeature
            pNewFeat.Shape = pGeom
            sPID = UpdateAttributes(pNewFeat, pOrig, "MERGE")
            ' Measures apply only when the union is a polyline; area merges keep whatever
            ' UpdateAttributes set.
            If pGeom.GeometryType = esriGeometryType.esriGeometryPolyline Then MergeMeasures(pNewFeat, pFeat1, pFeat2)
            pNewFeat.Store()

            ' The merged event keeps the chosen event's identifier, so the other's reach rows are
            ' moved over to it.
            pMTab = GetMTabForEvtFC(pEvtFC)
            If Not pMTab Is Nothing Then
                pQF = New QueryFilter
                ' IIf picks whichever feature was not chosen, so only that feature's reach rows
                ' are moved to the new identifier.
                pQF.WhereClause = "Permanent_Identifier = '" & Replace(CStr(IIf(pOrig Is pFeat1, pFeat2, pFeat1).Value(pOrig.Fields.FindField("Permanent_Identifier"))), "'", "''") & "'"
                ' An update cursor rewrites each matching row in place.
                Dim pCur As ICursor = pMTab.Update(pQF, False)
                Dim pRow As IRow = pCur.NextRow
                Do Until pRow Is Nothing
                    pRow.Value(pRow.Fields.FindField("Permanent_Identifier")) = sPID
                    pCur.UpdateRow(pRow)
                    pRow = pCur.NextRow
                Loop
            End If
            ' Both originals are deleted, including the one whose attributes were chosen, inside
            ' the same operation as the creation.
            pFeat1.Delete()
            pFeat2.Delete()
            m_pEditor.StopOperation("Merge HEM Events")
            bOpen = False

            SelectNewFeature("Permanent_Identifier = '" & Replace(sPID, "'", "''") & "'", pEvtFC)
            GetAV().PartialRefresh(esriViewDrawPhase.esriViewGeography, Nothing, Nothing)

        Catch ex As COMException
            If bOpen Then m_pEditor.AbortOperation()
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            If bOpen Then m_pEditor.AbortOperation()
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

    ''' <summary>Deletes the event feature; Nothing means the event under update.</summary>
    Public Sub DeleteEvent(ByVal pApp As IApplication, ByVal pFeat As IFeature)
        Dim bOpen As Boolean = False
        Try
            ' When called with Nothing, the call falls back to the selected event; with neither,
            ' it does nothing.
            If pFeat Is Nothing Then
                If m_CandidateEvtSelect Is Nothing Then Exit Sub
                pFeat = m_CandidateEvtSelect.Feature
            End If
            If Not StartEditor(pApp) Then Exit Sub
            m_pEditor.StartOperation()
            bOpen = True
            ' Only the feature itself is deleted; reach rows are removed only by
            ' DeleteEventMultiple.
            pFeat.Delete()
            m_pEditor.StopOperation("Delete HEM Event")
            bOpen = False
            GetAV().PartialRefresh(esriViewDrawPhase.esriViewGeography, Nothing, Nothing)

        Catch ex As COMException
            If bOpen Then m_pEditor.AbortOperation()
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            If bOpen Then m_pEditor.AbortOperation()
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

    ''' <summary>Creates a point event in the edit target at each selected NHD point.</summary>
    Public Sub ImportSelectedNHDPoints(ByVal sWhich As String)
        Dim pLayer As IFeatureLayer
        Dim pCur As ICursor
        Dim pFeat As IFeature
        Dim pPt As IPoint
        Try
            pLayer = GetLayerFromTOC("NHDPOINT", "", Nothing)
            If pLayer Is Nothing Then Exit Sub
            ' A Nothing filter returns every selected feature of the layer.
            CType(pLayer, IFeatureSelection).SelectionSet.Search(Nothing, False, pCur)
            pFeat = pCur.NextRow
            Do Until pFeat Is Nothing
                pPt = pFeat.ShapeCopy
                ' The point is projected to the focus map's reference so that CreateEvent receives
                ' map coordinates, as clicks do.
                pPt.Project(CType(GetHEMApp.Document, IMxDocument).FocusMap.SpatialReference)
                ' Each point is a separate type 0 CreateEvent call, so each becomes its own edit
                ' and clears the flags again; the target is read from the Edit Target combo.
                CreateEvent(pPt.X, pPt.Y, mUCEditTarget.cboEditTarget.SelectedItem, GetHEMApp, 0, -1)
                pFeat = pCur.NextRow
            Loop

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

    ''' <summary>
    ''' Previews the re-located end (type 1 from, 2 to) of a sync event: the flags and the traced
    ''' line that Accept Match stores (StartLineFlag, EndLineFlag, PreviewPolyline).
    ''' </summary>
    Public Sub PreviewEvent(ByVal dX As Double, ByVal dY As Double, ByVal pApp As IApplication, ByVal iType As Integer, ByVal pEvent As SyncEvent)
        Try
            ' SuccessfulPreview starts False, so an early exit or a caught error reports a failed
            ' preview.
            pEvent.SuccessfulPreview = False
            If Not StartFlags(pApp) Then Exit Sub
            If iType = 1 Then
                ' A new start drops the previous traced line, so a line from an older start cannot
                ' be accepted with the new one.
                PreviewPolyline = Nothing
                pEvent.SuccessfulPreview = Not PlaceStartFlag(dX, dY, -1) Is Nothing
            ElseIf iType = 2 Then
                PreviewPolyline = TraceToEnd(dX, dY, -1)
                ' The preview succeeds only when a path was traced from StartLineFlag to the
                ' clicked end.
                pEvent.SuccessfulPreview = Not PreviewPolyline Is Nothing
            End If

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

#Region "Helpers"

    ''' <summary>Finds the editor and makes pApp the application the module routines work in.</summary>
    Private Function StartEditor(ByVal pApp As IApplication) As Boolean
        Dim pUID As New ESRI.ArcGIS.esriSystem.UID
        ' GetHEMApp is set first, because the module routines called later work through it.
        GetHEMApp = pApp
        pUID.Value = "{F8842F20-BB23-11D0-802B-0000F8037368}"
        ' The extension found for this class ID is taken as the editor; if none is found, the
        ' function returns False and the caller stops.
        m_pEditor = pApp.FindExtensionByCLSID(pUID)
        Return Not m_pEditor Is Nothing
    End Function

    ''' <summary>
    ''' Also finds the flowlines (the route workspace), the network flags and the search tolerance
    ''' flags snap within.
    ''' </summary>
    Private Function StartFlags(ByVal pApp As IApplication) As Boolean
        If Not StartEditor(pApp) Then Return False
        ' The flowline class is found in the table of contents; without it, no flag can be placed.
        m_pRtFC = GetFCFromTOC("ROUTE", "", pApp)
        If m_pRtFC Is Nothing Then
            MsgBox("No flowline featureclass found in map document.", MsgBoxStyle.Information, "HEM Error")
            Return False
        End If
        ' RouteWorkspace is set from the flowlines' workspace for the module routines that read
        ' it.
        RouteWorkspace = CType(m_pRtFC, IDataset).Workspace
        ' The network extension is found by name and used through its flags interface.
        m_pNAFlags = pApp.FindExtensionByName("Utility Network Analyst")
        ' The tolerance is re-read on every call, so a change in the document takes effect at the
        ' next click.
        m_dTol = CType(pApp.Document, IMxDocument).SearchTolerance
        Return True
    End Function

    ''' <summary>The target event class, when it is in the edit workspace.</summary>
    Private Function GetTargetFC(ByVal sTarget As String) As IFeatureClass
        ' The class is found in the table of contents under the name given as sTarget.
        Dim pFC As IFeatureClass = GetFCFromTOC("EVENT", sTarget, GetHEMApp)
        If pFC Is Nothing Then
            MsgBox("Event featureclass " & sTarget & " not found in map document.", MsgBoxStyle.Information, "HEM Error")
            Return Nothing
        End If
        If Not InEditWorkspace(pFC) Then Return Nothing
        Return pFC
    End Function

    ''' <summary>
    ''' Adds a message to the workspace check; callers simply stop when it returns False.
    ''' </summary>
    Private Function InEditWorkspace(ByVal pFC As IFeatureClass) As Boolean
        If IsInEditworkspace(pFC) Then Return True
        MsgBox("Event featureclass " & CType(pFC, IDataset).BrowseName & " is not in the edit workspace.", MsgBoxStyle.Information, "HEM Error")
        Return False
    End Function

    ''' <summary>Puts a flag on the flowline within the search tolerance of the point (MakeFlag) and adds it to the network's flags.</summary>
    Private Function PlaceFlag(ByVal dX As Double, ByVal dY As Double, ByVal iSymbol As Integer, ByVal dInMeas As Double) As clsEMFlag
        ' The click becomes a point in the focus map's spatial reference, which MakeFlag snaps to
        ' the nearest flowline within m_dTol.
        Dim pPoint As IPoint = New Point
        Dim pFlag As clsEMFlag
        pPoint.PutCoords(dX, dY)
        pPoint.SpatialReference = CType(GetHEMApp.Document, IMxDocument).FocusMap.SpatialReference
        pFlag = MakeFlag(m_pRtFC, pPoint, m_dTol, GetHEMApp, iSymbol, dInMeas)
        If pFlag Is Nothing Then
            ' A miss is reported on the status bar rather than in a dialog, so batch calls such as
            ' ImportSelectedNHDPoints are not interrupted.
            GetHEMApp.StatusBar.Message(0) = "No flowline within the search tolerance of X: " & dX & ",  Y: " & dY
            Return Nothing
        End If
        ' The flag is added to the network flags, not put in place of them; callers that need it
        ' alone clear the flags first.
        m_pNAFlags.AddEdgeFlag(pFlag)
        Return pFlag
    End Function

    ''' <summary>
    ''' A new line start drops the last line's graphics, flags and end, and places the start flag
    ''' (StartLineFlag, also returned; Nothing when no flowline is in reach).
    ''' </summary>
    Private Function PlaceStartFlag(ByVal dX As Double, ByVal dY As Double, ByVal dInMeas As Double) As clsEMFlag
        ' Graphics from the last line are removed, and its end flag is dropped, so TraceToEnd
        ' cannot reuse a stale end.
        ClearElements()
        EndLineFlag = Nothing
        StartLineFlag = PlaceFlag(dX, dY, 1, dInMeas)
        Return StartLineFlag
    End Function

    ''' <summary>Places the end flag and traces the path from the start flag to it (SolveNHDTrace Find Path).</summary>
    Private Function TraceToEnd(ByVal dX As Double, ByVal dY As Double, ByVal dInMeas As Double) As IPolyline
        If StartLineFlag Is Nothing Then
            MsgBox("Click the start point first.", MsgBoxStyle.Information, "HEM Event Tool")
            Return Nothing
        End If
        ' The flags are reset to the stored start plus the new end, which lets repeated end clicks
        ' reuse one start.
        m_pNAFlags.ClearFlags()
        m_pNAFlags.AddEdgeFlag(StartLineFlag)
        EndLineFlag = PlaceFlag(dX, dY, 2, dInMeas)
        If EndLineFlag Is Nothing Then Return Nothing
        ' Trace 1 finds the path between the two flags; its result is Nothing when no path was
        ' traced.
        Return SolveNHDTrace(1)
    End Function

    ''' <summary>Deletes the _M table rows of a multi-route event.</summary>
    Private Sub DeleteMRows(ByVal pFeat As IFeature)
        Dim pMTab As ITable = GetMTabForEvtFC(pFeat.Class)
        ' Classes with no _M table, or features with no identifier field, have no reach rows to
        ' remove.
        If pMTab Is Nothing Or pFeat.Fields.FindField("Permanent_Identifier") < 0 Then Exit Sub
        Dim pQF As IQueryFilter = New QueryFilter
        pQF.WhereClause = "Permanent_Identifier = '" & Replace(CStr(pFeat.Value(pFeat.Fields.FindField("Permanent_Identifier"))), "'", "''") & "'"
        ' Every row with the event's identifier is deleted in one call, inside the caller's edit
        ' operation.
        pMTab.DeleteSearchedRows(pQF)
    End Sub

    ''' <summary>
    ''' The measures of the two parts of a split line event: the split flag's measure ends the part
    ''' that keeps the from end's measure (pOrig, shape pPart1 after the split) and starts the other.
    ''' </summary>
    Private Sub SplitMeasures(ByVal pOrig As IFeature, ByVal pNewFeat As IFeature, ByVal pPart1 As ICurve, ByVal pFlag As clsEMFlag)
        Dim sF, sT As String
        Dim dF, dT, dM, d1 As Double
        ' Multi-route classes store F and T reach codes; single-route classes store one ReachCode,
        ' used here for both ends.
        Dim bMulti As Boolean = IsMultiEvent(pOrig.Class)
        If bMulti Then
            sF = pOrig.Value(pOrig.Fields.FindField("FReachCode"))
            sT = pOrig.Value(pOrig.Fields.FindField("TReachCode"))
        Else
            sF = pOrig.Value(pOrig.Fields.FindField("ReachCode"))
            sT = sF
        End If
        dF = pOrig.Value(pOrig.Fields.FindField("FMeasure"))
        dT = pOrig.Value(pOrig.Fields.FindField("TMeasure"))
        ' The flag's measure becomes the shared boundary between the two parts.
        dM = pFlag.GetPointMeas

        If sF = sT Then
            ' On one reach: the part whose start measure is nearer FMeasure runs FMeasure to the split.
            d1 = GetMeasureAtPoint(GetHEMRouteGeometry(sF, m_pRtFC), pPart1.FromPoint)
            If Math.Abs(d1 - dF) <= Math.Abs(d1 - dT) Then
                SetMeasures(pOrig, bMulti, sF, dF, sF, dM)
                SetMeasures(pNewFeat, bMulti, sF, dM, sF, dT)
            Else
                SetMeasures(pOrig, bMulti, sF, dM, sF, dT)
                SetMeasures(pNewFeat, bMulti, sF, dF, sF, dM)
            End If
        Else
            ' Across reaches the event runs from its F reach to its T reach.
            SetMeasures(pOrig, bMulti, sF, dF, pFlag.Route, dM)
            SetMeasures(pNewFeat, bMulti, pFlag.Route, dM, sT, dT)
        End If
    End Sub

    ''' <summary>The merged line event runs from the lower start to the higher end on one reach,
    ''' or from the first event's F reach to the second's T reach (the first ends where the second starts).</summary>
    Private Sub MergeMeasures(ByVal pNewFeat As IFeature, ByVal pFeat1 As IFeature, ByVal pFeat2 As IFeature)
        ' Field names come from pFeat1's class and are applied to both features.
        Dim bMulti As Boolean = IsMultiEvent(pFeat1.Class)
        Dim sFld As String = IIf(bMulti, "FReachCode", "ReachCode")
        Dim sTFld As String = IIf(bMulti, "TReachCode", "ReachCode")
        Dim pFirst, pSecond As IFeature
        ' pFeat1 comes first when its end touches pFeat2's start within tolerance; in every other
        ' case pFeat2 is taken as first.
        If CType(CType(pFeat1.Shape, IPolyline).ToPoint, IProximityOperator).ReturnDistance(CType(pFeat2.Shape, IPolyline).FromPoint) <= m_dTol Then
            pFirst = pFeat1
            pSecond = pFeat2
        Else
            pFirst = pFeat2
            pSecond = pFeat1
        End If
        Dim sF As String = pFirst.Value(pFirst.Fields.FindField(sFld))
        Dim sT As String = pSecond.Value(pSecond.Fields.FindField(sTFld))
        ' When all reach codes agree, the events share one reach: 10–40 and 40–75 merge into
        ' 10–75.
        If sF = sT And pFirst.Value(pFirst.Fields.FindField(sTFld)) = sF And pSecond.Value(pSecond.Fields.FindField(sFld)) = sF Then
            SetMeasures(pNewFeat, bMulti, sF, Math.Min(CDbl(pFeat1.Value(pFeat1.Fields.FindField("FMeasure"))), CDbl(pFeat2.Value(pFeat2.Fields.FindField("FMeasure")))), _
                        sF, Math.Max(CDbl(pFeat1.Value(pFeat1.Fields.FindField("TMeasure"))), CDbl(pFeat2.Value(pFeat2.Fields.FindField("TMeasure")))))
        Else
            ' Across reaches the merged event takes the first event's start and the second event's
            ' end.
            SetMeasures(pNewFeat, bMulti, sF, pFirst.Value(pFirst.Fields.FindField("FMeasure")), sT, pSecond.Value(pSecond.Fields.FindField("TMeasure")))
        End If
    End Sub

    ''' <summary>
    ''' Writes the reach codes that suit the class and then both measures; storing is left to the
    ''' caller.
    ''' </summary>
    Private Sub SetMeasures(ByVal pFeat As IFeature, ByVal bMulti As Boolean, ByVal sF As String, ByVal dF As Double, ByVal sT As String, ByVal dT As Double)
        If bMulti Then
            pFeat.Value(pFeat.Fields.FindField("FReachCode")) = sF
            pFeat.Value(pFeat.Fields.FindField("TReachCode")) = sT
        Else
            pFeat.Value(pFeat.Fields.FindField("ReachCode")) = sF
        End If
        pFeat.Value(pFeat.Fields.FindField("FMeasure")) = dF
        pFeat.Value(pFeat.Fields.FindField("TMeasure")) = dT
    End Sub

#End Region

End Class
