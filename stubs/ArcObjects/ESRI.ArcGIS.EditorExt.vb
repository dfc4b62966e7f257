' Stand-in for the ArcGIS host's ESRI.ArcGIS.EditorExt library (not the host's code).
Namespace ESRI.ArcGIS.EditorExt

    Public Interface INetworkAnalysisExt
    End Interface

    Public Interface INetworkAnalysisExtFlags
    End Interface

    Public Interface INetworkAnalysisExtBarriers
    End Interface

    Public Interface INetworkAnalysisExtResults
    End Interface

    Public Interface IUtilityNetworkAnalysisExt
    End Interface

    Public Interface ITraceTasks
    End Interface

    Public Interface ITraceTask
    End Interface

    Public Interface ITraceTaskResults
    End Interface

End Namespace
