' Stand-in for the ArcGIS host's ESRI.ArcGIS.Geodatabase library (not the host's code).
Namespace ESRI.ArcGIS.Geodatabase

    Public Interface IFeature
    End Interface

    Public Interface IFeatureClass
    End Interface

    Public Interface ITable
    End Interface

    Public Interface IRow
    End Interface

    Public Interface IWorkspace
    End Interface

    Public Interface IFeatureWorkspace
    End Interface

    Public Interface IDataset
    End Interface

    Public Interface ICursor
    End Interface

    Public Interface IFeatureCursor
    End Interface

    Public Interface IQueryFilter
    End Interface

    Public Interface ISpatialFilter
    End Interface

    Public Interface IField
    End Interface

    Public Interface IFields
    End Interface

    Public Interface IFieldEdit
    End Interface

    Public Interface IFieldsEdit
    End Interface

    Public Interface IField2
    End Interface

    Public Interface IFields2
    End Interface

    Public Interface IRowBuffer
    End Interface

    Public Interface IFeatureBuffer
    End Interface

    Public Interface IObject
    End Interface

    Public Interface IObjectClass
    End Interface

    Public Interface IClass
    End Interface

    Public Interface ISelectionSet
    End Interface

    Public Interface ISchemaLock
    End Interface

    Public Interface IWorkspace2
    End Interface

    Public Interface IWorkspaceEdit
    End Interface

    Public Interface IWorkspaceDomains
    End Interface

    Public Interface IDomain
    End Interface

    Public Interface ICodedValueDomain
    End Interface

    Public Interface ISQLSyntax
    End Interface

    Public Interface IEnumDataset
    End Interface

    Public Interface IEnumDatasetName
    End Interface

    Public Interface IDatasetName
    End Interface

    Public Interface IFeatureDataset
    End Interface

    Public Interface IGeoDataset
    End Interface

    Public Interface IFeatureClassName
    End Interface

    Public Interface IWorkspaceName
    End Interface

    Public Interface IVersionedWorkspace
    End Interface

    Public Interface IVersionedObject
    End Interface

    Public Interface IEnumVersionInfo
    End Interface

    Public Interface IVersionInfo
    End Interface

    Public Interface IRemoteDatabaseWorkspace
    End Interface

    Public Interface IDatabaseConnectionInfo
    End Interface

    Public Interface IDatabaseCompact
    End Interface

    Public Interface ITableSort
    End Interface

    Public Interface IDataStatistics
    End Interface

    Public Interface IMemoryRelationshipClassFactory
    End Interface

    Public Interface IRelationshipClass
    End Interface

    Public Interface IFieldChecker
    End Interface

    Public Interface IEnumFieldError
    End Interface

    Public Interface IIndex
    End Interface

    Public Interface IIndexEdit
    End Interface

    Public Interface IIndexes
    End Interface

    Public Interface IEnumIndex
    End Interface

    Public Interface IGeometryDef
    End Interface

    Public Interface IGeometryDefEdit
    End Interface

    Public Interface IClassSchemaEdit
    End Interface

    Public Interface IFeatureClassContainer
    End Interface

    Public Interface ICompressionInfo
    End Interface

    Public Interface IConfigurationKeyword
    End Interface

    Public Interface IEnumConfigurationKeyword
    End Interface

    Public Interface IWorkspaceConfiguration
    End Interface

    Public Interface IWorkspaceProperties
    End Interface

    Public Interface IWorkspaceProperty
    End Interface

    Public Interface ITransactions
    End Interface

    Public Interface IGeodatabaseRelease2
    End Interface

    Public Interface IWorkspaceFactory
    End Interface

    Public Interface IEnumFeature
    End Interface

    Public Interface IEnumFeatureSetup
    End Interface

    Public Interface IFeatureDraw
        Property InvalidArea() As IInvalidArea
        Sub Draw(ByVal drawPhase As ESRI.ArcGIS.esriSystem.esriDrawPhase, ByVal Display As ESRI.ArcGIS.Display.IDisplay, ByVal symbol As ESRI.ArcGIS.Display.ISymbol, ByVal symbolInstalled As Boolean, ByVal Geometry As ESRI.ArcGIS.Geometry.IGeometry, ByVal drawStyle As esriDrawStyle)
    End Interface

    Public Interface IInvalidArea
    End Interface

    Public Interface IName
    End Interface

    Public Class QueryFilter
    End Class

    Public Class QueryFilterClass
        Inherits QueryFilter
    End Class

    Public Class SpatialFilter
    End Class

    Public Class Field
    End Class

    Public Class Fields
    End Class

    Public Class GeometryDef
    End Class

    Public Class TableSort
    End Class

    Public Class DataStatistics
    End Class

    Public Class CodedValueDomain
    End Class

    Public Class FieldChecker
    End Class

    Public Class Index
    End Class

    Public Class MemoryRelationshipClassFactory
    End Class

    Public Enum esriDatasetType
        esriDTFeatureClass = 0
        esriDTFeatureDataset = 1
        esriDTRelationshipClass = 2
        esriDTTable = 3
    End Enum

    Public Enum esriDrawStyle
        esriDSNormal = 0
    End Enum

    Public Enum esriFeatureType
        esriFTSimple = 0
    End Enum

    Public Enum esriFieldType
        esriFieldTypeBlob = 0
        esriFieldTypeDate = 1
        esriFieldTypeDouble = 2
        esriFieldTypeGUID = 3
        esriFieldTypeGeometry = 4
        esriFieldTypeGlobalID = 5
        esriFieldTypeInteger = 6
        esriFieldTypeOID = 7
        esriFieldTypeRaster = 8
        esriFieldTypeSingle = 9
        esriFieldTypeSmallInteger = 10
        esriFieldTypeString = 11
    End Enum

    Public Enum esriMergePolicyType
        esriMPTDefaultValue = 0
    End Enum

    Public Enum esriRelCardinality
        esriRelCardinalityOneToMany = 0
    End Enum

    Public Enum esriSchemaLock
        esriExclusiveSchemaLock = 0
        esriSharedSchemaLock = 1
    End Enum

    Public Enum esriSelectionOption
        esriSelectionOptionNormal = 0
    End Enum

    Public Enum esriSelectionType
        esriSelectionTypeHybrid = 0
    End Enum

    Public Enum esriSpatialRelEnum
        esriSpatialRelIntersects = 0
    End Enum

    Public Enum esriSplitPolicyType
        esriSPTDefaultValue = 0
        esriSPTDuplicate = 1
    End Enum

    Public Enum esriWorkspacePropertyGroupType
        esriWorkspacePropertyGroup = 0
    End Enum

    Public Enum esriWorkspaceType
        esriLocalDatabaseWorkspace = 0
        esriRemoteDatabaseWorkspace = 1
    End Enum

End Namespace
