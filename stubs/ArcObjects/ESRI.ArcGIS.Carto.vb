' Stand-in for the ArcGIS host's ESRI.ArcGIS.Carto library (not the host's code).
Namespace ESRI.ArcGIS.Carto

    Public Interface IMap
    End Interface

    Public Interface IActiveView
    End Interface

    Public Interface ILayer
    End Interface

    Public Interface IFeatureLayer
    End Interface

    Public Interface IFeatureLayer2
    End Interface

    Public Interface IGeoFeatureLayer
    End Interface

    Public Interface IFeatureSelection
    End Interface

    Public Interface IEnumLayer
    End Interface

    Public Interface IElement
    End Interface

    Public Interface IElementProperties
    End Interface

    Public Interface IGroupElement
    End Interface

    Public Interface IGraphicsContainer
    End Interface

    Public Interface ILineElement
    End Interface

    Public Interface IMarkerElement
    End Interface

    Public Interface IFillShapeElement
    End Interface

    Public Interface IGroupLayer
    End Interface

    Public Interface ILayerFields
    End Interface

    Public Interface IStandaloneTable
    End Interface

    Public Interface IStandaloneTableCollection
    End Interface

    Public Interface ITableSelection
    End Interface

    Public Interface ISelectionEvents
    End Interface

    Public Class FeatureLayer
    End Class

    Public Class GroupElement
    End Class

    Public Class LineElement
    End Class

    Public Class MarkerElement
    End Class

    Public Class PolygonElement
    End Class

    Public Enum esriViewDrawPhase
        esriViewForeground = 0
        esriViewGeoSelection = 1
        esriViewGeography = 2
        esriViewGraphics = 3
    End Enum

    Public Enum esriSelectionResultEnum
        esriSelectionResultAdd = 0
        esriSelectionResultAnd = 1
        esriSelectionResultNew = 2
    End Enum

End Namespace
