' A pick list of candidate features that the user narrows to one or more choices, flashes or zooms
' to on the map, and then commits. Callers fill m_Coll, set CandidateType, CurrentTarget and the
' OK button caption, then call LoadList. As the selection changes,
' lstCandidates_SelectedIndexChanged copies the chosen candidates into the shared variables
' m_Candidate, m_CandidateEvtSelect or m_MultiSelColl and flashes them. SelCandidate, run from OK
' or a double-click, branches first on the OK caption and then on CandidateType, and passes those
' variables to PointEvents or to map selection commands. Cancel clears the same variables and sets
' m_bOK to False.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.DataSourcesFile
Public Class frmCandidates
    ''' <summary>
    ''' A 1-based Collection of clsCandidate objects in the same order as the list items, so list
    ''' index i maps to m_Coll.Item(i + 1).
    ''' </summary>
    Public m_Coll As Collection 'Collection of Candidates
    ''' <summary>
    ''' Rebuilt from scratch on every selection change for the multi-select candidate types; it is
    ''' what Copy, Delete, Merge, the area and create branches and the zoom union read.
    ''' </summary>
    Public m_MultiSelColl As Collection  'Collection of Feature Candidates that are selected with multiple-select
    ''' <summary>
    ''' Set to True by SelCandidate as soon as at least one item is selected, before any branch
    ''' runs, and set to False only by Cancel.
    ''' </summary>
    Public m_bOK As Boolean 'True if Candidate feature selected
    ''' <summary>
    ''' Compared against fixed strings such as "ROUTE", "EVENT_MERGE" or "CREATE_LINE" to choose
    ''' which shared variable a selection fills and how flash, zoom and OK behave.
    ''' </summary>
    Dim m_CandidateType As String
    ''' <summary>
    ''' Passed unchanged as the target argument to the copy, entire-area and merge calls on
    ''' PointEvents.
    ''' </summary>
    Dim m_pCurrTarget As String

    Private Sub frmCandidates_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Add code to form load event if desired
    End Sub

    ''' <summary>
    ''' Fills the list from m_Coll, widens the form for long descriptions and preselects the first
    ''' "FROM" entry. CandidateType and m_Coll must be set before this is called, because the
    ''' preselection raises SelectedIndexChanged, which reads both.
    ''' </summary>
    Sub LoadList()
        Try
            lstCandidates.Items.Clear()

            Dim vText As String
            Dim lMaxStrlen As Integer = 0
            Dim lOld As Integer
            Dim pCand As clsCandidate
            Dim k As Long

            ' Tracks the longest description while adding items, so the width check below uses the
            ' longest text.
            For k = 1 To m_Coll.Count
                pCand = m_Coll.Item(k)
                lstCandidates.Items.Add(pCand.Desc)

                vText = pCand.Desc
                If vText.Length > lMaxStrlen Then
                    lMaxStrlen = vText.Length
                End If
            Next

            'Check to see how wide the listbox needs to be
            Const FontWidth As Double = 5.8
            ' The width grows only when the estimated text width passes 362. Example: 63
            ' characters gives 365.4, so Width becomes 378; 62 characters gives 359.6 and the
            ' width is left as it is.
            If lMaxStrlen * FontWidth > 362 Then
                Width = lMaxStrlen * 6
            End If

            Dim i As Integer
            lOld = -1

            Dim MultiCandColl As New Collection
            Dim lstItem As String
            ' Walks the list in display order and stops at the first match, so only one "FROM"
            ' item is ever preselected.
            For i = 0 To lstCandidates.Items.Count - 1
                lstItem = lstCandidates.Items(i)

                If Strings.Left(lstItem, 4) = "FROM" Then
                    ' Setting SelectedIndex raises SelectedIndexChanged, which fills the shared
                    ' candidate variables and flashes the item without a click.
                    lstCandidates.SelectedIndex = i
                    Exit For
                End If
            Next
        Catch ex As System.Runtime.InteropServices.COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Only when the OK caption is not "Create" is the tool found on the command bar by the
        ' name "HEM_Event_Select" made current again. Any failure there is ignored, so Cancel
        ' still clears the state below.
        Try
            'Reset Tool for Events if returning to Event Select Tool
            If cmdOK.Text <> "Create" Then
                Dim pCommTB As ICommandItem
                pCommTB = Application.Document.CommandBars.Find("HEM_Event_Select", False, False)
                Application.CurrentTool = pCommTB
            End If
        Catch ex As Exception
            'user was in another tool when they clicked cancel in candidate form.
        End Try
        ' Clears the result flag and all three shared selections, so a caller that reads them
        ' after the form hides sees no candidate.
        m_bOK = False
        m_Candidate = Nothing
        m_MultiSelColl = Nothing
        m_CandidateEvtSelect = Nothing
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Flashes whatever the current candidate type has stored. Route and partial-area types use
    ''' m_Candidate, and the four multi-select event types flash every member of m_MultiSelColl when
    ''' something is selected. Any other type flashes m_CandidateEvtSelect.
    ''' </summary>
    Private Sub cmdFlashFeat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFlashFeat.Click

        Try
            Dim pCand As clsCandidate
            Dim i As Integer
            If CandidateType = "ROUTE" Or CandidateType = "EVENT_AREA_PARTIAL" Then
                pCand = m_Candidate
                If pCand IsNot Nothing Then
                    FlashCandidate(pCand)
                End If
            ElseIf (CandidateType = "EVENT_MERGE" Or CandidateType = "EVENT_AREA_ENTIRE" Or CandidateType = "EVENT_DELETE" Or CandidateType = "EVENT_COPY") And lstCandidates.SelectedItems.Count > 0 Then
                ' Each candidate flashes in turn, so with n selected the total delay is about n
                ' times two 100 ms pauses.
                For i = 1 To m_MultiSelColl.Count
                    pCand = m_MultiSelColl.Item(i)
                    FlashCandidate(pCand)
                Next
            Else
                ' A Nothing check guards this branch and the single-candidate branch because the
                ' variable stays empty until a list click or selection change fills it.
                pCand = m_CandidateEvtSelect
                If pCand IsNot Nothing Then
                    FlashCandidate(pCand)
                End If
            End If

        Catch ex As System.Runtime.InteropServices.COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' The target value handed through to the PointEvents copy, create and merge calls. It is
    ''' stored as set and not checked.
    ''' </summary>
    Public Property CurrentTarget() As String
        Get
            Return m_pCurrTarget
        End Get
        Set(ByVal Value As String)
            m_pCurrTarget = Value
        End Set
    End Property

    ''' <summary>
    ''' The mode string that every list, flash, zoom and OK handler branches on. Values the Select
    ''' Case blocks don't name fall to the m_CandidateEvtSelect path.
    ''' </summary>
    Public Property CandidateType() As String
        Get
            Return m_CandidateType
        End Get
        Set(ByVal Value As String)
            m_CandidateType = Value
        End Set
    End Property

    ''' <summary>
    ''' Takes an untyped candidate and reads Point and Feature late-bound, so any object exposing
    ''' those members works. The optional point is flashed first, then the feature's shape.
    ''' </summary>
    Private Sub FlashCandidate(ByVal pInCand As Object)
        Try
            Dim pFeat As IFeature
            Dim pSym As ISymbol
            pSym = New SimpleMarkerSymbol()
            ' NotXOrPen inverts pixels, so drawing the same shape an even number of times puts the
            ' screen back as it was. This is why Flash is called with 2 repetitions.
            pSym.ROP2 = esriRasterOpCode.esriROPNotXOrPen

            If pInCand.Point IsNot Nothing Then
                Flash(pInCand.Point, pSym, 2, 100)
            End If

            ' A red line, circle marker or red fill is chosen by geometry type. Any other type
            ' keeps the marker symbol made above.
            pFeat = pInCand.Feature

            'Highlight candidate feature
            If pFeat.Shape.GeometryType = esriGeometryType.esriGeometryPolyline Then
                pSym = MakeLineSym(RGB(255, 0, 0), 5)
                pSym.ROP2 = esriRasterOpCode.esriROPNotXOrPen
            ElseIf pFeat.Shape.GeometryType = esriGeometryType.esriGeometryPoint Then
                pSym = MakeMarkerSym(esriSimpleMarkerStyle.esriSMSCircle)
                pSym.ROP2 = esriRasterOpCode.esriROPNotXOrPen
            ElseIf pFeat.Shape.GeometryType = esriGeometryType.esriGeometryPolygon Then
                pSym = MakeFillSym(RGB(255, 0, 0))
                pSym.ROP2 = esriRasterOpCode.esriROPNotXOrPen
            End If

            ' With 2 times and 100 ms, the shape is drawn after 100 ms and erased by the second
            ' XOR draw 100 ms later, so it shows for about a tenth of a second.
            Flash(pFeat.Shape, pSym, 2, 100)
        Catch ex As System.Runtime.InteropServices.COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Draws the geometry lTimes times with the given symbol straight onto the map window, pausing
    ''' lMillisecs before each draw.
    ''' </summary>
    Private Sub Flash(ByVal pGeom As IGeometry, ByVal pSym As ISymbol, ByVal lTimes As Long, ByVal lMillisecs As Long)
        Try
            'Flash the feature
            Dim pMap As IMap
            Dim pGeomN As IGeometry
            Dim kk As Long
            pMap = GetAV()

            ' Projects a clone so that the feature's own shape is not moved into the map's spatial
            ' reference.
            pGeomN = Clone(pGeom)
            ' Without projecting, a feature stored in another coordinate system would be drawn at
            ' the wrong place on screen.
            pGeomN.Project(pMap.SpatialReference)
            For kk = 1 To lTimes
                ' The pause comes before each draw, so the last XOR draw ends the flash with no
                ' trailing wait.
                System.Threading.Thread.Sleep(CInt(lMillisecs))
                Dim pScreenDisplay As IScreenDisplay
                pScreenDisplay = GetAV.ScreenDisplay
                ' No screen cache is used, so the symbol is drawn directly to the window and is
                ' not kept when the map redraws.
                pScreenDisplay.StartDrawing(pScreenDisplay.hDC, CShort(esriScreenCache.esriNoScreenCache))
                pScreenDisplay.SetSymbol(pSym)
                ' Polylines and polygons need their own draw calls. Every other geometry type is
                ' sent to DrawPoint.
                If pGeomN.GeometryType = esriGeometryType.esriGeometryPolyline Then
                    pScreenDisplay.DrawPolyline(pGeomN)
                ElseIf pGeomN.GeometryType = esriGeometryType.esriGeometryPolygon Then
                    pScreenDisplay.DrawPolygon(pGeomN)
                Else
                    pScreenDisplay.DrawPoint(pGeomN)
                End If
                pScreenDisplay.FinishDrawing()
                pScreenDisplay = Nothing
            Next

        Catch ex As System.Runtime.InteropServices.COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' The form is hidden before SelCandidate runs, so any message or command it starts appears
    ''' without the candidate list in front of it.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            Me.Hide()
            SelCandidate()
        Catch ex As System.Runtime.InteropServices.COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Commits the selection. It branches first on the OK button caption and then on CandidateType,
    ''' using the shared variables that the list handlers filled. With nothing selected it only
    ''' shows a message.
    ''' </summary>
    Private Sub SelCandidate()
        Try
            Dim strError As String
            Dim pointEventCopyMult, pointDelMult, pointAreaEvent As PointEvents
            ' Every branch below depends on at least one selected list item; m_bOK is raised
            ' before the branch-specific checks, so it stays True even if a branch exits early.
            If lstCandidates.SelectedItems.Count > 0 Then
                m_bOK = True

                If cmdOK.Text = "Copy" Then
                    'Copy created point event to a target route (event or Route)
                    pointEventCopyMult = New PointEvents
                    ' m_MultiSelColl comes from the last SelectedIndexChanged call for the
                    ' multi-select types.
                    pointEventCopyMult.CopyEventMultiple(CurrentTarget, m_MultiSelColl, GetHEMApp)

                ElseIf cmdOK.Text = "Delete" Then
                    pointDelMult = New PointEvents
                    pointDelMult.DeleteEventMultiple(GetHEMApp, m_MultiSelColl)

                ElseIf cmdOK.Text = "Create" Then
                    ' Entire-area creation works on all selected candidates. Partial-area creation
                    ' only validates and records the single m_Candidate for code elsewhere to
                    ' finish.
                    If CandidateType = "EVENT_AREA_ENTIRE" Then
                        pointAreaEvent = New PointEvents
                        pointAreaEvent.CreateEntireAreaEventMultiple(CurrentTarget, m_MultiSelColl, GetHEMApp)

                    ElseIf CandidateType = "EVENT_AREA_PARTIAL" Then
                        ' Unless blank reach codes are allowed, a route that is empty or only
                        ' spaces stops here with a message and leaves SelEventComplete unchanged.
                        If AllowNullBlankReach = False Then
                            If Trim(m_Candidate.Route) = "" Then
                                Me.Hide()
                                MsgBox("Null or Blank values for Reachcode are not permitted." & vbCr & "Use Edit 'Tools>Options' to adjust Area Event validation rules.", MsgBoxStyle.Information, "HEM: Area Events")
                                Exit Sub
                            End If
                        End If
                        ' Flags the selection step as done and shows the chosen reach code on the
                        ' application status bar.
                        SelEventComplete = True
                        strError = "Current Waterbody Reachcode: " & m_Candidate.Route
                        GetHEMApp.StatusBar.Message(0) = strError

                    ElseIf CandidateType = "CREATE_LINE" Then
                        'select raw or burned linestring based on m_MultiSelColl (reach/reach and measure range)
                        Dim sLineFilter As String
                        ' Builds a SQL IN list from every selected candidate's Route, doubling
                        ' single quotes so a value can't end the literal early. Example: routes
                        ' 0101 and O'K give "REACHCODE in ('0101','O''K')".
                        sLineFilter = ""
                        Dim i As Integer
                        For i = 1 To m_MultiSelColl.Count
                            Dim pCandTemp As clsCandidate
                            pCandTemp = m_MultiSelColl.Item(i)

                            sLineFilter = sLineFilter & "'" & Replace(pCandTemp.Route, "'", "''") & "',"
                        Next
                        ' Left drops the trailing comma. With an empty collection the length would
                        ' be -1, Left would throw, and the generic handler would show the error.
                        sLineFilter = "REACHCODE in (" & Strings.Left(sLineFilter, sLineFilter.Length - 1) & ")"

                        'Select Linestrings (Select By Attribute or by location could be used too)

                        Dim pFlayer As IFeatureLayer
                        ' The filter is applied to the layer found in the table of contents under
                        ' "ROUTE".
                        pFlayer = GetLayerFromTOC("ROUTE", "", Nothing)

                        Dim pActiveView As IActiveView
                        ' The layer is used through its IFeatureSelection interface so a query
                        ' filter can change its selection.
                        Dim pFeatSelection As IFeatureSelection = pFlayer
                        Dim pQfilter As IQueryFilter = New QueryFilter()
                        pQfilter.WhereClause = sLineFilter
                        Dim pMxDoc As IMxDocument
                        pMxDoc = Application.Document
                        pActiveView = pMxDoc.FocusMap

                        pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeoSelection, Nothing, Nothing)
                        ' esriSelectionResultAnd keeps only features that are already selected and
                        ' also match the reach codes, so the existing selection narrows the
                        ' result.
                        pFeatSelection.SelectFeatures(pQfilter, esriSelectionResultEnum.esriSelectionResultAnd, False)
                        pActiveView.Refresh()
                        pActiveView.ContentsChanged()

                        ' Output reports are turned off only while the command below runs, and
                        ' turned back on after it returns.
                        SuppressOutputReports = True
                        Me.Hide()
                        ' Lets the hidden form disappear from the screen before the command
                        ' starts.
                        System.Windows.Forms.Application.DoEvents()

                        Dim pUID As IUID = New UID()
                        ' The command is looked up by this fixed class identifier and run as if it
                        ' were picked from a toolbar.
                        pUID.Value = "{0df50762-0a0a-422e-9425-6e7969abdef9}"
                        Dim pCommTB As ICommandItem = Application.Document.CommandBars.Find(pUID, False, False)
                        pCommTB.Execute()
                        SuppressOutputReports = False
                    ElseIf CandidateType = "CREATE_POINT" Then
                        'select raw or burned linepoints based on m_MultiSelColl (reach/reach and identity)
                        Dim sPointFilter As String
                        sPointFilter = ""
                        Dim i As Integer
                        For i = 1 To m_MultiSelColl.Count
                            Dim pCandTemp As clsCandidate
                            pCandTemp = m_MultiSelColl.Item(i)

                            sPointFilter = sPointFilter & "'" & Replace(pCandTemp.Route, "'", "''") & "',"
                        Next
                        sPointFilter = "REACHCODE in (" & Strings.Left(sPointFilter, sPointFilter.Length - 1) & ")"

                        'Select points (Select By Attribute or by location could be used too)

                        Dim pFlayer As IFeatureLayer
                        ' Same reach-code filter as the line branch, applied to the layer found
                        ' under "NHDPOINT" instead.
                        pFlayer = GetLayerFromTOC("NHDPOINT", "", Nothing)

                        Dim pActiveView As IActiveView
                        Dim pFeatSelection As IFeatureSelection = pFlayer
                        Dim pQfilter As IQueryFilter = New QueryFilter()
                        pQfilter.WhereClause = sPointFilter
                        Dim pMxDoc As IMxDocument
                        pMxDoc = Application.Document
                        pActiveView = pMxDoc.FocusMap

                        pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeoSelection, Nothing, Nothing)
                        pFeatSelection.SelectFeatures(pQfilter, esriSelectionResultEnum.esriSelectionResultAnd, False)
                        pActiveView.Refresh()
                        pActiveView.ContentsChanged()
                        Dim pPointEvents As PointEvents

                        SuppressOutputReports = True
                        Me.Hide()
                        System.Windows.Forms.Application.DoEvents()

                        pPointEvents = New PointEvents
                        ' Imports the points just selected by the filter, passing "all", then
                        ' returns without the final Hide.
                        pPointEvents.ImportSelectedNHDPoints("all")
                        Exit Sub
                    End If
                ElseIf cmdOK.Text = "Update" Then
                    ' Area updates check the reach code of m_CandidateEvtSelect and run
                    ' UpdateAreaEvent at once. Every other update type only marks the selection
                    ' complete.
                    If CandidateType = "EVENT_UPDATE_AREA" Then
                        SelEventComplete = False
                        If AllowNullBlankReach = False Then
                            If Trim(m_CandidateEvtSelect.Route) = "" Then
                                Me.Hide()
                                MsgBox("Null or Blank values for Reachcode are not permitted." & vbCr & "Use Edit 'Tools>Options' to adjust Area Event validation rules.", MsgBoxStyle.Information, "HEM: Area Events")
                                Exit Sub
                            End If
                        End If
                        Me.Hide()
                        UpdateAreaEvent()
                    Else
                        ' Leaves the update itself to code that reads SelEventComplete after the
                        ' form hides.
                        SelEventComplete = True
                    End If

                ElseIf cmdOK.Text = "Merge" Then
                    ' Merge needs exactly two selected items. One or three or more show a message
                    ' and return without merging.
                    If lstCandidates.SelectedItems.Count > 2 Then
                        MsgBox("Can only select two events to Merge.", MsgBoxStyle.Information, "HEM: Merge Events")
                        Exit Sub
                    ElseIf lstCandidates.SelectedItems.Count < 2 Then
                        MsgBox("Must select two events to Merge.", MsgBoxStyle.Information, "HEM: Merge Events")
                        Exit Sub
                    End If
                    Dim pMergeEvents As PointEvents
                    Me.Hide()
                    ' The form is hidden and repainted away before the merge runs, and the method
                    ' returns straight after it.
                    System.Windows.Forms.Application.DoEvents()

                    pMergeEvents = New PointEvents
                    pMergeEvents.MergeEvents(CurrentTarget, m_MultiSelColl, GetHEMApp)
                    Exit Sub

                ElseIf cmdOK.Text = "Split" Then
                    ' Split only marks the selection complete. The final Hide below closes the
                    ' form.
                    SelEventComplete = True

                End If

                ' Shared exit for the branches that did not return early.
                Me.Hide()
                Exit Sub
            Else
                ' Reached only with no list item selected. The form and all shared variables are
                ' left as they are.
                MsgBox("You must select one candidate.", MsgBoxStyle.Information, "HEM Tools")
                Exit Sub
            End If

        Catch ex As System.Runtime.InteropServices.COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Records the clicked candidate for the single-select types. In a multi-select list
    ''' SelectedIndex is the lowest selected index, so one clicked item does not always map to
    ''' m_Candidate.
    ''' </summary>
    Private Sub lstCandidates_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCandidates.Click

        Try
            If lstCandidates.SelectedItems.Count > 0 Then
                Select Case CandidateType
                    Case "ROUTE"
                        ' SelectedIndex is 0-based and the Collection is 1-based, hence the + 1.
                        m_Candidate = m_Coll.Item(lstCandidates.SelectedIndex + 1)
                    ' Merge is left to SelectedIndexChanged, which builds the full multi-select
                    ' collection.
                    Case "EVENT_MERGE"
                    Case "EVENT_AREA_ENTIRE"
                        m_Candidate = m_Coll.Item(lstCandidates.SelectedIndex + 1)
                    Case "EVENT_AREA_PARTIAL"
                        m_Candidate = m_Coll.Item(lstCandidates.SelectedIndex + 1)
                    Case Else
                        ' Every type not named above is stored in m_CandidateEvtSelect, which the
                        ' update, split and fallback flash and zoom paths read.
                        m_CandidateEvtSelect = m_Coll.Item(lstCandidates.SelectedIndex + 1)
                End Select
            End If

        Catch ex As System.Runtime.InteropServices.COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' A double-click commits the selection the same way as OK, except for Merge, which needs two
    ''' items and the OK button.
    ''' </summary>
    Private Sub lstCandidates_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCandidates.DoubleClick
        If CandidateType = "EVENT_MERGE" Then
            'user must make final selection for Merge Events with OK button.
            Exit Sub
        Else
            ' Unlike OK, the form is not hidden first, so SelCandidate's own Hide calls close it.
            SelCandidate()
        End If
    End Sub

    ''' <summary>
    ''' Keeps the shared candidate variables in step with the list selection and flashes the result
    ''' each time the selection changes, including the preselection made by LoadList.
    ''' </summary>
    Private Sub lstCandidates_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCandidates.SelectedIndexChanged
        'Select/Flash Candidate Features based on list item selection
        Try
            ' Clearing the selection leaves the earlier candidate variables untouched.
            If lstCandidates.SelectedItems.Count > 0 Then
                Select Case CandidateType
                    Case "ROUTE"
                        m_Candidate = m_Coll.Item(lstCandidates.SelectedIndex + 1)
                        cmdFlashFeat_Click(lstCandidates, Nothing)
                    Case "EVENT_AREA_ENTIRE"
                        ' Every multi-select case rebuilds the collection from the currently
                        ' selected items, so items that are deselected drop out.
                        m_MultiSelColl = New Collection
                        'Multi-select
                        Dim iAreaEvent As Integer
                        For iAreaEvent = 0 To lstCandidates.SelectedItems.Count - 1
                            ' Maps each selected item back to m_Coll through its text. IndexOf
                            ' returns the first match, so two candidates with the same description
                            ' both resolve to the first one. m_Candidate ends up as the last
                            ' selected item.
                            m_Candidate = m_Coll.Item(lstCandidates.Items.IndexOf(lstCandidates.SelectedItems(iAreaEvent)) + 1)
                            m_MultiSelColl.Add(m_Candidate)
                        Next
                        cmdFlashFeat_Click(lstCandidates, Nothing)
                    Case "EVENT_AREA_PARTIAL"
                        m_Candidate = m_Coll.Item(lstCandidates.SelectedIndex + 1)
                        cmdFlashFeat_Click(lstCandidates, Nothing)
                    Case "EVENT_MERGE"
                        m_MultiSelColl = New Collection
                        Dim iMerge As Integer
                        For iMerge = 0 To lstCandidates.SelectedItems.Count - 1
                            m_Candidate = m_Coll.Item(lstCandidates.Items.IndexOf(lstCandidates.SelectedItems(iMerge)) + 1)
                            m_MultiSelColl.Add(m_Candidate)
                        Next
                        cmdFlashFeat_Click(lstCandidates, Nothing)
                    Case "EVENT_COPY"
                        m_MultiSelColl = New Collection
                        'Multi-select 
                        Dim iCopy As Integer
                        For iCopy = 0 To lstCandidates.SelectedItems.Count - 1
                            m_Candidate = m_Coll.Item(lstCandidates.Items.IndexOf(lstCandidates.SelectedItems(iCopy)) + 1)
                            m_MultiSelColl.Add(m_Candidate)
                        Next
                        cmdFlashFeat_Click(lstCandidates, Nothing)
                    Case "EVENT_DELETE"
                        m_MultiSelColl = New Collection
                        'Multi-select for Delete
                        Dim iDelete As Integer

                        For iDelete = 0 To lstCandidates.SelectedItems.Count - 1
                            m_Candidate = m_Coll.Item(lstCandidates.Items.IndexOf(lstCandidates.SelectedItems(iDelete)) + 1)
                            m_MultiSelColl.Add(m_Candidate)
                        Next
                        cmdFlashFeat_Click(lstCandidates, Nothing)
                    Case "CREATE_LINE"
                        m_MultiSelColl = New Collection
                        'Multi-select 
                        Dim iLine As Integer
                        For iLine = 0 To lstCandidates.SelectedItems.Count - 1
                            m_Candidate = m_Coll.Item(lstCandidates.Items.IndexOf(lstCandidates.SelectedItems(iLine)) + 1)
                            m_MultiSelColl.Add(m_Candidate)
                        Next
                        cmdFlashFeat_Click(lstCandidates, Nothing)

                    Case "CREATE_POINT"
                        m_MultiSelColl = New Collection
                        'Multi-select 
                        Dim iPoint As Integer
                        For iPoint = 0 To lstCandidates.SelectedItems.Count - 1
                            m_Candidate = m_Coll.Item(lstCandidates.Items.IndexOf(lstCandidates.SelectedItems(iPoint)) + 1)
                            m_MultiSelColl.Add(m_Candidate)
                        Next
                        cmdFlashFeat_Click(lstCandidates, Nothing)

                    ' Single-select event types only store the candidate and flash it.
                    Case Else
                        m_CandidateEvtSelect = m_Coll.Item(lstCandidates.SelectedIndex + 1)
                        cmdFlashFeat_Click(lstCandidates, Nothing)
                End Select

            End If
        Catch ex As System.Runtime.InteropServices.COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Zooms the map to the selected candidates and flashes them. For multi-select types the shapes
    ''' of all selected features are joined into one geometry first.
    ''' </summary>
    Private Sub cmdZoomTo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdZoomTo.Click
        Try
            Dim pGeom As IGeometry, pEnv As IEnvelope
            Dim pFeat As IFeature, pTopoOp As ITopologicalOperator, pUnionedGeom As IGeometry
            Dim pCand As clsCandidate 'pFeature candidate object
            Dim k As Integer
            Dim pMxDoc As IMxDocument

            ' Stops with a message when nothing is selected, because the shared candidate
            ' variables may still hold an earlier choice.
            If lstCandidates.SelectedItems.Count = 0 Then
                MsgBox("Must have a feature selected in the Candidate window.", MsgBoxStyle.Information, "HEM Tools")
                Exit Sub
            End If

            pMxDoc = GetHEMApp.Document

            ' Route and partial-area types zoom to the single m_Candidate. ShapeCopy is used so
            ' the feature's stored shape is never changed.
            If CandidateType = "ROUTE" Or CandidateType = "EVENT_AREA_PARTIAL" Then
                pCand = m_Candidate
                pFeat = pCand.Feature
                pGeom = pFeat.ShapeCopy
            ElseIf CandidateType = "EVENT_AREA_ENTIRE" Or CandidateType = "EVENT_COPY" Or CandidateType = "EVENT_DELETE" Then
                ' With one selected item its shape is used directly, so no union is needed.
                If m_MultiSelColl.Count = 1 Then
                    pCand = m_MultiSelColl.Item(1)
                    pGeom = pCand.Feature.ShapeCopy
                Else
                    ' Unions are chained: with A, B and C selected, the operator starts as A,
                    ' pGeom becomes A∪B, and pGeom then becomes (A∪B)∪C.
                    For k = 1 To m_MultiSelColl.Count
                        pCand = m_MultiSelColl.Item(k)
                        If k = 1 Then
                            pUnionedGeom = pCand.Feature.ShapeCopy
                            pTopoOp = pUnionedGeom
                        Else
                            ' A failed union is swallowed. pGeom keeps its previous value and
                            ' becomes the next operator.
                            Try
                                pGeom = pTopoOp.Union(pCand.Feature.ShapeCopy)
                            Catch

                            End Try
                            ' The running union becomes the operator for the next feature.
                            pTopoOp = pGeom
                        End If
                    Next
                End If
            ElseIf CandidateType = "EVENT_MERGE" Then
                ' Merge seeds pGeom with the first shape, so a single selected item still has a
                ' geometry to zoom to.
                For k = 1 To m_MultiSelColl.Count
                    pCand = m_MultiSelColl.Item(k)
                    If k = 1 Then
                        pUnionedGeom = pCand.Feature.ShapeCopy
                        pTopoOp = pUnionedGeom
                        pGeom = pUnionedGeom
                    Else
                        Try
                            pGeom = pTopoOp.Union(pCand.Feature.ShapeCopy)
                        Catch

                        End Try

                        pTopoOp = pGeom
                    End If
                Next
            Else
                ' Every other type zooms to m_CandidateEvtSelect.
                pCand = m_CandidateEvtSelect
                pFeat = pCand.Feature
                pGeom = pFeat.ShapeCopy
            End If

            ' Zoom and flash run only when a geometry was produced. After zooming the features are
            ' flashed at their new screen positions.
            If Not pGeom Is Nothing Then
                ZoomToGeom(pGeom)
                cmdFlashFeat_Click(lstCandidates, Nothing)
            End If
            ' Releases the COM references held by the local variables before the method returns.
            pUnionedGeom = Nothing
            pEnv = Nothing
            pTopoOp = Nothing
            pFeat = Nothing
            pMxDoc = Nothing
            pGeom = Nothing
            pCand = Nothing

        Catch ex As System.Runtime.InteropServices.COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try
    End Sub

End Class
