' Stand-in for the ArcGIS host's ESRI.ArcGIS.Catalog library (not the host's code).
Namespace ESRI.ArcGIS.Catalog

    Public Interface IGxObject
    End Interface

    Public Interface IGxDatabase
    End Interface

    Public Interface IGxDataset
    End Interface

    Public Interface IGxSelection
    End Interface

    Public Interface IGxObjectFilter
    End Interface

    Public Interface IEnumGxObject
    End Interface

    Public Class GxDataset
    End Class

    Public Delegate Sub IGxSelectionEvents_OnSelectionChangedEventHandler(ByVal Selection As IGxSelection, ByRef initiator As Object)

    ''' <summary>The catalog's selection; raises OnSelectionChanged when it changes.</summary>
    Public Class GxSelection
        Implements IGxSelection
        Public Event OnSelectionChanged As IGxSelectionEvents_OnSelectionChangedEventHandler
    End Class

    Public Class GxFilterFeatureClasses
    End Class

    Public Class GxFilterPersonalGeodatabases
    End Class

    Public Class GxFilterTables
    End Class

End Namespace
