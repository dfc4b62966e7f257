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

End Namespace
