' Stand-in for the ArcGIS host's ESRI.ArcGIS.Catalog library (not the host's code).
Namespace ESRI.ArcGIS.Catalog

    Public Interface IGxObject
    End Interface

    Public Interface IGxDatabase
        ReadOnly Property Workspace() As ESRI.ArcGIS.Geodatabase.IWorkspace
    End Interface

    Public Interface IGxDataset
        ReadOnly Property Dataset() As ESRI.ArcGIS.Geodatabase.IDataset
        ReadOnly Property Type() As ESRI.ArcGIS.Geodatabase.esriDatasetType
    End Interface

    Public Interface IGxSelection
    End Interface

    Public Interface IGxObjectFilter
    End Interface

    Public Interface IEnumGxObject
        Function [Next]() As IGxObject
        Sub Reset()
    End Interface

    ''' <summary>A dataset shown in the catalog.</summary>
    Public Class GxDataset
        Implements IGxObject, IGxDataset

        Public ReadOnly Property Dataset() As ESRI.ArcGIS.Geodatabase.IDataset Implements IGxDataset.Dataset
            Get
                Throw New NotImplementedException("GxDataset.Dataset")
            End Get
        End Property
        Public ReadOnly Property Type() As ESRI.ArcGIS.Geodatabase.esriDatasetType Implements IGxDataset.Type
            Get
                Throw New NotImplementedException("GxDataset.Type")
            End Get
        End Property
    End Class

    Public Delegate Sub IGxSelectionEvents_OnSelectionChangedEventHandler(ByVal Selection As IGxSelection, ByRef initiator As Object)

    ''' <summary>The catalog's selection; raises OnSelectionChanged when it changes.</summary>
    Public Class GxSelection
        Implements IGxSelection
        Public Event OnSelectionChanged As IGxSelectionEvents_OnSelectionChangedEventHandler
    End Class

    ''' <summary>Catalog dialog filter showing feature classes.</summary>
    Public Class GxFilterFeatureClasses
        Implements IGxObjectFilter
    End Class

    ''' <summary>Catalog dialog filter showing personal geodatabases.</summary>
    Public Class GxFilterPersonalGeodatabases
        Implements IGxObjectFilter
    End Class

    ''' <summary>Catalog dialog filter showing tables.</summary>
    Public Class GxFilterTables
        Implements IGxObjectFilter
    End Class

    ''' <summary>Catalog dialog filter showing route feature classes.</summary>
    Public Class GxFilterRoute
        Implements IGxObjectFilter
    End Class

End Namespace
