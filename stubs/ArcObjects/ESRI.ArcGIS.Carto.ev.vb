' Stand-in for the ArcGIS host's ESRI.ArcGIS.Carto library (not the host's code): the map's selection events, which src tells of a new selection (SelectNewFeature).
Namespace ESRI.ArcGIS.Carto

    Partial Public Class Map
        Implements ISelectionEvents

        ''' <summary>Told that its selection changed, the map redraws the selection.</summary>
        Public Sub SelectionChanged() Implements ISelectionEvents.SelectionChanged
            PartialRefresh(esriViewDrawPhase.esriViewGeoSelection, Nothing, Nothing)
        End Sub
    End Class

End Namespace
