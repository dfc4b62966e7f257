' Stand-in for the ArcGIS host's ESRI.ArcGIS.NetworkAnalysis library (not the host's code).
Namespace ESRI.ArcGIS.NetworkAnalysis

    Public Interface IFlagDisplay
        Property ClientClassID() As Integer
        Property ClientFID() As Integer
        Property FID() As Integer
        Property FeatureClassID() As Integer
        Property Geometry() As ESRI.ArcGIS.Geometry.IGeometry
        Property SubID() As Integer
        Property Symbol() As ESRI.ArcGIS.Display.ISymbol
    End Interface

    Public Interface IEdgeFlagDisplay
        Inherits IFlagDisplay
        Property Percentage() As Double
    End Interface

    Public Interface INetFlag
    End Interface

    Public Interface IPointToEID
    End Interface

    Public Class EdgeFlagDisplay
    End Class

    Public Class EdgeFlagDisplayClass
        Inherits EdgeFlagDisplay
    End Class

    Public Class PointToEID
    End Class

End Namespace
