' Stand-in for the ArcGIS host's ESRI.ArcGIS.DataSourcesFile library (not the host's code).
Namespace ESRI.ArcGIS.DataSourcesFile

    Public Class ShapefileWorkspaceFactory
    End Class

End Namespace
