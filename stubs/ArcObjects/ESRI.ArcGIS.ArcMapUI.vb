' Stand-in for the ArcGIS host's ESRI.ArcGIS.ArcMapUI library (not the host's code).
Imports ESRI.ArcGIS.Carto

Namespace ESRI.ArcGIS.ArcMapUI

    Public Interface IMxDocument
        ReadOnly Property FocusMap() As IMap
        ReadOnly Property ActiveView() As IActiveView
        ReadOnly Property SelectedLayer() As ILayer
        ReadOnly Property SelectedItem() As Object
        ReadOnly Property SearchTolerance() As Double
        ReadOnly Property SearchTolerancePixels() As Integer
        Sub UpdateContents()
    End Interface

    Public Interface IMxApplication
    End Interface

    Public Interface IDocumentDefaultSymbols
    End Interface

End Namespace
