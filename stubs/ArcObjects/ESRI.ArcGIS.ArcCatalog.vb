' Stand-in for the ArcGIS host's ESRI.ArcGIS.ArcCatalog library (not the host's code).
Namespace ESRI.ArcGIS.ArcCatalog

    Public Class Application
    End Class

End Namespace
