' Stand-in for the ArcGIS host's ESRI.ArcGIS.DataSourcesGDB library (not the host's code).
Namespace ESRI.ArcGIS.DataSourcesGDB

    Public Class AccessWorkspaceFactory
    End Class

End Namespace
