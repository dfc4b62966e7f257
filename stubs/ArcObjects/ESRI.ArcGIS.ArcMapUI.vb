' Stand-in for the ArcGIS host's ESRI.ArcGIS.ArcMapUI library (not the host's code).
Namespace ESRI.ArcGIS.ArcMapUI

    Public Interface IMxDocument
    End Interface

    Public Interface IMxApplication
    End Interface

    Public Interface IDocumentDefaultSymbols
    End Interface

End Namespace
