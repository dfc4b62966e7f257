' Stand-in for the ArcGIS host's ESRI.ArcGIS.CatalogUI library (not the host's code).
Namespace ESRI.ArcGIS.CatalogUI

    Public Interface IGxApplication
    End Interface

    Public Interface IGxDialog
    End Interface

    Public Interface ISpatialReferenceDialog
    End Interface

    Public Class GxDialog
    End Class

    Public Class SpatialReferenceDialog
    End Class

End Namespace
