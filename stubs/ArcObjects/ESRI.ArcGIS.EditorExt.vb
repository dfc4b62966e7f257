' Stand-in for the ArcGIS host's ESRI.ArcGIS.EditorExt library (not the host's code).
Namespace ESRI.ArcGIS.EditorExt

    Public Interface INetworkAnalysisExt
        ReadOnly Property NetworkCount() As Integer
        Property CurrentNetwork() As ESRI.ArcGIS.Geodatabase.IGeometricNetwork
        Property SnapTolerance() As Integer
    End Interface

    Public Interface INetworkAnalysisExtFlags
        ReadOnly Property EdgeFlagCount() As Integer
        ReadOnly Property EdgeFlag(ByVal index As Integer) As ESRI.ArcGIS.NetworkAnalysis.IEdgeFlagDisplay
        Sub AddEdgeFlag(ByVal edgeFlag As ESRI.ArcGIS.NetworkAnalysis.IEdgeFlagDisplay)
        Sub ClearFlags()
    End Interface

    Public Interface INetworkAnalysisExtBarriers
        Sub AddEdgeBarrier(ByVal edgeBarrier As ESRI.ArcGIS.NetworkAnalysis.IEdgeFlagDisplay)
    End Interface

    Public Interface INetworkAnalysisExtResults
        Sub ClearResults()
    End Interface

    Public Interface IUtilityNetworkAnalysisExt
    End Interface

    Public Interface ITraceTasks
        ReadOnly Property TaskCount() As Integer
        ReadOnly Property Task(ByVal index As Integer) As ITraceTask
        Property CurrentTask() As ITraceTask
    End Interface

    Public Interface ITraceTask
        ReadOnly Property Name() As String
    End Interface

    Public Interface ITraceTaskResults
        ReadOnly Property ResultEdges() As ESRI.ArcGIS.Geodatabase.IEnumNetEID
        ReadOnly Property ResultJunctions() As ESRI.ArcGIS.Geodatabase.IEnumNetEID
    End Interface

    ''' <summary>
    ''' The Utility Network Analyst: the current network (over the map's flowline feature class),
    ''' the edge flags and barriers placed on it, and the trace tasks that run on them. A flag or
    ''' barrier is drawn (IFeatureDraw) on the map's screen display when it is added.
    ''' </summary>
    Public Class UtilityNetworkAnalysisExt
        Implements ESRI.ArcGIS.esriSystem.IExtension, INetworkAnalysisExt, INetworkAnalysisExtFlags, INetworkAnalysisExtBarriers, INetworkAnalysisExtResults, IUtilityNetworkAnalysisExt, ITraceTasks

        Private ReadOnly m_application As ESRI.ArcGIS.Framework.IApplication
        Private m_network As ESRI.ArcGIS.Geodatabase.IGeometricNetwork
        Private ReadOnly m_flags As New List(Of ESRI.ArcGIS.NetworkAnalysis.IEdgeFlagDisplay)
        Private ReadOnly m_barriers As New List(Of ESRI.ArcGIS.NetworkAnalysis.IEdgeFlagDisplay)
        Private ReadOnly m_tasks As New List(Of TraceTask)
        Private m_currentTask As TraceTask

        ''' <summary>Creates the extension for the application and registers it there.</summary>
        Public Sub New(ByVal app As ESRI.ArcGIS.Framework.IApplication)
            m_application = app
            ' Only four trace tasks are offered in this stub, while the Utility Network Analyst
            ' itself also lists others, such as Find Loops and Find Common Ancestors.
            m_tasks.Add(New TraceTask("Find Connected", TraceKind.Connected))
            m_tasks.Add(New TraceTask("Find Path", TraceKind.Path))
            m_tasks.Add(New TraceTask("Trace Downstream", TraceKind.Downstream))
            m_tasks.Add(New TraceTask("Trace Upstream", TraceKind.Upstream))
            m_currentTask = m_tasks(1)
            If app IsNot Nothing Then
                Dim oApp As Object = app
                oApp.AddExtension(Me, "esriEditorExt.UtilityNetworkAnalysisExt")
            End If
        End Sub

        Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.esriSystem.IExtension.Name
            Get
                Return "Utility Network Analyst"
            End Get
        End Property

        Public Sub Startup(ByRef initializationData As Object) Implements ESRI.ArcGIS.esriSystem.IExtension.Startup
        End Sub

        Public Sub Shutdown() Implements ESRI.ArcGIS.esriSystem.IExtension.Shutdown
            m_flags.Clear()
            m_barriers.Clear()
            ClearResults()
        End Sub

#Region "Networks"
        ''' <summary>The networks of the focus map: one per flowline feature class among its layers.</summary>
        Private Function MapNetworks() As List(Of ESRI.ArcGIS.Geodatabase.IFeatureClass)
            Dim pClasses As New List(Of ESRI.ArcGIS.Geodatabase.IFeatureClass)
            If m_application Is Nothing Then Return pClasses
            Dim pDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = TryCast(m_application.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)
            If pDoc Is Nothing OrElse pDoc.FocusMap Is Nothing Then Return pClasses
            If pDoc.FocusMap.LayerCount = 0 Then Return pClasses
            Dim pLayers As ESRI.ArcGIS.Carto.IEnumLayer = pDoc.FocusMap.Layers(Nothing, True)
            pLayers.Reset()
            Dim pLayer As ESRI.ArcGIS.Carto.ILayer = pLayers.Next()
            Do Until pLayer Is Nothing
                Dim pFL As ESRI.ArcGIS.Carto.IFeatureLayer = TryCast(pLayer, ESRI.ArcGIS.Carto.IFeatureLayer)
                If pFL IsNot Nothing AndAlso ESRI.ArcGIS.Geodatabase.GeometricNetwork.IsNetworkClass(pFL.FeatureClass) AndAlso Not pClasses.Contains(pFL.FeatureClass) Then
                    pClasses.Add(pFL.FeatureClass)
                End If
                pLayer = pLayers.Next()
            Loop
            Return pClasses
        End Function

        Public ReadOnly Property NetworkCount() As Integer Implements INetworkAnalysisExt.NetworkCount
            Get
                Return MapNetworks().Count
            End Get
        End Property

        ''' <summary>The network set last, else the one of the map's first flowline class; Nothing
        ''' when the map has none.</summary>
        Public Property CurrentNetwork() As ESRI.ArcGIS.Geodatabase.IGeometricNetwork Implements INetworkAnalysisExt.CurrentNetwork
            Get
                If m_network IsNot Nothing Then
                    Return ESRI.ArcGIS.Geodatabase.GeometricNetwork.ForClass(CType(m_network, ESRI.ArcGIS.Geodatabase.GeometricNetwork).FeatureClass)
                End If
                Dim pClasses As List(Of ESRI.ArcGIS.Geodatabase.IFeatureClass) = MapNetworks()
                If pClasses.Count = 0 Then Return Nothing
                Return ESRI.ArcGIS.Geodatabase.GeometricNetwork.ForClass(pClasses(0))
            End Get
            Set(ByVal value As ESRI.ArcGIS.Geodatabase.IGeometricNetwork)
                If value IsNot Nothing AndAlso Not TypeOf value Is ESRI.ArcGIS.Geodatabase.GeometricNetwork Then Throw New ArgumentException("Not a network of the stand-in.")
                m_network = value
            End Set
        End Property

        ''' <summary>In pixels.</summary>
        Public Property SnapTolerance() As Integer = 10 Implements INetworkAnalysisExt.SnapTolerance
#End Region

#Region "Flags and barriers"
        Public ReadOnly Property EdgeFlagCount() As Integer Implements INetworkAnalysisExtFlags.EdgeFlagCount
            Get
                Return m_flags.Count
            End Get
        End Property

        Public ReadOnly Property EdgeFlag(ByVal index As Integer) As ESRI.ArcGIS.NetworkAnalysis.IEdgeFlagDisplay Implements INetworkAnalysisExtFlags.EdgeFlag
            Get
                Return m_flags(index)
            End Get
        End Property

        Public Sub AddEdgeFlag(ByVal edgeFlag As ESRI.ArcGIS.NetworkAnalysis.IEdgeFlagDisplay) Implements INetworkAnalysisExtFlags.AddEdgeFlag
            If edgeFlag Is Nothing Then Throw New ArgumentNullException("edgeFlag")
            m_flags.Add(edgeFlag)
            DrawFlag(edgeFlag)
        End Sub

        Public Sub ClearFlags() Implements INetworkAnalysisExtFlags.ClearFlags
            m_flags.Clear()
        End Sub

        Public Sub AddEdgeBarrier(ByVal edgeBarrier As ESRI.ArcGIS.NetworkAnalysis.IEdgeFlagDisplay) Implements INetworkAnalysisExtBarriers.AddEdgeBarrier
            If edgeBarrier Is Nothing Then Throw New ArgumentNullException("edgeBarrier")
            m_barriers.Add(edgeBarrier)
            DrawFlag(edgeBarrier)
        End Sub

        ''' <summary>Draws the flag through its IFeatureDraw on the focus map's screen display.</summary>
        Private Sub DrawFlag(ByVal pFlag As ESRI.ArcGIS.NetworkAnalysis.IEdgeFlagDisplay)
            Dim pDraw As ESRI.ArcGIS.Geodatabase.IFeatureDraw = TryCast(pFlag, ESRI.ArcGIS.Geodatabase.IFeatureDraw)
            If pDraw Is Nothing OrElse m_application Is Nothing Then Return
            Dim pDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = TryCast(m_application.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)
            If pDoc Is Nothing OrElse pDoc.ActiveView Is Nothing Then Return
            Dim pDisplay As ESRI.ArcGIS.Display.IScreenDisplay = pDoc.ActiveView.ScreenDisplay
            If pDisplay Is Nothing Then Return
            pDisplay.StartDrawing(pDisplay.hDC, -1)
            Try
                pDraw.Draw(ESRI.ArcGIS.esriSystem.esriDrawPhase.esriDPGeography, pDisplay, pFlag.Symbol, False, pFlag.Geometry, ESRI.ArcGIS.Geodatabase.esriDrawStyle.esriDSNormal)
            Finally
                pDisplay.FinishDrawing()
            End Try
        End Sub
#End Region

#Region "Trace tasks and results"
        Public ReadOnly Property TaskCount() As Integer Implements ITraceTasks.TaskCount
            Get
                Return m_tasks.Count
            End Get
        End Property

        Public ReadOnly Property Task(ByVal index As Integer) As ITraceTask Implements ITraceTasks.Task
            Get
                Return m_tasks(index)
            End Get
        End Property

        Public Property CurrentTask() As ITraceTask Implements ITraceTasks.CurrentTask
            Get
                Return m_currentTask
            End Get
            Set(ByVal value As ITraceTask)
                Dim pTask As TraceTask = TryCast(value, TraceTask)
                If pTask Is Nothing OrElse Not m_tasks.Contains(pTask) Then Throw New ArgumentException("Not a trace task of this extension.")
                m_currentTask = pTask
            End Set
        End Property

        Public Sub ClearResults() Implements INetworkAnalysisExtResults.ClearResults
            For Each pTask As TraceTask In m_tasks
                pTask.ClearResults()
            Next
        End Sub

        ''' <summary>Runs the current task on the current network with the flags and barriers placed
        ''' (what the Solve button does).</summary>
        Friend Sub Solve()
            Dim pNet As ESRI.ArcGIS.Geodatabase.GeometricNetwork = TryCast(CurrentNetwork, ESRI.ArcGIS.Geodatabase.GeometricNetwork)
            If pNet Is Nothing Then Throw New InvalidOperationException("The map has no geometric network to trace on.")
            m_currentTask.Run(pNet, m_flags, m_barriers)
        End Sub
#End Region
    End Class

    Friend Enum TraceKind
        Connected
        Path
        Downstream
        Upstream
    End Enum

    ''' <summary>
    ''' A trace task and its last results. Flags and barriers sit on edges (matched to the network by
    ''' feature class ID, OID and sub ID; others are ignored). Downstream follows the digitized
    ''' direction from each flag, upstream goes against it, Find Connected goes both ways, and Find
    ''' Path joins the flags in their order by the shortest way (edge lengths) in either direction.
    ''' An edge with a barrier is not passed (a flag's own edge is kept but not left). The results are
    ''' the edges and junctions reached; with no flag on the network, or no path, there are none
    ''' (Nothing).
    ''' </summary>
    Friend Class TraceTask
        Implements ITraceTask, ITraceTaskResults

        Private ReadOnly m_kind As TraceKind
        Private m_edges As ESRI.ArcGIS.Geodatabase.IEnumNetEID
        Private m_junctions As ESRI.ArcGIS.Geodatabase.IEnumNetEID

        Friend Sub New(ByVal sName As String, ByVal eKind As TraceKind)
            Me.Name = sName
            m_kind = eKind
        End Sub

        Public ReadOnly Property Name() As String Implements ITraceTask.Name

        Public ReadOnly Property ResultEdges() As ESRI.ArcGIS.Geodatabase.IEnumNetEID Implements ITraceTaskResults.ResultEdges
            Get
                Return m_edges
            End Get
        End Property

        Public ReadOnly Property ResultJunctions() As ESRI.ArcGIS.Geodatabase.IEnumNetEID Implements ITraceTaskResults.ResultJunctions
            Get
                Return m_junctions
            End Get
        End Property

        Friend Sub ClearResults()
            m_edges = Nothing
            m_junctions = Nothing
        End Sub

        ''' <summary>The edge EID a flag stands on and its fraction along it; 0 when it is not on the network.</summary>
        Private Shared Function EdgeOfFlag(ByVal pNet As ESRI.ArcGIS.Geodatabase.GeometricNetwork, ByVal pFlag As ESRI.ArcGIS.NetworkAnalysis.IEdgeFlagDisplay) As Integer
            ' Flags are matched here against a single feature class of the network. A real
            ' geometric network can hold several edge and junction feature classes, and a trace
            ' can start from flags on any of them.
            If pFlag.FeatureClassID <> pNet.FeatureClass.FeatureClassID OrElse pFlag.SubID <> 0 Then Return 0
            Return pNet.EdgeOfOID(pFlag.FID)
        End Function

        Friend Sub Run(ByVal pNet As ESRI.ArcGIS.Geodatabase.GeometricNetwork, ByVal pFlags As List(Of ESRI.ArcGIS.NetworkAnalysis.IEdgeFlagDisplay), ByVal pBarrierFlags As List(Of ESRI.ArcGIS.NetworkAnalysis.IEdgeFlagDisplay))
            ClearResults()
            Dim pBarriers As New HashSet(Of Integer)
            For Each pBarrier As ESRI.ArcGIS.NetworkAnalysis.IEdgeFlagDisplay In pBarrierFlags
                Dim lEdge As Integer = EdgeOfFlag(pNet, pBarrier)
                If lEdge <> 0 Then pBarriers.Add(lEdge)
            Next
            Dim pStarts As New List(Of Integer)
            Dim pRatios As New List(Of Double)
            For Each pFlag As ESRI.ArcGIS.NetworkAnalysis.IEdgeFlagDisplay In pFlags
                Dim lEdge As Integer = EdgeOfFlag(pNet, pFlag)
                If lEdge <> 0 Then
                    pStarts.Add(lEdge)
                    pRatios.Add(Math.Max(0, Math.Min(1, pFlag.Percentage)))
                End If
            Next
            If pStarts.Count = 0 Then Return
            Dim pEdges As New List(Of Integer)
            Dim pJunctions As New List(Of Integer)
            If m_kind = TraceKind.Path Then
                If pStarts.Count < 2 Then Return
                For i As Integer = 1 To pStarts.Count - 1
                    If Not ShortestPath(pNet, pBarriers, pStarts(i - 1), pRatios(i - 1), pStarts(i), pRatios(i), pEdges, pJunctions) Then Return
                Next
            Else
                For Each lStart As Integer In pStarts
                    Spread(pNet, pBarriers, lStart, pEdges, pJunctions)
                Next
            End If
            m_edges = MakeEnum(pNet, ESRI.ArcGIS.Geodatabase.esriElementType.esriETEdge, pEdges)
            m_junctions = MakeEnum(pNet, ESRI.ArcGIS.Geodatabase.esriElementType.esriETJunction, pJunctions)
        End Sub

        Private Shared Function MakeEnum(ByVal pNet As ESRI.ArcGIS.Geodatabase.GeometricNetwork, ByVal eType As ESRI.ArcGIS.Geodatabase.esriElementType, ByVal pEIDs As List(Of Integer)) As ESRI.ArcGIS.Geodatabase.IEnumNetEID
            Dim pBuilder As ESRI.ArcGIS.Geodatabase.IEnumNetEIDBuilder = New ESRI.ArcGIS.Geodatabase.EnumNetEIDArray
            pBuilder.Network = pNet
            pBuilder.ElementType = eType
            For Each lEID As Integer In pEIDs
                pBuilder.Add(lEID)
            Next
            Return CType(pBuilder, ESRI.ArcGIS.Geodatabase.IEnumNetEID)
        End Function

        ''' <summary>The junctions an edge leads to in the task's direction.</summary>
        Private Function NextJunctions(ByVal pNet As ESRI.ArcGIS.Geodatabase.GeometricNetwork, ByVal lEdge As Integer) As Integer()
            ' Direction here comes from each edge's from and to junctions, that is, its digitized
            ' order. The real Trace Downstream and Trace Upstream tasks follow the flow direction
            ' established on the geometric network instead.
            Select Case m_kind
                Case TraceKind.Downstream : Return New Integer() {pNet.EdgeToJunction(lEdge)}
                Case TraceKind.Upstream : Return New Integer() {pNet.EdgeFromJunction(lEdge)}
                Case Else : Return New Integer() {pNet.EdgeFromJunction(lEdge), pNet.EdgeToJunction(lEdge)}
            End Select
        End Function

        ''' <summary>Everything reached from a flag's edge in the task's direction.</summary>
        Private Sub Spread(ByVal pNet As ESRI.ArcGIS.Geodatabase.GeometricNetwork, ByVal pBarriers As HashSet(Of Integer), ByVal lStart As Integer, ByVal pEdges As List(Of Integer), ByVal pJunctions As List(Of Integer))
            If Not pEdges.Contains(lStart) Then pEdges.Add(lStart)
            If pBarriers.Contains(lStart) Then Return
            Dim pQueue As New Queue(Of Integer)
            For Each lJ As Integer In NextJunctions(pNet, lStart)
                pQueue.Enqueue(lJ)
            Next
            Do While pQueue.Count > 0
                Dim lJunction As Integer = pQueue.Dequeue()
                If pJunctions.Contains(lJunction) Then Continue Do
                pJunctions.Add(lJunction)
                For Each lEdge As Integer In pNet.IncidentEdges(lJunction)
                    If pEdges.Contains(lEdge) OrElse pBarriers.Contains(lEdge) Then Continue For
                    Dim bLeaves As Boolean
                    Select Case m_kind
                        Case TraceKind.Downstream : bLeaves = (pNet.EdgeFromJunction(lEdge) = lJunction)
                        Case TraceKind.Upstream : bLeaves = (pNet.EdgeToJunction(lEdge) = lJunction)
                        Case Else : bLeaves = True
                    End Select
                    If Not bLeaves Then Continue For
                    pEdges.Add(lEdge)
                    For Each lJ As Integer In NextJunctions(pNet, lEdge)
                        If Not pJunctions.Contains(lJ) Then pQueue.Enqueue(lJ)
                    Next
                Next
            Loop
        End Sub

        ''' <summary>Adds the shortest way from one flag to the next (lengths along the edges, either
        ''' direction, no barrier edge passed); False when there is none.</summary>
        Private Shared Function ShortestPath(ByVal pNet As ESRI.ArcGIS.Geodatabase.GeometricNetwork, ByVal pBarriers As HashSet(Of Integer), ByVal lEdge1 As Integer, ByVal dRatio1 As Double, ByVal lEdge2 As Integer, ByVal dRatio2 As Double, ByVal pEdges As List(Of Integer), ByVal pJunctions As List(Of Integer)) As Boolean
            Dim dDirect As Double = Double.PositiveInfinity
            If lEdge1 = lEdge2 Then dDirect = Math.Abs(dRatio1 - dRatio2) * pNet.EdgeLength(lEdge1)
            Dim n As Integer = pNet.JunctionCount
            Dim dist(n) As Double
            Dim viaEdge(n) As Integer
            Dim viaJunction(n) As Integer
            Dim done(n) As Boolean
            For j As Integer = 1 To n
                dist(j) = Double.PositiveInfinity
            Next
            Dim dLen1 As Double = pNet.EdgeLength(lEdge1)
            Dim lF1 As Integer = pNet.EdgeFromJunction(lEdge1), lT1 As Integer = pNet.EdgeToJunction(lEdge1)
            If dRatio1 * dLen1 < dist(lF1) Then dist(lF1) = dRatio1 * dLen1
            If (1 - dRatio1) * dLen1 < dist(lT1) Then dist(lT1) = (1 - dRatio1) * dLen1
            Do
                Dim lBest As Integer = 0
                For j As Integer = 1 To n
                    If Not done(j) AndAlso dist(j) < Double.PositiveInfinity AndAlso (lBest = 0 OrElse dist(j) < dist(lBest)) Then lBest = j
                Next
                If lBest = 0 Then Exit Do
                done(lBest) = True
                For Each lEdge As Integer In pNet.IncidentEdges(lBest)
                    If pBarriers.Contains(lEdge) OrElse lEdge = lEdge1 OrElse lEdge = lEdge2 Then Continue For
                    Dim lOther As Integer = If(pNet.EdgeFromJunction(lEdge) = lBest, pNet.EdgeToJunction(lEdge), pNet.EdgeFromJunction(lEdge))
                    Dim d As Double = dist(lBest) + pNet.EdgeLength(lEdge)
                    If d < dist(lOther) Then
                        dist(lOther) = d
                        viaEdge(lOther) = lEdge
                        viaJunction(lOther) = lBest
                    End If
                Next
            Loop
            Dim dLen2 As Double = pNet.EdgeLength(lEdge2)
            Dim lF2 As Integer = pNet.EdgeFromJunction(lEdge2), lT2 As Integer = pNet.EdgeToJunction(lEdge2)
            Dim lEnd As Integer = 0
            Dim dBest As Double = dDirect
            If dist(lF2) + dRatio2 * dLen2 < dBest Then dBest = dist(lF2) + dRatio2 * dLen2 : lEnd = lF2
            If dist(lT2) + (1 - dRatio2) * dLen2 < dBest Then dBest = dist(lT2) + (1 - dRatio2) * dLen2 : lEnd = lT2
            If Double.IsPositiveInfinity(dBest) Then Return False
            If Not pEdges.Contains(lEdge1) Then pEdges.Add(lEdge1)
            If lEnd <> 0 Then
                Dim lJ As Integer = lEnd
                Do While lJ <> 0
                    If Not pJunctions.Contains(lJ) Then pJunctions.Add(lJ)
                    If viaEdge(lJ) <> 0 AndAlso Not pEdges.Contains(viaEdge(lJ)) Then pEdges.Add(viaEdge(lJ))
                    lJ = viaJunction(lJ)
                Loop
            End If
            If Not pEdges.Contains(lEdge2) Then pEdges.Add(lEdge2)
            Return True
        End Function
    End Class

    ''' <summary>The Solve command of the Utility Network Analyst toolbar: runs the current trace task.</summary>
    <System.Runtime.InteropServices.ProgId("esriEditorExt.TraceSolver")>
    Public Class TraceSolver
        Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand

        Private m_application As ESRI.ArcGIS.Framework.IApplication

        Public Sub New()
            m_caption = "Solve"
            m_category = "Network Analysis"
            m_helpFile = ""
            m_message = "Runs the current trace task on the flags and barriers"
            m_name = "esriEditorExt.TraceSolver"
            m_toolTip = "Solve"
        End Sub

        Private Function Extension() As UtilityNetworkAnalysisExt
            If m_application Is Nothing Then Return Nothing
            Return TryCast(m_application.FindExtensionByName("Utility Network Analyst"), UtilityNetworkAnalysisExt)
        End Function

        Public Overrides ReadOnly Property Enabled() As Boolean
            Get
                Dim pExt As UtilityNetworkAnalysisExt = Extension()
                Return pExt IsNot Nothing AndAlso pExt.EdgeFlagCount > 0
            End Get
        End Property

        Public Overrides Sub OnCreate(ByVal hook As Object)
            m_application = TryCast(hook, ESRI.ArcGIS.Framework.IApplication)
        End Sub

        Public Overrides Sub OnClick()
            Dim pExt As UtilityNetworkAnalysisExt = Extension()
            If pExt Is Nothing Then Throw New InvalidOperationException("The Utility Network Analyst extension is not loaded.")
            pExt.Solve()
        End Sub
    End Class

End Namespace
