' Moves an event line from its original flowline placement onto new flowlines, using two
' clsSyncPoint objects that give each end's new reach code and measure. GetNewPolyline is the
' entry point, and the caller must set FlowlineFC, OrigEvtPolyline and both sync points before
' calling it. When both ends share a reach code, one route segment is cut between their measures.
' Otherwise the flow table is walked downstream from one end's flowline to the other's, first
' forward and then reversed, and the route is built as per-reach clsSyncPolyline pieces in
' NewSyncPolylineColl. Both paths finish by setting PercentLengthChange against the original
' line's length.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Public Class clsSyncPolyline
    Dim m_dFromM As Double
    Dim m_dToM As Double

    ''' <summary>
    ''' Name of the table read from the flowline feature class's workspace. Its rows link a
    ''' From_Permanent_Identifier to a To_Permanent_Identifier, and the flow-path trace walks these
    ''' links one flowline at a time.
    ''' </summary>
    Private Const cFlowTab As String = "NHDFlow"

    Dim m_dMaxDist As Double
    Dim m_bMultiRch As Boolean
    Dim m_sOrigID As String

    Dim m_pFlowlineFC As IFeatureClass
    Dim m_dPerc As Double
    Dim m_sNewRch As String
    Dim m_pToSyncPt As clsSyncPoint
    Dim m_pFromSyncPt As clsSyncPoint
    Dim m_pOrigPLine As IPolyline
    Dim m_pNewPLine As IPolyline
    Dim m_pTargetArray As IArray
    ''' <summary>
    ''' Downstream IDs chosen at forks during one flow-path attempt. It is reset at the start of
    ''' each GetGeomViaFlowPath call but kept across that call's length-overrun restarts. This lets
    ''' PickDownstreamID's unused-first rule pass over a branch it already took.
    ''' </summary>
    Dim m_pUsedPermIDColl As Collection
    ''' <summary>
    ''' Pieces built by a multi-reach trace, in the order they were walked, with one entry per run
    ''' of flowlines that share a reach code.
    ''' </summary>
    Dim m_pSyncPolylineColl As Collection
    Dim m_pFlowTab As ITable

    ''/// sync polyline properties and objects
    Public Property FromM() As Double
        Get
            Return m_dFromM
        End Get
        Set(ByVal Value As Double)
            m_dFromM = Value
        End Set
    End Property
    Public Property ToM() As Double
        Get
            Return m_dToM
        End Get
        Set(ByVal Value As Double)
            m_dToM = Value
        End Set
    End Property
    Public Property NewSyncPolylineColl() As Collection
        Get
            Return m_pSyncPolylineColl
        End Get
        Set(ByVal Value As Collection)
            m_pSyncPolylineColl = Value
        End Set
    End Property
    Public Property OrigID() As String
        Get
            Return m_sOrigID
        End Get
        Set(ByVal Value As String)
            m_sOrigID = Value
        End Set
    End Property

    Public Property OrigEvtPolyline() As IPolyline
        Get
            Return m_pOrigPLine
        End Get
        Set(ByVal Value As IPolyline)
            m_pOrigPLine = Value
        End Set
    End Property

    Public Property MaxDistance() As Double
        Get
            Return m_dMaxDist
        End Get
        Set(ByVal Value As Double)
            m_dMaxDist = Value
        End Set
    End Property

    Public Property CrossesMultipleRchs() As Boolean
        Get
            Return m_bMultiRch
        End Get
        Set(ByVal Value As Boolean)
            m_bMultiRch = Value
        End Set
    End Property

    Public Property FlowlineFC() As IFeatureClass
        Get
            Return m_pFlowlineFC
        End Get
        Set(ByVal Value As IFeatureClass)
            m_pFlowlineFC = Value
        End Set
    End Property

    Public Property FlowTab() As ITable
        Get
            Return m_pFlowTab
        End Get
        Set(ByVal Value As ITable)
            m_pFlowTab = Value
        End Set
    End Property
    Public Property TargetArray() As IArray
        Get
            Return m_pTargetArray
        End Get
        Set(ByVal Value As IArray)
            m_pTargetArray = Value
        End Set
    End Property
    Public Property ToSyncPoint() As clsSyncPoint
        Get
            Return m_pToSyncPt
        End Get
        Set(ByVal Value As clsSyncPoint)
            m_pToSyncPt = Value
        End Set
    End Property
    Public Property FromSyncPoint() As clsSyncPoint
        Get
            Return m_pFromSyncPt
        End Get
        Set(ByVal Value As clsSyncPoint)
            m_pFromSyncPt = Value
        End Set
    End Property
    Public Property NewPolyline() As IPolyline
        Get
            Return m_pNewPLine
        End Get
        Set(ByVal Value As IPolyline)
            m_pNewPLine = Value
        End Set
    End Property
    Public Property NewReach() As String
        Get
            Return m_sNewRch
        End Get
        Set(ByVal Value As String)
            m_sNewRch = Value
        End Set
    End Property
    Public Property PercentLengthChange() As Double
        Get
            Return m_dPerc
        End Get
        Set(ByVal Value As Double)
            m_dPerc = Value
        End Set
    End Property

    ''' <summary>
    ''' Entry point. A single-reach result goes to NewPolyline and NewReach, and a multi-reach
    ''' result goes to NewSyncPolylineColl. PercentLengthChange is set in both successful cases, and
    ''' errors are reported through showErrorMessage.
    ''' </summary>
    Public Sub GetNewPolyline()
        Dim pFDS As IDataset
        Try
            pFDS = FlowlineFC
            ' MaxDistance becomes the larger of the two sync points' ClosestDistance values.
            MaxDistance = System.Math.Max(FromSyncPoint.ClosestDistance, ToSyncPoint.ClosestDistance)
            ' The flow table is opened from the same workspace as the flowlines, reached through
            ' the feature class's IDataset view, so both must live in one workspace.
            FlowTab = mdlShared.GetTableByName2(cFlowTab, pFDS.Workspace, "", False)
            ' make sure both points are on same reach
            Dim pNewPL As IPolyline
            ' Equal reach codes mean one measured route segment is enough. Different codes need a
            ' walk across the flow network.
            If FromSyncPoint.NewReach = ToSyncPoint.NewReach Then
                ''/// if a point has new M value that is out side the range of the flowline, 
                '    '                use this code to just update both newM values to begin and end 
                '    '                of the segment . This will copy entire flowline
                CrossesMultipleRchs = False
                pNewPL = GetGeomViaMeas()
                ' If no geometry comes back, NewPolyline and PercentLengthChange keep whatever
                ' values they held before the call.
                If Not pNewPL Is Nothing Then
                    NewPolyline = pNewPL
                    GetDeltaLength(OrigEvtPolyline, pNewPL)
                End If
            Else
                CrossesMultipleRchs = True

                ' The forward trace starts at the from point's flowline and stops at the to
                ' point's. If it fails, the reversed trace starts at the to point instead. Each
                ' attempt creates a fresh NewSyncPolylineColl, so only the pieces left by the
                ' reversed attempt need clearing here.
                If GetGeomViaFlowPath(False) Then
                    Exit Sub
                End If
                If GetGeomViaFlowPath(True) Then
                    Exit Sub
                Else
                    NewSyncPolylineColl.Clear()
                End If
            End If
        Catch exc As COMException
            showErrorMessage(True, exc, "COM Error.")
        Catch e As Exception
            showErrorMessage(True, e, "HEM Error")
        Finally


        End Try

    End Sub


    Private Function GetGeomViaMeas() As IPolyline
        'purpose: Get the polyline geometry for flowline between endpoints.
        '         Uses the ClosestPermanentID and M values of the two syncpoints
        'output: Polyline with correct M values

        'if fromMeasure = 0 and ToM is 100 just use 0 and 100 to get entire flowlne
        Try
            If (FromSyncPoint.OrigMeasure = 0 And ToSyncPoint.OrigMeasure = 100) Then
                'even if M value is a hair off... give them whole flow line b/c
                'length is usually > 0.
                FromSyncPoint.NewMeasure = 0
                ' These writes go into the shared sync point objects, so the snapped 0 and 100
                ' measures are still visible to the caller after this returns.
                ToSyncPoint.NewMeasure = 100
            End If
            NewReach = FromSyncPoint.NewReach
            Dim pNewPLine As IPolyline
            ' Only the from point's reach code is passed. GetNewPolyline calls this only when both
            ' points share that code. A Nothing result from GetRouteGeom is passed straight back.
            pNewPLine = GetRouteGeom(FlowlineFC, FromSyncPoint.NewReach, "ReachCode", FromSyncPoint.NewMeasure, ToSyncPoint.NewMeasure)
            If pNewPLine Is Nothing Then Return Nothing
            MakeAware(pNewPLine, False, False)
            Return pNewPLine
        Catch exc As COMException
            showErrorMessage(True, exc, "COM Error.")
            Return Nothing
        Catch e As Exception
            showErrorMessage(True, e, "HEM Error")
            Return Nothing
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Returns True once the walk reaches the end flowline, and bReverse swaps which sync point is
    ''' the start. Consecutive flowlines with the same reach code are merged into one piece by
    ''' union, and each change of reach code starts a new clsSyncPolyline in NewSyncPolylineColl.
    ''' </summary>
    Private Function GetGeomViaFlowPath(ByVal bReverse As Boolean) As Boolean

        Dim pSyncPLine As clsSyncPolyline
        Dim lCurID As Long
        Dim lFromID As Long
        Dim lToID As Long
        Dim lRowCount As Long
        Dim pQFilter As IQueryFilter
        Dim pReachCur As ICursor
        Dim pRow As IRow
        Dim pPLine As IPolyline
        Dim lLocalPerm As String
        Dim lNextPerm As String
        Dim sNewReach As String
        Dim sNextReach As String
        Dim sEndPermID As String
        Dim sGNIS As String
        Dim dOrigSyncLen As Double
        Dim dFinalSyncLen As Double

        pQFilter = New QueryFilter
        lRowCount = 0

        Try
            m_pUsedPermIDColl = New Collection
            Dim bFound As Boolean
            bFound = False
            Dim bNoNext As Boolean
            bNoNext = False
            Dim lMaxCount As Long
            lMaxCount = 0

            Dim iCounter As Integer
            iCounter = 0
            Dim pSyncPolylineColl As Collection
            pSyncPolylineColl = New Collection
            NewSyncPolylineColl = New Collection
            ''/// max length of new sync segment that can be found before we stop
            dOrigSyncLen = OrigEvtPolyline.Length * 5

            If bReverse = False Then
                lFromID = FromSyncPoint.ClosestComID
                lCurID = ToSyncPoint.ClosestComID
                lLocalPerm = FromSyncPoint.ClosestPermID
                sEndPermID = ToSyncPoint.ClosestPermID
            Else
                lCurID = FromSyncPoint.ClosestComID
                lFromID = ToSyncPoint.ClosestComID
                sEndPermID = FromSyncPoint.ClosestPermID
                lLocalPerm = ToSyncPoint.ClosestPermID
            End If
            ' The start flowline's GNIS ID steers PickDownstreamID at forks toward a downstream
            ' flowline that carries the same ID.
            sGNIS = GetGNISID(lLocalPerm)

            ' Each pass advances one flowline downstream. A lMaxCount of zero marks a fresh start,
            ' taken on the first pass and again after each length overrun, and it rebuilds the
            ' collections and the running length from the start flowline.
            Do Until bFound Or bNoNext
                If lMaxCount = 0 Then
                    pSyncPolylineColl.Clear()
                    NewSyncPolylineColl.Clear()
                    dFinalSyncLen = 0
                    lCurID = lFromID
                    lNextPerm = lLocalPerm
                    sNewReach = GetReachForPermID(lNextPerm)
                    ' If no flowline has the start ID, pPLine is Nothing and reading ToPoint
                    ' throws, which the catch turns into False.
                    pPLine = GetGeomForPermID(lNextPerm)

                    ''/// get geometry from last point on new shape
                    Dim pPt As IPoint
                    pPt = pPLine.ToPoint
                    Dim dLastM As Double
                    dLastM = pPt.M

                    ''/// get new polyline based on last point of shape
                    If bReverse = False Then
                        ' Cuts the start piece on the start point's reach, from the start
                        ' flowline's downstream-end measure to the sync point's new measure. That
                        ' is why FromM is dLastM and ToM is the sync measure.
                        pPLine = GetRouteGeom(FlowlineFC, FromSyncPoint.NewReach, "ReachCode", dLastM, FromSyncPoint.NewMeasure)
                    Else
                        pPLine = GetRouteGeom(FlowlineFC, ToSyncPoint.NewReach, "ReachCode", dLastM, ToSyncPoint.NewMeasure)
                    End If
                    If pPLine Is Nothing Then
                        GetGeomViaFlowPath = False
                        Exit Function
                    End If

                    MakeAware(pPLine, False, False)
                    ''/// create new syncpolyline and add to collection
                    pSyncPLine = New clsSyncPolyline
                    With pSyncPLine
                        .NewPolyline = pPLine
                        If bReverse = False Then
                            .NewReach = FromSyncPoint.NewReach
                            .ToM = FromSyncPoint.NewMeasure
                        Else
                            .NewReach = ToSyncPoint.NewReach
                            .ToM = ToSyncPoint.NewMeasure
                        End If
                        .FromM = dLastM
                    End With
                    ' dFinalSyncLen adds piece lengths as they are cut, before any union. It is
                    ' the length used both for the overrun test and for the final percent change.
                    dFinalSyncLen = dFinalSyncLen + pPLine.Length

                End If

                pQFilter.WhereClause = "From_Permanent_Identifier = '" & lNextPerm & "'"
                ' RowCount decides between a dead end, a single downstream path and a fork. The
                ' cursor from Search is read only in the last two cases.
                lRowCount = FlowTab.RowCount(pQFilter)
                pReachCur = FlowTab.Search(pQFilter, False)

                ' No downstream rows means the trace has nowhere to go. lNextPerm is left empty so
                ' the loop ends.
                If lRowCount = 0 Then
                    lToID = 0
                    lNextPerm = ""
                Else
                    If (lRowCount = 1) Then
                        pRow = pReachCur.NextRow()
                        lNextPerm = pRow.Value(pRow.Fields.FindField("To_Permanent_Identifier"))
                    Else
                        If (lRowCount > 1) Then
                            ' The branch chosen at a fork is recorded. After a restart, when the
                            ' start has no GNIS ID or no candidate matches it, PickDownstreamID
                            ' can then send the walk down a different branch.
                            lNextPerm = PickDownstreamID(pReachCur, sGNIS, sEndPermID)
                            m_pUsedPermIDColl.Add(lNextPerm)
                        End If
                    End If
                End If
                ' Reaching the end flowline keeps only its part between the end sync point's new
                ' measure and the measure at the flowline's upstream end point.
                If lNextPerm = sEndPermID Then
                    sNextReach = GetReachForPermID(sEndPermID)
                    pPLine = GetGeomForPermID(sEndPermID)

                    ''/// get geometry from last point on new shape
                    Dim pPt As IPoint
                    pPt = pPLine.FromPoint
                    Dim dLastM As Double
                    dLastM = pPt.M

                    ''/// get new polyline based on last point of shape
                    If bReverse = False Then
                        pPLine = GetRouteGeom(FlowlineFC, ToSyncPoint.NewReach, "ReachCode", ToSyncPoint.NewMeasure, dLastM)
                    Else
                        pPLine = GetRouteGeom(FlowlineFC, FromSyncPoint.NewReach, "ReachCode", FromSyncPoint.NewMeasure, dLastM)
                    End If
                    If pPLine Is Nothing Then
                        GetGeomViaFlowPath = False
                        Exit Function
                    End If

                    MakeAware(pPLine, False, False)
                    ' A different reach code closes the current piece and opens a new one for the
                    ' end reach. The same code merges the end part into the current piece and
                    ' moves that piece's FromM to the end sync measure.
                    If Not (sNextReach = sNewReach) Then
                        NewSyncPolylineColl.Add(pSyncPLine)
                        pSyncPLine = New clsSyncPolyline
                        With pSyncPLine
                            .NewPolyline = pPLine
                            If bReverse = False Then
                                .NewReach = ToSyncPoint.NewReach
                                .FromM = ToSyncPoint.NewMeasure
                            Else
                                .NewReach = FromSyncPoint.NewReach
                                .FromM = FromSyncPoint.NewMeasure
                            End If
                            .ToM = dLastM
                        End With
                    Else
                        Dim pNewShp As IPolyline
                        pNewShp = UnionPolylines(pPLine, pSyncPLine.NewPolyline)
                        pSyncPLine.NewPolyline = pNewShp
                        If bReverse = False Then
                            pSyncPLine.FromM = ToSyncPoint.NewMeasure
                        Else
                            pSyncPLine.FromM = FromSyncPoint.NewMeasure
                        End If
                    End If
                    dFinalSyncLen = dFinalSyncLen + pPLine.Length
                    NewSyncPolylineColl.Add(pSyncPLine)
                    bFound = True
                Else
                    ' An empty downstream ID ends the trace without success.
                    If lNextPerm = "" Then
                        bNoNext = True
                    Else
                        ' An intermediate flowline is taken whole, so a new piece gets its
                        ' measures from the flowline's own end points.
                        sNextReach = GetReachForPermID(lNextPerm)
                        pPLine = GetGeomForPermID(lNextPerm)
                        ''/// need to check if this is a new reach 
                        If Not (sNextReach = sNewReach) Then
                            NewSyncPolylineColl.Add(pSyncPLine)
                            pSyncPLine = New clsSyncPolyline
                            ' A flowline passed through is taken whole, on its own reach.
                            With pSyncPLine
                                .NewPolyline = pPLine
                                .NewReach = sNextReach
                                .FromM = pPLine.ToPoint.M
                                .ToM = pPLine.FromPoint.M
                            End With
                            sNewReach = sNextReach
                        Else
                            Dim pNewShp As IPolyline
                            pNewShp = UnionPolylines(pPLine, pSyncPLine.NewPolyline)
                            pSyncPLine.NewPolyline = pNewShp
                            pSyncPLine.FromM = ToSyncPoint.NewMeasure
                        End If
                        dFinalSyncLen = dFinalSyncLen + pPLine.Length
                        lCurID = lToID
                    End If
                End If
                ' Every pass counts, so a single overrun sends the next pass back to the start.
                lMaxCount = lMaxCount + 1

                ' Example: a 200 m original allows 1000 m of traced line. Once the summed pieces
                ' pass that, the walk restarts from the start flowline, and the fifth overrun
                ' returns False. This check runs before the loop test, so a pass that reaches the
                ' end while causing the fifth overrun still returns False.
                If dFinalSyncLen > dOrigSyncLen Then
                    lMaxCount = 0
                    iCounter = iCounter + 1
                End If
                If iCounter = 5 Then
                    Return False
                End If
            Loop

            ' A dead end fails this attempt, leaving partial pieces in NewSyncPolylineColl.
            If bNoNext Then
                Return False
            End If

            ''/// need to calculate percent length change here
            Dim dOrigLen As Double
            Dim dNewLen As Double
            Dim dPercDiff As Double

            dOrigLen = OrigEvtPolyline.Length
            dNewLen = dFinalSyncLen
            If dOrigLen = 0 Then
                PercentLengthChange = -9999
            Else
                ' The difference is taken relative to the longer line, so the result stays between
                ' 0 and 100. For example, an original of 200 and a trace of 250 give 50 / 250 *
                ' 100 = 20. A zero-length original gets the -9999 marker instead of a division.
                dPercDiff = (System.Math.Abs(dOrigLen - dNewLen) / System.Math.Max(dOrigLen, dNewLen)) * 100
                PercentLengthChange = dPercDiff
            End If

            Return True
        Catch exc As COMException
            showErrorMessage(True, exc, "COM Error.")
            Return (False)
        Catch e As Exception
            showErrorMessage(True, e, "HEM Error")
            Return (False)
        Finally
            ' Dropping the cursor reference and forcing a .NET garbage collection lets the
            ' cursor's COM wrapper be released before the next search.
            pReachCur = Nothing
            System.GC.Collect()
        End Try

    End Function
    ''' <summary>
    ''' Returns the union of the two lines as one simplified polyline, or Nothing on error. Setting
    ''' IsKnownSimple_2 to False makes Simplify run on the union rather than treat it as already
    ''' simple.
    ''' </summary>
    Private Function UnionPolylines(ByVal pNewPL As IPolyline, ByVal pInPL As IPolyline) As IPolyline
        Dim pClipTopoOp As ITopologicalOperator2
        Dim pNewShp As IPolyline

        Try
            pClipTopoOp = pInPL
            pNewShp = pClipTopoOp.Union(pNewPL)
            pClipTopoOp = pNewShp
            pClipTopoOp.IsKnownSimple_2 = False
            pClipTopoOp.Simplify()
            Return pClipTopoOp
        Catch exc As COMException
            showErrorMessage(True, exc, "COM Error.")
            Return Nothing
        Catch e As Exception
            showErrorMessage(True, e, "HEM Error")
            Return Nothing
        Finally

        End Try

    End Function
    ''' <summary>
    ''' Returns the ReachCode of the first flowline with this permanent ID. It returns an empty
    ''' string when none matches or the lookup fails, and callers compare the result to detect a
    ''' change of reach.
    ''' </summary>
    Private Function GetReachForPermID(ByVal sPermID As String) As String
        Dim pFlowCur As IFeatureCursor
        Dim pQFilter As IQueryFilter
        Dim pFlowline As IFeature

        pQFilter = New QueryFilter

        Try
            pQFilter.WhereClause = "Permanent_Identifier = '" & sPermID & "'"
            pFlowCur = FlowlineFC.Search(pQFilter, False)
            pFlowline = pFlowCur.NextFeature
            If pFlowline Is Nothing Then Return ""
            Dim sReach As String
            sReach = pFlowline.Value(pFlowline.Fields.FindField("ReachCode"))
            Return sReach
        Catch exc As COMException
            showErrorMessage(True, exc, "COM Error.")
            Return ""
        Catch e As Exception
            showErrorMessage(True, e, "HEM Error")
            Return ""
        Finally
            pFlowCur = Nothing
            pQFilter = Nothing
            pFlowline = Nothing
            System.GC.Collect()
        End Try

    End Function
    ''' <summary>
    ''' Reads downstream candidates from the cursor. The target ID wins at once. Otherwise a
    ''' candidate with the same GNIS ID is taken, or, with no GNIS ID given or none matching it,
    ''' the first one not already used. Returns an empty string when nothing is chosen.
    ''' </summary>
    Private Function PickDownstreamID(ByVal pCur As ICursor, ByVal sOrigGNIS As String, ByVal sEndPermID As String) As String
        Dim sToID As String
        Dim sOrigID As String
        ' Every candidate read is kept here for the fallback pass after the cursor is exhausted.
        Dim pToIDColl As New Collection

        Try
            sToID = ""
            Dim pRow As IRow
            pRow = pCur.NextRow
            Do Until pRow Is Nothing

                sToID = pRow.Value(pRow.Fields.FindField("To_Permanent_Identifier"))
                pToIDColl.Add(sToID)

                ' Rows are checked in cursor order. A GNIS match, or an unused candidate when no
                ' GNIS ID is given, that comes before the target row is returned without the
                ' target row being read.
                If sToID = sEndPermID Then
                    Return sToID
                Else
                    sOrigID = GetGNISID(sToID)

                    'check if one is in USED_COLL
                    If Trim(sOrigGNIS) = "" Then
                        If PermIDUsedAlready(m_pUsedPermIDColl, sToID) Then
                        Else
                            Return sToID
                        End If
                    Else
                        If sOrigID = sOrigGNIS Then
                            Return sToID
                        End If
                    End If
                End If

                pRow = pCur.NextRow
            Loop

            ' With no GNIS ID, the first pass already returned the first unused candidate if there
            ' was one, so this fallback only matters when a GNIS ID was given and no candidate
            ' matched it.
            If Not sOrigGNIS = "" Then
                'go through list again and just return the first one not already used
                For Each sToID In pToIDColl
                    If Not PermIDUsedAlready(m_pUsedPermIDColl, sToID) Then Return sToID
                Next
            End If
            Return ""

        Catch exc As COMException
            showErrorMessage(True, exc, "COM Error.")
            Return ""
        Catch e As Exception
            showErrorMessage(True, e, "HEM Error")
            Return ""
        Finally
            pCur = Nothing
            System.GC.Collect()
        End Try

    End Function
    ''' <summary>
    ''' Linear scan of the 1-based VB Collection. An empty collection gives False, and an error is
    ''' reported and also gives False.
    ''' </summary>
    Private Function PermIDUsedAlready(ByVal pColl As Collection, ByVal sPermID As String) As Boolean

        Dim sUsedID As String
        sUsedID = ""
        Dim q As Long
        Try
            For q = 1 To pColl.Count
                sUsedID = pColl.Item(q)
                If sUsedID = sPermID Then
                    Return True
                End If
            Next
            Return False
        Catch exc As COMException
            showErrorMessage(True, exc, "COM Error.")
            Return (False)
        Catch e As Exception
            showErrorMessage(True, e, "HEM Error")
            Return (False)
        Finally

        End Try

    End Function
    Private Function GetGeomForPermID(ByVal sPermID As String) As IPolyline

        Dim pFlowCur As IFeatureCursor
        Dim pQFilter As IQueryFilter
        Dim pFlowline As IFeature
        Dim pPLine As IPolyline

        pQFilter = New QueryFilter

        Try
            pQFilter.WhereClause = "Permanent_Identifier = '" & sPermID & "'"
            pFlowCur = FlowlineFC.Search(pQFilter, False)
            pFlowline = pFlowCur.NextFeature
            If pFlowline Is Nothing Then Return Nothing
            ' ShapeCopy returns a copy, so MakeAware and later unions do not change the stored
            ' feature.
            pPLine = pFlowline.ShapeCopy
            MakeAware(pPLine, False, False)
            Return pPLine

        Catch exc As COMException
            showErrorMessage(True, exc, "COM Error.")
            Return Nothing
        Catch e As Exception
            showErrorMessage(True, e, "HEM Error")
            Return Nothing
        Finally
            pFlowCur = Nothing
            pFlowline = Nothing
            pQFilter = Nothing
            ' Clearing pPLine here does not affect the reference already chosen as the return
            ' value.
            pPLine = Nothing
            System.GC.Collect()
        End Try

    End Function
    Private Function GetGNISID(ByVal sPermID As String) As String

        Dim pQFilter As IQueryFilter
        pQFilter = New QueryFilter
        Dim pCursor As ICursor
        Dim pRow As IRow
        Dim sGNISID As String = ""

        Try
            pQFilter.WhereClause = "Permanent_Identifier = '" & sPermID & "'"
            ' Counting first means the cursor is read only when at least one row exists, so pRow
            ' below is never Nothing.
            If FlowlineFC.FeatureCount((pQFilter)) = 0 Then Return ""
            pCursor = FlowlineFC.Search(pQFilter, False)
            pRow = pCursor.NextRow
            If pRow.Fields.FindField("GNIS_ID") > -1 Then
                ' Convert.ToString turns a null field value into an empty string. A missing
                ' GNIS_ID field also gives an empty string, so callers see an empty string
                ' whenever there is no GNIS ID.
                sGNISID = Convert.ToString(pRow.Value(pRow.Fields.FindField("GNIS_ID")))
                Return (sGNISID)
            Else
                Return ""
            End If

        Catch exc As COMException
            showErrorMessage(True, exc, "COM Error.")
            Return ""
        Catch e As Exception
            showErrorMessage(True, e, "HEM Error")
            Return ""
        Finally
            pCursor = Nothing
            System.GC.Collect()
        End Try

    End Function
    ''' <summary>
    ''' Sets PercentLengthChange by the same relative formula as the flow-path trace, comparing the
    ''' original event line with the single new polyline. Any error, such as a line that is Nothing,
    ''' yields -9999 without showing a message.
    ''' </summary>
    Private Sub GetDeltaLength(ByVal pInPolyline As IPolyline, ByVal pNewPolyline As IPolyline)
        'purpose: calculate difference in length between old and new lines
        Try
            Dim dInLength As Double
            Dim dOutLength As Double

            dInLength = pInPolyline.Length
            dOutLength = pNewPolyline.Length

            Dim dPercDiff As Double

            'Calc % difference
            If dInLength = 0 Then
                PercentLengthChange = -9999
            Else
                dPercDiff = (Math.Abs(dInLength - dOutLength) / Math.Max(dInLength, dOutLength)) * 100

                PercentLengthChange = dPercDiff
            End If

        Catch exc As COMException
            PercentLengthChange = -9999
            Return
        Catch e As Exception
            PercentLengthChange = -9999
            Return
        Finally

        End Try

    End Sub


End Class
