' Stand-in for the ArcGIS host's ESRI.ArcGIS.Display library (not the host's code).
Namespace ESRI.ArcGIS.Display

    Public Interface ISymbol
    End Interface

    Public Interface ISimpleMarkerSymbol
    End Interface

    Public Interface ISimpleLineSymbol
    End Interface

    Public Interface ISimpleFillSymbol
    End Interface

    Public Interface ISimpleTextSymbol
    End Interface

    Public Interface ILineSymbol
    End Interface

    Public Interface IMarkerSymbol
    End Interface

    Public Interface IFillSymbol
    End Interface

    Public Interface IRgbColor
    End Interface

    Public Interface IScreenDisplay
    End Interface

    Public Interface IDisplay
    End Interface

    Public Interface IDisplayTransformation
    End Interface

    Public Interface INewEnvelopeFeedback
    End Interface

    Public Class SimpleMarkerSymbol
    End Class

    Public Class SimpleMarkerSymbolClass
        Inherits SimpleMarkerSymbol
    End Class

    Public Class SimpleLineSymbol
    End Class

    Public Class SimpleFillSymbol
    End Class

    Public Class TextSymbol
    End Class

    Public Class RgbColor
    End Class

    Public Class NewEnvelopeFeedback
    End Class

    Public Class CancelTracker
    End Class

    Public Enum esriRasterOpCode
        esriROPNotXOrPen = 0
    End Enum

    Public Enum esriSimpleFillStyle
        esriSFSNull = 0
    End Enum

    Public Enum esriSimpleLineStyle
        esriSLSSolid = 0
    End Enum

    Public Enum esriSimpleMarkerStyle
        esriSMSCircle = 0
        esriSMSCross = 1
        esriSMSSquare = 2
    End Enum

    Public Enum esriScreenCache
        esriNoScreenCache = 0
    End Enum

    Public Enum esriTextHorizontalAlignment
        esriTHALeft = 0
    End Enum

End Namespace
