' Stand-in for the ArcGIS host's ESRI.ArcGIS.Geodatabase library, geometric network part (not the host's code).
Namespace ESRI.ArcGIS.Geodatabase

    Public Interface IGeometricNetwork
    End Interface

    Public Interface INetElements
    End Interface

    Public Interface IForwardStar
    End Interface

    Public Interface IEnumNetEID
    End Interface

    Public Interface IEnumNetEIDBuilder
    End Interface

    Public Interface IEIDHelper
    End Interface

    Public Interface IEIDInfo
    End Interface

    Public Interface IEnumEIDInfo
    End Interface

    Public Interface INetworkFeature
    End Interface

    Public Interface IEdgeFeature
    End Interface

    Public Interface ISimpleEdgeFeature
    End Interface

    Public Interface IComplexEdgeFeature
    End Interface

    Public Interface IComplexNetworkFeature
    End Interface

    Public Interface ISimpleNetworkFeature
    End Interface

    Public Interface INetWeight
    End Interface

    Public Class EIDHelper
    End Class

    Public Class EnumNetEIDArray
    End Class

    Public Enum esriElementType
        esriETEdge = 0
        esriET_Edge = 1
        esriElementTypeEdge = 2
        esriElementTypeJunction = 3
    End Enum

End Namespace
