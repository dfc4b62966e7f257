' Stand-in for the ArcGIS host's ESRI.ArcGIS.Geodatabase library (not the host's code).
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Geodatabase

#Region "Rows, features and buffers"

    Public Interface IRowBuffer
        Property Value(ByVal Index As Integer) As Object
        ReadOnly Property Fields() As IFields
    End Interface

    Public Interface IRow
        Inherits IRowBuffer
        ReadOnly Property OID() As Integer
        ReadOnly Property HasOID() As Boolean
        ReadOnly Property Table() As ITable
        Sub Store()
        Sub Delete()
    End Interface

    Public Interface IObject
        Inherits IRow
        ReadOnly Property [Class]() As IObjectClass
    End Interface

    Public Interface IFeature
        Inherits IObject
        Property Shape() As IGeometry
        ReadOnly Property ShapeCopy() As IGeometry
    End Interface

    Public Interface IFeatureBuffer
        Inherits IRowBuffer
        Property Shape() As IGeometry
    End Interface

#End Region

#Region "Classes and tables"

    Public Interface IClass
        ReadOnly Property Fields() As IFields
        Function FindField(ByVal Name As String) As Integer
        Sub AddField(ByVal Field As IField)
        Sub DeleteField(ByVal Field As IField)
        Sub AddIndex(ByVal Index As IIndex)
        Sub DeleteIndex(ByVal Index As IIndex)
        ReadOnly Property Indexes() As IIndexes
        ReadOnly Property HasOID() As Boolean
        ReadOnly Property OIDFieldName() As String
        ReadOnly Property CLSID() As UID
        ReadOnly Property EXTCLSID() As UID
        ReadOnly Property ExtensionProperties() As IPropertySet
    End Interface

    Public Interface IObjectClass
        Inherits IClass
        ReadOnly Property AliasName() As String
    End Interface

    Public Interface ITable
        Inherits IClass
        Function CreateRow() As IRow
        Function GetRow(ByVal OID As Integer) As IRow
        Function CreateRowBuffer() As IRowBuffer
        Function RowCount(ByVal QueryFilter As IQueryFilter) As Integer
        Function Search(ByVal QueryFilter As IQueryFilter, ByVal Recycling As Boolean) As ICursor
        Function Update(ByVal QueryFilter As IQueryFilter, ByVal Recycling As Boolean) As ICursor
        Function Insert(ByVal useBuffering As Boolean) As ICursor
        Function [Select](ByVal QueryFilter As IQueryFilter, ByVal selType As esriSelectionType, ByVal selOption As esriSelectionOption, ByVal selectionContainer As IWorkspace) As ISelectionSet
        Sub DeleteSearchedRows(ByVal QueryFilter As IQueryFilter)
    End Interface

    Public Interface IFeatureClass
        Inherits IObjectClass
        ReadOnly Property ShapeType() As esriGeometryType
        ReadOnly Property ShapeFieldName() As String
        ReadOnly Property AreaField() As IField
        ReadOnly Property LengthField() As IField
        ReadOnly Property FeatureDataset() As IFeatureDataset
        ReadOnly Property FeatureClassID() As Integer
        Function CreateFeature() As IFeature
        Function GetFeature(ByVal ID As Integer) As IFeature
        Function GetFeatures(ByVal fids As Object, ByVal Recycling As Boolean) As IFeatureCursor
        Function CreateFeatureBuffer() As IFeatureBuffer
        Function FeatureCount(ByVal QueryFilter As IQueryFilter) As Integer
        Function Search(ByVal Filter As IQueryFilter, ByVal Recycling As Boolean) As IFeatureCursor
        Function Update(ByVal Filter As IQueryFilter, ByVal Recycling As Boolean) As IFeatureCursor
        Function Insert(ByVal useBuffering As Boolean) As IFeatureCursor
        Function [Select](ByVal QueryFilter As IQueryFilter, ByVal selType As esriSelectionType, ByVal selOption As esriSelectionOption, ByVal selectionContainer As IWorkspace) As ISelectionSet
    End Interface

    Public Interface IClassSchemaEdit
        Sub AlterDomain(ByVal FieldName As String, ByVal Domain As IDomain)
        Sub RegisterAsObjectClass(ByVal OIDFieldName As String, ByVal ConfigKeyword As String)
    End Interface

    Public Interface ISchemaLock
        Sub ChangeSchemaLock(ByVal schemaLock As esriSchemaLock)
    End Interface

    Public Interface IFeatureClassContainer
        ReadOnly Property ClassByID(ByVal ClassID As Integer) As IFeatureClass
    End Interface

    Public Interface IVersionedObject
        ReadOnly Property IsRegisteredAsVersioned() As Boolean
    End Interface

#End Region

#Region "Cursors, filters and selections"

    Public Interface ICursor
        ReadOnly Property Fields() As IFields
        Function FindField(ByVal Name As String) As Integer
        Function NextRow() As IRow
        Function InsertRow(ByVal buffer As IRowBuffer) As Object
        Sub UpdateRow(ByVal Row As IRow)
        Sub DeleteRow()
        Sub Flush()
    End Interface

    Public Interface IFeatureCursor
        ReadOnly Property Fields() As IFields
        Function FindField(ByVal Name As String) As Integer
        Function NextFeature() As IFeature
        Function InsertFeature(ByVal buffer As IFeatureBuffer) As Object
        Sub UpdateFeature(ByVal Feature As IFeature)
        Sub DeleteFeature()
        Sub Flush()
    End Interface

    Public Interface IQueryFilter
        Property WhereClause() As String
    End Interface

    Public Interface ISpatialFilter
        Inherits IQueryFilter
        Property Geometry() As IGeometry
        Property GeometryField() As String
        Property SpatialRel() As esriSpatialRelEnum
    End Interface

    Public Interface ISelectionSet
        ReadOnly Property Count() As Integer
        Sub Search(ByVal QueryFilter As IQueryFilter, ByVal Recycling As Boolean, ByRef Cursor As ICursor)
    End Interface

    Public Interface IEnumFeature
        Function [Next]() As IFeature
        Sub Reset()
    End Interface

    Public Interface IEnumFeatureSetup
        Property AllFields() As Boolean
    End Interface

    Public Interface ITableSort
        Property Table() As ITable
        Property Fields() As String
        Property Ascending(ByVal Field As String) As Boolean
        Property QueryFilter() As IQueryFilter
        Sub Sort(ByVal TrackCancel As ITrackCancel)
        ReadOnly Property Rows() As ICursor
    End Interface

    Public Interface IDataStatistics
        Property Field() As String
        Property Cursor() As ICursor
        ReadOnly Property UniqueValues() As System.Collections.IEnumerator
        ReadOnly Property UniqueValueCount() As Integer
    End Interface

    Public Interface IMemoryRelationshipClassFactory
        Function Open(ByVal Name As String, ByVal OriginClass As IObjectClass, ByVal OriginForeignKey As String, ByVal DestinationClass As IObjectClass, ByVal DestinationForeignKey As String, ByVal ForwardPathLabel As String, ByVal BackwardPathLabel As String, ByVal Cardinality As esriRelCardinality) As IRelationshipClass
    End Interface

    Public Interface IRelationshipClass
        Function GetObjectsRelatedToObjectSet(ByVal anObjectSet As ISet) As ISet
    End Interface

#End Region

#Region "Fields, geometry definitions and indexes"

    Public Interface IField
        ReadOnly Property Name() As String
        ReadOnly Property AliasName() As String
        ReadOnly Property Type() As esriFieldType
        ReadOnly Property Length() As Integer
        ReadOnly Property IsNullable() As Boolean
        ReadOnly Property Editable() As Boolean
        ReadOnly Property DefaultValue() As Object
        ReadOnly Property Domain() As IDomain
        ReadOnly Property GeometryDef() As IGeometryDef
    End Interface

    Public Interface IField2
        Inherits IField
    End Interface

    Public Interface IFieldEdit
        Property Name() As String
        Property AliasName() As String
        Property Type() As esriFieldType
        Property Length() As Integer
        Property IsNullable() As Boolean
        Property DefaultValue() As Object
        Property Domain() As IDomain
        Property GeometryDef() As IGeometryDef
    End Interface

    Public Interface IFields
        ReadOnly Property FieldCount() As Integer
        ReadOnly Property Field(ByVal Index As Integer) As IField
        Function FindField(ByVal Name As String) As Integer
        Function FindFieldByAliasName(ByVal Name As String) As Integer
    End Interface

    Public Interface IFields2
        Inherits IFields
    End Interface

    Public Interface IFieldsEdit
        Property FieldCount() As Integer
        Property Field(ByVal Index As Integer) As IField
        Function FindField(ByVal Name As String) As Integer
        Sub AddField(ByVal Field As IField)
    End Interface

    Public Interface IFieldChecker
        Property ValidateWorkspace() As IWorkspace
        Sub Validate(ByVal Fields As IFields, ByRef fieldError As IEnumFieldError, ByRef fixedFields As IFields)
    End Interface

    Public Interface IEnumFieldError
    End Interface

    Public Interface IGeometryDef
        ReadOnly Property GeometryType() As esriGeometryType
        ReadOnly Property SpatialReference() As ISpatialReference
    End Interface

    Public Interface IGeometryDefEdit
        Property GeometryType() As esriGeometryType
        Property SpatialReference() As ISpatialReference
    End Interface

    Public Interface IIndex
        ReadOnly Property Name() As String
        ReadOnly Property Fields() As IFields
        ReadOnly Property IsUnique() As Boolean
        ReadOnly Property IsAscending() As Boolean
    End Interface

    Public Interface IIndexEdit
        Property Name() As String
        Property Fields() As IFields
        Property IsUnique() As Boolean
        Property IsAscending() As Boolean
    End Interface

    Public Interface IIndexes
        ReadOnly Property FindIndexesByFieldName(ByVal FieldName As String) As IEnumIndex
    End Interface

    Public Interface IEnumIndex
        Function [Next]() As IIndex
        Sub Reset()
    End Interface

#End Region

#Region "Domains"

    Public Interface IDomain
        Property Name() As String
        Property Description() As String
        Property FieldType() As esriFieldType
        Property MergePolicy() As esriMergePolicyType
        Property SplitPolicy() As esriSplitPolicyType
    End Interface

    Public Interface ICodedValueDomain
        Sub AddCode(ByVal Value As Object, ByVal Name As String)
    End Interface

#End Region

#Region "Workspaces, datasets and names"

    Public Interface IWorkspaceFactory
        Function Open(ByVal ConnectionProperties As IPropertySet, ByVal hWnd As Integer) As IWorkspace
        Function OpenFromFile(ByVal fileName As String, ByVal hWnd As Integer) As IWorkspace
        Function Create(ByVal parentDirectory As String, ByVal Name As String, ByVal ConnectionProperties As IPropertySet, ByVal hWnd As Integer) As IWorkspaceName
        ReadOnly Property WorkspaceDescription(ByVal plural As Boolean) As String
    End Interface

    Public Interface IWorkspace
        ReadOnly Property Type() As esriWorkspaceType
        ReadOnly Property PathName() As String
        ReadOnly Property WorkspaceFactory() As IWorkspaceFactory
        Function IsDirectory() As Boolean
        Sub ExecuteSQL(ByVal sqlStmt As String)
        ReadOnly Property DatasetNames(ByVal DatasetType As esriDatasetType) As IEnumDatasetName
        ReadOnly Property Datasets(ByVal DatasetType As esriDatasetType) As IEnumDataset
    End Interface

    Public Interface IWorkspace2
        Inherits IWorkspace
        ReadOnly Property NameExists(ByVal DatasetType As esriDatasetType, ByVal Name As String) As Boolean
    End Interface

    Public Interface IFeatureWorkspace
        Function OpenTable(ByVal Name As String) As ITable
        Function OpenFeatureClass(ByVal Name As String) As IFeatureClass
        Function OpenFeatureDataset(ByVal Name As String) As IFeatureDataset
        Function CreateTable(ByVal Name As String, ByVal Fields As IFields, ByVal CLSID As UID, ByVal EXTCLSID As UID, ByVal ConfigKeyword As String) As ITable
        Function CreateFeatureClass(ByVal Name As String, ByVal Fields As IFields, ByVal CLSID As UID, ByVal EXTCLSID As UID, ByVal FeatureType As esriFeatureType, ByVal ShapeFieldName As String, ByVal ConfigKeyword As String) As IFeatureClass
    End Interface

    Public Interface IWorkspaceEdit
        Sub StartEditing(ByVal withUndoRedo As Boolean)
        Sub StopEditing(ByVal saveEdits As Boolean)
        Sub StartEditOperation()
        Sub StopEditOperation()
    End Interface

    Public Interface IWorkspaceEdit2
        Inherits IWorkspaceEdit
        ReadOnly Property IsInEditOperation() As Boolean
    End Interface

    Public Interface IWorkspaceDomains
        Function AddDomain(ByVal Domain As IDomain) As Integer
        ReadOnly Property DomainByName(ByVal DomainName As String) As IDomain
    End Interface

    Public Interface ISQLSyntax
        Sub ParseTableName(ByVal FullName As String, ByRef dbName As String, ByRef ownerName As String, ByRef TableName As String)
        Function QualifyTableName(ByVal dbName As String, ByVal ownerName As String, ByVal TableName As String) As String
    End Interface

    Public Interface ITransactions
        Sub StartTransaction()
        Sub CommitTransaction()
        Sub AbortTransaction()
        Function InTransaction() As Boolean
    End Interface

    Public Interface IDatabaseCompact
        Sub Compact()
    End Interface

    Public Interface IDatabaseConnectionInfo
        ReadOnly Property ConnectedDatabase() As String
        ReadOnly Property ConnectedUser() As String
    End Interface

    Public Interface IRemoteDatabaseWorkspace
    End Interface

    Public Interface IGeodatabaseRelease2
        ReadOnly Property CurrentRelease() As Boolean
    End Interface

    Public Interface IWorkspaceConfiguration
        ReadOnly Property ConfigurationKeywords() As IEnumConfigurationKeyword
    End Interface

    Public Interface IEnumConfigurationKeyword
        Function [Next]() As IConfigurationKeyword
    End Interface

    Public Interface IConfigurationKeyword
        ReadOnly Property Name() As String
    End Interface

    Public Interface IWorkspaceProperties
        ReadOnly Property [Property](ByVal PropertyGroup As esriWorkspacePropertyGroupType, ByVal PropertyType As Integer) As IWorkspaceProperty
    End Interface

    Public Interface IWorkspaceProperty
        ReadOnly Property IsSupported() As Boolean
    End Interface

    Public Interface IVersionedWorkspace
        ReadOnly Property Versions() As IEnumVersionInfo
        Function FindVersion(ByVal Name As String) As IWorkspace
    End Interface

    Public Interface IEnumVersionInfo
        Function [Next]() As IVersionInfo
        Sub Reset()
    End Interface

    Public Interface IVersionInfo
        ReadOnly Property VersionName() As String
    End Interface

    Public Interface IDataset
        ReadOnly Property Name() As String
        Property BrowseName() As String
        ReadOnly Property FullName() As IName
        ReadOnly Property Workspace() As IWorkspace
        Sub Delete()
        Sub Rename(ByVal Name As String)
    End Interface

    Public Interface IGeoDataset
        ReadOnly Property SpatialReference() As ISpatialReference
    End Interface

    Public Interface IFeatureDataset
        Inherits IDataset
        Function CreateFeatureClass(ByVal Name As String, ByVal Fields As IFields, ByVal CLSID As UID, ByVal EXTCLSID As UID, ByVal FeatureType As esriFeatureType, ByVal ShapeFieldName As String, ByVal ConfigKeyword As String) As IFeatureClass
    End Interface

    Public Interface IEnumDataset
        Function [Next]() As IDataset
        Sub Reset()
    End Interface

    Public Interface IEnumDatasetName
        Function [Next]() As IDatasetName
        Sub Reset()
    End Interface

    Public Interface IName
        Function Open() As Object
    End Interface

    Public Interface IDatasetName
        Property Name() As String
        ReadOnly Property SubsetNames() As IEnumDatasetName
    End Interface

    Public Interface IFeatureClassName
    End Interface

    Public Interface IWorkspaceName
    End Interface

    Public Interface ICompressionInfo
        ReadOnly Property IsCompressed() As Boolean
    End Interface

#End Region

#Region "Drawing"

    Public Interface IFeatureDraw
        Property InvalidArea() As IInvalidArea
        Sub Draw(ByVal drawPhase As ESRI.ArcGIS.esriSystem.esriDrawPhase, ByVal Display As ESRI.ArcGIS.Display.IDisplay, ByVal symbol As ESRI.ArcGIS.Display.ISymbol, ByVal symbolInstalled As Boolean, ByVal Geometry As ESRI.ArcGIS.Geometry.IGeometry, ByVal drawStyle As esriDrawStyle)
    End Interface

    Public Interface IInvalidArea
    End Interface

#End Region

#Region "Filters"

    ''' <summary>An attribute filter: a where clause.</summary>
    Public Class QueryFilter
        Implements IQueryFilter

        Private m_sWhereClause As String = ""

        Public Property WhereClause() As String Implements IQueryFilter.WhereClause
            Get
                Return m_sWhereClause
            End Get
            Set(ByVal value As String)
                m_sWhereClause = If(value, "")
            End Set
        End Property
    End Class

    Public Class QueryFilterClass
        Inherits QueryFilter
    End Class

    ''' <summary>A query filter with a geometry and the spatial relation features must have to it.</summary>
    Public Class SpatialFilter
        Inherits QueryFilter
        Implements ISpatialFilter

        Private m_sGeometryField As String = ""

        Public Property Geometry() As IGeometry Implements ISpatialFilter.Geometry

        Public Property GeometryField() As String Implements ISpatialFilter.GeometryField
            Get
                Return m_sGeometryField
            End Get
            Set(ByVal value As String)
                m_sGeometryField = If(value, "")
            End Set
        End Property

        Public Property SpatialRel() As esriSpatialRelEnum = esriSpatialRelEnum.esriSpatialRelIntersects Implements ISpatialFilter.SpatialRel
    End Class

#End Region

#Region "Fields"

    ''' <summary>One field's description; every property can be set until the field is used.</summary>
    Public Class Field
        Implements IField, IField2, IFieldEdit, IClone

        ''' <summary>A new field with the same description.</summary>
        Public Function Clone() As IClone Implements IClone.Clone
            Return CopyOf(Me)
        End Function

        ''' <summary>True when other describes the same field (name ignoring case, type, length, nulls, default).</summary>
        Public Function IsEqual(ByVal other As IClone) As Boolean Implements IClone.IsEqual
            Dim p As IField = TryCast(other, IField)
            If p Is Nothing Then Return False
            Return String.Equals(p.Name, Name, StringComparison.OrdinalIgnoreCase) AndAlso p.Type = Type AndAlso p.Length = Length AndAlso
                p.IsNullable = IsNullable AndAlso Object.Equals(p.DefaultValue, DefaultValue)
        End Function

        Private m_sName As String = ""
        Private m_sAliasName As String
        Private m_bEditable As Nullable(Of Boolean)

        Public Property Name() As String Implements IField.Name, IFieldEdit.Name
            Get
                Return m_sName
            End Get
            Set(ByVal value As String)
                m_sName = If(value, "")
            End Set
        End Property

        ''' <summary>The alias; the name until one is set.</summary>
        Public Property AliasName() As String Implements IField.AliasName, IFieldEdit.AliasName
            Get
                If String.IsNullOrEmpty(m_sAliasName) Then Return m_sName
                Return m_sAliasName
            End Get
            Set(ByVal value As String)
                m_sAliasName = value
            End Set
        End Property

        Public Property Type() As esriFieldType = esriFieldType.esriFieldTypeString Implements IField.Type, IFieldEdit.Type
        Public Property Length() As Integer Implements IField.Length, IFieldEdit.Length
        Public Property IsNullable() As Boolean = True Implements IField.IsNullable, IFieldEdit.IsNullable

        ''' <summary>False for the object ID and global ID fields unless set otherwise.</summary>
        Public Property Editable() As Boolean Implements IField.Editable
            Get
                If m_bEditable.HasValue Then Return m_bEditable.Value
                Return Type <> esriFieldType.esriFieldTypeOID AndAlso Type <> esriFieldType.esriFieldTypeGlobalID
            End Get
            Set(ByVal value As Boolean)
                m_bEditable = value
            End Set
        End Property

        Public Property DefaultValue() As Object Implements IField.DefaultValue, IFieldEdit.DefaultValue
        Public Property Domain() As IDomain Implements IField.Domain, IFieldEdit.Domain
        Public Property GeometryDef() As IGeometryDef Implements IField.GeometryDef, IFieldEdit.GeometryDef

        ''' <summary>A new field with the same description as pSource.</summary>
        Friend Shared Function CopyOf(ByVal pSource As IField) As Field
            Dim pCopy As New Field
            pCopy.Name = pSource.Name
            If Not String.Equals(pSource.AliasName, pSource.Name) Then pCopy.AliasName = pSource.AliasName
            pCopy.Type = pSource.Type
            pCopy.Length = pSource.Length
            pCopy.IsNullable = pSource.IsNullable
            pCopy.DefaultValue = pSource.DefaultValue
            pCopy.Domain = pSource.Domain
            pCopy.GeometryDef = pSource.GeometryDef
            If pSource.Editable <> pCopy.Editable Then pCopy.Editable = pSource.Editable
            Return pCopy
        End Function
    End Class

    ''' <summary>An ordered list of fields, looked up by name ignoring case.</summary>
    Public Class Fields
        Implements IFields, IFields2, IFieldsEdit

        Private ReadOnly m_pList As New List(Of IField)

        ''' <summary>Setting the count grows the list with empty places or cuts it.</summary>
        Public Property FieldCount() As Integer Implements IFields.FieldCount, IFieldsEdit.FieldCount
            Get
                Return m_pList.Count
            End Get
            Set(ByVal value As Integer)
                If value < 0 Then Throw New ArgumentOutOfRangeException("FieldCount")
                While m_pList.Count < value
                    m_pList.Add(Nothing)
                End While
                If m_pList.Count > value Then m_pList.RemoveRange(value, m_pList.Count - value)
            End Set
        End Property

        ''' <summary>The field at Index; setting one past the end appends it.</summary>
        Public Property Field(ByVal Index As Integer) As IField Implements IFields.Field, IFieldsEdit.Field
            Get
                If Index < 0 OrElse Index >= m_pList.Count Then Throw New ArgumentOutOfRangeException("Index", "Fields.Field: no field at index " & Index & ".")
                Return m_pList(Index)
            End Get
            Set(ByVal value As IField)
                If Index < 0 Then Throw New ArgumentOutOfRangeException("Index")
                If Index >= m_pList.Count Then FieldCount = Index + 1
                m_pList(Index) = value
            End Set
        End Property

        ''' <summary>The index of the field named Name, ignoring case; -1 when there is none.</summary>
        Public Function FindField(ByVal Name As String) As Integer Implements IFields.FindField, IFieldsEdit.FindField
            If Name Is Nothing Then Return -1
            Dim sName As String = Name.Trim()
            For i As Integer = 0 To m_pList.Count - 1
                If m_pList(i) IsNot Nothing AndAlso String.Equals(m_pList(i).Name, sName, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Return -1
        End Function

        ''' <summary>The index of the first field whose alias is Name, ignoring case; -1 when there is none.</summary>
        Public Function FindFieldByAliasName(ByVal Name As String) As Integer Implements IFields.FindFieldByAliasName
            If Name Is Nothing Then Return -1
            Dim sName As String = Name.Trim()
            For i As Integer = 0 To m_pList.Count - 1
                If m_pList(i) IsNot Nothing AndAlso String.Equals(m_pList(i).AliasName, sName, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Return -1
        End Function

        Public Sub AddField(ByVal Field As IField) Implements IFieldsEdit.AddField
            If Field Is Nothing Then Throw New ArgumentNullException("Field")
            m_pList.Add(Field)
        End Sub
    End Class

    ''' <summary>The shape type and spatial reference of a geometry field.</summary>
    Public Class GeometryDef
        Implements IGeometryDef, IGeometryDefEdit

        Public Property GeometryType() As esriGeometryType Implements IGeometryDef.GeometryType, IGeometryDefEdit.GeometryType
        Public Property SpatialReference() As ISpatialReference Implements IGeometryDef.SpatialReference, IGeometryDefEdit.SpatialReference
    End Class

    ''' <summary>An attribute index: its name, its fields, unique or not, ascending or not.</summary>
    Public Class Index
        Implements IIndex, IIndexEdit

        Private m_sName As String = ""

        Public Property Name() As String Implements IIndex.Name, IIndexEdit.Name
            Get
                Return m_sName
            End Get
            Set(ByVal value As String)
                m_sName = If(value, "")
            End Set
        End Property

        Public Property Fields() As IFields Implements IIndex.Fields, IIndexEdit.Fields
        Public Property IsUnique() As Boolean Implements IIndex.IsUnique, IIndexEdit.IsUnique
        Public Property IsAscending() As Boolean = True Implements IIndex.IsAscending, IIndexEdit.IsAscending
    End Class

    ''' <summary>
    ''' Checks fields before a table is made: gives back copies whose names hold only letters,
    ''' digits and underscores, start with a letter and are unique.
    ''' </summary>
    Public Class FieldChecker
        Implements IFieldChecker

        Public Property ValidateWorkspace() As IWorkspace Implements IFieldChecker.ValidateWorkspace

        ''' <summary>
        ''' This stub never reads ValidateWorkspace and always hands back fieldError as Nothing. The
        ''' ArcObjects FieldChecker applies the rules of the workspace it is given, such as reserved
        ''' words and the longest allowed name, and lists each field it had to change in fieldError.
        ''' Code tested against this stub therefore never sees a field error and never gets names
        ''' shortened or changed for a particular workspace.
        ''' </summary>
        Public Sub Validate(ByVal Fields As IFields, ByRef fieldError As IEnumFieldError, ByRef fixedFields As IFields) Implements IFieldChecker.Validate
            If Fields Is Nothing Then Throw New ArgumentNullException("Fields")
            Dim pOut As New Fields
            Dim pUsed As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            For i As Integer = 0 To Fields.FieldCount - 1
                Dim pSource As IField = Fields.Field(i)
                If pSource Is Nothing Then Continue For
                Dim pCopy As Field = Field.CopyOf(pSource)
                Dim sName As String = ValidName(pSource.Name)
                Dim sTry As String = sName
                Dim n As Integer = 1
                While pUsed.Contains(sTry)
                    sTry = sName & "_" & n
                    n += 1
                End While
                pUsed.Add(sTry)
                pCopy.Name = sTry
                pOut.AddField(pCopy)
            Next
            fieldError = Nothing
            fixedFields = pOut
        End Sub

        Private Shared Function ValidName(ByVal sName As String) As String
            Dim sb As New System.Text.StringBuilder
            For Each c As Char In If(sName, "")
                If Char.IsLetterOrDigit(c) OrElse c = "_"c Then sb.Append(c) Else sb.Append("_"c)
            Next
            If sb.Length = 0 OrElse Not Char.IsLetter(sb(0)) Then sb.Insert(0, "F")
            Return sb.ToString()
        End Function
    End Class

#End Region

#Region "Domains"

    ''' <summary>A domain of coded values kept in the order they were added.</summary>
    Public Class CodedValueDomain
        Implements IDomain, ICodedValueDomain

        Private m_sName As String = ""
        Private m_sDescription As String = ""
        Private ReadOnly m_pValues As New List(Of Object)
        Private ReadOnly m_pNames As New List(Of String)

        Public Property Name() As String Implements IDomain.Name
            Get
                Return m_sName
            End Get
            Set(ByVal value As String)
                m_sName = If(value, "")
            End Set
        End Property

        Public Property Description() As String Implements IDomain.Description
            Get
                Return m_sDescription
            End Get
            Set(ByVal value As String)
                m_sDescription = If(value, "")
            End Set
        End Property

        Public Property FieldType() As esriFieldType = esriFieldType.esriFieldTypeInteger Implements IDomain.FieldType
        Public Property MergePolicy() As esriMergePolicyType = esriMergePolicyType.esriMPTDefaultValue Implements IDomain.MergePolicy
        Public Property SplitPolicy() As esriSplitPolicyType = esriSplitPolicyType.esriSPTDefaultValue Implements IDomain.SplitPolicy

        ''' <summary>Adds a code; a value already in the domain is refused.</summary>
        Public Sub AddCode(ByVal Value As Object, ByVal Name As String) Implements ICodedValueDomain.AddCode
            For Each o As Object In m_pValues
                If Object.Equals(o, Value) Then Throw New ArgumentException("CodedValueDomain.AddCode: the value " & CStr(Value) & " is already in domain " & m_sName & ".")
            Next
            m_pValues.Add(Value)
            m_pNames.Add(Name)
        End Sub

        ''' <summary>The number of codes (for the stand-in's own use).</summary>
        Public ReadOnly Property CodeCount() As Integer
            Get
                Return m_pValues.Count
            End Get
        End Property

        ''' <summary>The value of code Index (for the stand-in's own use).</summary>
        Public ReadOnly Property CodeValue(ByVal Index As Integer) As Object
            Get
                Return m_pValues(Index)
            End Get
        End Property

        ''' <summary>The description of code Index (for the stand-in's own use).</summary>
        Public ReadOnly Property CodeName(ByVal Index As Integer) As String
            Get
                Return m_pNames(Index)
            End Get
        End Property
    End Class

#End Region

#Region "Sorting, statistics and relationships"

    ''' <summary>A search cursor over rows already read (the rows of a sort, for one).</summary>
    Friend Class RowListCursor
        Implements ICursor, IFeatureCursor

        Private ReadOnly m_pRows As IList(Of IRow)
        Private m_iNext As Integer

        Public Sub New(ByVal pRows As IList(Of IRow), ByVal pFields As IFields)
            m_pRows = pRows
            Me.Fields = pFields
            If Fields Is Nothing AndAlso pRows.Count > 0 Then Me.Fields = pRows(0).Fields
        End Sub

        Public ReadOnly Property Fields() As IFields Implements ICursor.Fields, IFeatureCursor.Fields

        Public Function FindField(ByVal Name As String) As Integer Implements ICursor.FindField, IFeatureCursor.FindField
            If Fields Is Nothing Then Return -1
            Return Fields.FindField(Name)
        End Function

        Public Function NextRow() As IRow Implements ICursor.NextRow
            If m_iNext >= m_pRows.Count Then Return Nothing
            m_iNext += 1
            Return m_pRows(m_iNext - 1)
        End Function

        Public Function NextFeature() As IFeature Implements IFeatureCursor.NextFeature
            Return CType(NextRow(), IFeature)
        End Function

        Public Function InsertRow(ByVal buffer As IRowBuffer) As Object Implements ICursor.InsertRow
            Throw New NotSupportedException("RowListCursor.InsertRow: a search cursor does not insert.")
        End Function

        Public Function InsertFeature(ByVal buffer As IFeatureBuffer) As Object Implements IFeatureCursor.InsertFeature
            Throw New NotSupportedException("RowListCursor.InsertFeature: a search cursor does not insert.")
        End Function

        Public Sub UpdateRow(ByVal Row As IRow) Implements ICursor.UpdateRow
            Throw New NotSupportedException("RowListCursor.UpdateRow: a search cursor does not update.")
        End Sub

        Public Sub UpdateFeature(ByVal Feature As IFeature) Implements IFeatureCursor.UpdateFeature
            Throw New NotSupportedException("RowListCursor.UpdateFeature: a search cursor does not update.")
        End Sub

        Public Sub DeleteRow() Implements ICursor.DeleteRow
            Throw New NotSupportedException("RowListCursor.DeleteRow: a search cursor does not delete.")
        End Sub

        Public Sub DeleteFeature() Implements IFeatureCursor.DeleteFeature
            Throw New NotSupportedException("RowListCursor.DeleteFeature: a search cursor does not delete.")
        End Sub

        Public Sub Flush() Implements ICursor.Flush, IFeatureCursor.Flush
        End Sub
    End Class

    ''' <summary>Field values compared as the host sorts them: nulls first, numbers, dates, text.</summary>
    Friend NotInheritable Class ValueOrder
        Private Sub New()
        End Sub

        Friend Shared Function IsNull(ByVal v As Object) As Boolean
            Return v Is Nothing OrElse TypeOf v Is DBNull
        End Function

        Private Shared Function IsNumber(ByVal v As Object) As Boolean
            Select Case Global.System.Type.GetTypeCode(v.GetType())
                Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32,
                     TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                    Return True
            End Select
            Return False
        End Function

        Friend Shared Function Compare(ByVal a As Object, ByVal b As Object, ByVal bCaseSensitive As Boolean) As Integer
            Dim bNullA As Boolean = IsNull(a), bNullB As Boolean = IsNull(b)
            If bNullA OrElse bNullB Then Return If(bNullA, 0, 1) - If(bNullB, 0, 1)
            If IsNumber(a) AndAlso IsNumber(b) Then Return Convert.ToDouble(a).CompareTo(Convert.ToDouble(b))
            If TypeOf a Is Date AndAlso TypeOf b Is Date Then Return CDate(a).CompareTo(CDate(b))
            Return String.Compare(Convert.ToString(a, Global.System.Globalization.CultureInfo.InvariantCulture),
                                  Convert.ToString(b, Global.System.Globalization.CultureInfo.InvariantCulture),
                                  If(bCaseSensitive, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase))
        End Function
    End Class

    ''' <summary>
    ''' Sorts the rows of a table that pass a query filter on a comma-separated list of fields,
    ''' each ascending unless set otherwise; rows that tie keep the table's order.
    ''' </summary>
    Public Class TableSort
        Implements ITableSort

        Private m_pTable As ITable
        Private m_sFields As String = ""
        Private ReadOnly m_pDescending As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Private m_pQueryFilter As IQueryFilter
        Private m_pSorted As List(Of IRow)
        Private m_pSortedFields As IFields

        Public Property Table() As ITable Implements ITableSort.Table
            Get
                Return m_pTable
            End Get
            Set(ByVal value As ITable)
                m_pTable = value
                m_pSorted = Nothing
            End Set
        End Property

        Public Property Fields() As String Implements ITableSort.Fields
            Get
                Return m_sFields
            End Get
            Set(ByVal value As String)
                m_sFields = If(value, "")
                m_pSorted = Nothing
            End Set
        End Property

        Public Property Ascending(ByVal Field As String) As Boolean Implements ITableSort.Ascending
            Get
                Return Not m_pDescending.Contains(If(Field, "").Trim())
            End Get
            Set(ByVal value As Boolean)
                Dim sField As String = If(Field, "").Trim()
                If value Then m_pDescending.Remove(sField) Else m_pDescending.Add(sField)
                m_pSorted = Nothing
            End Set
        End Property

        Public Property QueryFilter() As IQueryFilter Implements ITableSort.QueryFilter
            Get
                Return m_pQueryFilter
            End Get
            Set(ByVal value As IQueryFilter)
                m_pQueryFilter = value
                m_pSorted = Nothing
            End Set
        End Property

        ''' <summary>
        ''' TrackCancel is ignored here, so this sort always reads and orders every row once it
        ''' starts. In ArcObjects a TableSort can be cancelled part way through by the ITrackCancel
        ''' passed to Sort.
        ''' </summary>
        Public Sub Sort(ByVal TrackCancel As ITrackCancel) Implements ITableSort.Sort
            If m_pTable Is Nothing Then Throw New InvalidOperationException("TableSort.Sort: no table set.")
            Dim sNames As New List(Of String)
            For Each s As String In m_sFields.Split(","c)
                If s.Trim() <> "" Then sNames.Add(s.Trim())
            Next

            Dim pCursor As ICursor = m_pTable.Search(m_pQueryFilter, False)
            Dim pRows As New List(Of IRow)
            Dim pRow As IRow = pCursor.NextRow()
            Do Until pRow Is Nothing
                pRows.Add(pRow)
                pRow = pCursor.NextRow()
            Loop

            Dim pFields As IFields = pCursor.Fields
            If pFields Is Nothing AndAlso pRows.Count > 0 Then pFields = pRows(0).Fields
            Dim lIdx(sNames.Count - 1) As Integer
            For i As Integer = 0 To sNames.Count - 1
                lIdx(i) = If(pFields Is Nothing, -1, pFields.FindField(sNames(i)))
                If lIdx(i) < 0 Then Throw New ArgumentException("TableSort.Sort: the table has no field " & sNames(i) & ".")
            Next

            Dim lOrder(pRows.Count - 1) As Integer
            For i As Integer = 0 To pRows.Count - 1
                lOrder(i) = i
            Next
            Global.System.Array.Sort(lOrder, Function(a As Integer, b As Integer) As Integer
                                          For k As Integer = 0 To sNames.Count - 1
                                              Dim c As Integer = ValueOrder.Compare(pRows(a).Value(lIdx(k)), pRows(b).Value(lIdx(k)), False)
                                              If c <> 0 Then Return If(Ascending(sNames(k)), c, -c)
                                          Next
                                          Return a.CompareTo(b)
                                      End Function)

            m_pSorted = New List(Of IRow)(pRows.Count)
            For Each i As Integer In lOrder
                m_pSorted.Add(pRows(i))
            Next
            m_pSortedFields = pFields
        End Sub

        ''' <summary>A cursor over the sorted rows; sorts first when Sort was not called.</summary>
        Public ReadOnly Property Rows() As ICursor Implements ITableSort.Rows
            Get
                If m_pSorted Is Nothing Then Sort(Nothing)
                Return New RowListCursor(m_pSorted, m_pSortedFields)
            End Get
        End Property
    End Class

    ''' <summary>The distinct values of one field over the rows of a cursor, in ascending order.</summary>
    Public Class DataStatistics
        Implements IDataStatistics

        Private m_sField As String = ""
        Private m_pCursor As ICursor
        Private m_pValues As List(Of Object)

        Public Property Field() As String Implements IDataStatistics.Field
            Get
                Return m_sField
            End Get
            Set(ByVal value As String)
                m_sField = If(value, "")
                m_pValues = Nothing
            End Set
        End Property

        Public Property Cursor() As ICursor Implements IDataStatistics.Cursor
            Get
                Return m_pCursor
            End Get
            Set(ByVal value As ICursor)
                m_pCursor = value
                m_pValues = Nothing
            End Set
        End Property

        ''' <summary>Reads the cursor once; null values are left out.</summary>
        Private Function Values() As List(Of Object)
            If m_pValues IsNot Nothing Then Return m_pValues
            If m_pCursor Is Nothing Then Throw New InvalidOperationException("DataStatistics: no cursor set.")
            Dim pSeen As New HashSet(Of Object)
            Dim pList As New List(Of Object)
            Dim lIdx As Integer = -1
            Dim pRow As IRow = m_pCursor.NextRow()
            Do Until pRow Is Nothing
                If lIdx < 0 Then
                    lIdx = pRow.Fields.FindField(m_sField)
                    If lIdx < 0 Then Throw New ArgumentException("DataStatistics: the cursor has no field " & m_sField & ".")
                End If
                Dim v As Object = pRow.Value(lIdx)
                If Not ValueOrder.IsNull(v) AndAlso pSeen.Add(v) Then pList.Add(v)
                pRow = m_pCursor.NextRow()
            Loop
            pList.Sort(Function(a As Object, b As Object) ValueOrder.Compare(a, b, True))
            m_pValues = pList
            Return m_pValues
        End Function

        Public ReadOnly Property UniqueValues() As System.Collections.IEnumerator Implements IDataStatistics.UniqueValues
            Get
                Return Values().GetEnumerator()
            End Get
        End Property

        Public ReadOnly Property UniqueValueCount() As Integer Implements IDataStatistics.UniqueValueCount
            Get
                Return Values().Count
            End Get
        End Property
    End Class

    ''' <summary>Makes relationship classes that join two classes on key fields, kept in memory.</summary>
    Public Class MemoryRelationshipClassFactory
        Implements IMemoryRelationshipClassFactory

        Public Function Open(ByVal Name As String, ByVal OriginClass As IObjectClass, ByVal OriginForeignKey As String, ByVal DestinationClass As IObjectClass, ByVal DestinationForeignKey As String, ByVal ForwardPathLabel As String, ByVal BackwardPathLabel As String, ByVal Cardinality As esriRelCardinality) As IRelationshipClass Implements IMemoryRelationshipClassFactory.Open
            If OriginClass Is Nothing Then Throw New ArgumentNullException("OriginClass")
            If DestinationClass Is Nothing Then Throw New ArgumentNullException("DestinationClass")
            Return New MemoryRelationshipClass(Name, OriginClass, OriginForeignKey, DestinationClass, DestinationForeignKey, ForwardPathLabel, BackwardPathLabel, Cardinality)
        End Function
    End Class

    ''' <summary>A relationship class made by MemoryRelationshipClassFactory.</summary>
    Friend Class MemoryRelationshipClass
        Implements IRelationshipClass

        Friend ReadOnly Name As String
        Friend ReadOnly OriginClass As IObjectClass
        Friend ReadOnly OriginForeignKey As String
        Friend ReadOnly DestinationClass As IObjectClass
        Friend ReadOnly DestinationForeignKey As String
        Friend ReadOnly ForwardPathLabel As String
        Friend ReadOnly BackwardPathLabel As String
        Friend ReadOnly Cardinality As esriRelCardinality

        Friend Sub New(ByVal sName As String, ByVal pOrigin As IObjectClass, ByVal sOriginKey As String, ByVal pDestination As IObjectClass, ByVal sDestinationKey As String, ByVal sForward As String, ByVal sBackward As String, ByVal eCardinality As esriRelCardinality)
            Name = sName
            OriginClass = pOrigin
            OriginForeignKey = sOriginKey
            DestinationClass = pDestination
            DestinationForeignKey = sDestinationKey
            ForwardPathLabel = sForward
            BackwardPathLabel = sBackward
            Cardinality = eCardinality
        End Sub

        Public Function GetObjectsRelatedToObjectSet(ByVal anObjectSet As ISet) As ISet Implements IRelationshipClass.GetObjectsRelatedToObjectSet
            If anObjectSet Is Nothing Then Throw New ArgumentNullException("anObjectSet")
            Dim pOut As New ESRI.ArcGIS.esriSystem.Set
            Dim pKeys As New List(Of Object)
            Dim bFromOrigin As Boolean = True
            anObjectSet.Reset()
            Dim o As Object = anObjectSet.Next()
            Do Until o Is Nothing
                Dim pRow As IRow = TryCast(o, IRow)
                If pRow IsNot Nothing Then
                    bFromOrigin = Not (pRow.Table Is DestinationClass AndAlso pRow.Table IsNot OriginClass)
                    Dim i As Integer = pRow.Fields.FindField(If(bFromOrigin, OriginForeignKey, DestinationForeignKey))
                    If i < 0 Then Throw New ArgumentException("MemoryRelationshipClass: the object has no key field.")
                    If Not ValueOrder.IsNull(pRow.Value(i)) Then pKeys.Add(pRow.Value(i))
                End If
                o = anObjectSet.Next()
            Loop
            anObjectSet.Reset()
            Dim pOther As ITable = TryCast(If(bFromOrigin, DestinationClass, OriginClass), ITable)
            If pOther Is Nothing OrElse pKeys.Count = 0 Then Return pOut
            Dim iKey As Integer = pOther.FindField(If(bFromOrigin, DestinationForeignKey, OriginForeignKey))
            If iKey < 0 Then Throw New ArgumentException("MemoryRelationshipClass: the related class has no key field.")
            Dim pCursor As ICursor = pOther.Search(Nothing, False)
            Dim pRelated As IRow = pCursor.NextRow()
            Do Until pRelated Is Nothing
                For Each k As Object In pKeys
                    If ValueOrder.Compare(k, pRelated.Value(iKey), False) = 0 Then
                        pOut.Add(pRelated)
                        Exit For
                    End If
                Next
                pRelated = pCursor.NextRow()
            Loop
            pOut.Reset()
            Return pOut
        End Function
    End Class

#End Region

#Region "Enumerations"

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
        esriSpatialRelEnvelopeIntersects = 1
        esriSpatialRelContains = 2
        esriSpatialRelWithin = 3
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
        esriFileSystemWorkspace = 2
    End Enum

#End Region

End Namespace
