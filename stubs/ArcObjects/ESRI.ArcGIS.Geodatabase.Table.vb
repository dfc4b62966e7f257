' Stand-in for the ArcGIS host's ESRI.ArcGIS.Geodatabase library: tables, feature classes, rows, cursors and selections (not the host's code).
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Geodatabase

    ''' <summary>What a class keeps besides its rows (name, fields, counters); copied whole for undo.</summary>
    Friend Class ClassInfo
        Friend Name As String = ""
        Friend AliasName As String = ""
        Friend BrowseName As String
        Friend ClassID As Integer
        Friend NextOID As Integer = 1
        Friend IsFeatureClass As Boolean
        Friend Fields As New Fields
        Friend Indexes As New List(Of IIndex)
        Friend FeatureDataset As String = ""
        Friend CLSID As UID
        Friend EXTCLSID As UID

        Friend Function Copy() As ClassInfo
            Dim p As ClassInfo = CType(MemberwiseClone(), ClassInfo)
            p.Fields = New Fields
            For i As Integer = 0 To Fields.FieldCount - 1
                p.Fields.AddField(Field.CopyOf(Fields.Field(i)))
            Next
            p.Indexes = New List(Of IIndex)(Indexes)
            Return p
        End Function

        Friend ReadOnly Property OIDIndex() As Integer
            Get
                For i As Integer = 0 To Fields.FieldCount - 1
                    If Fields.Field(i).Type = esriFieldType.esriFieldTypeOID Then Return i
                Next
                Return -1
            End Get
        End Property

        Friend ReadOnly Property ShapeIndex() As Integer
            Get
                For i As Integer = 0 To Fields.FieldCount - 1
                    If Fields.Field(i).Type = esriFieldType.esriFieldTypeGeometry Then Return i
                Next
                Return -1
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A table of a workspace: its rows live in a System.Data.DataTable whose columns are the fields
    ''' in the same order; the object ID column is the primary key.
    ''' </summary>
    Public Class Table
        Implements ITable, IObjectClass, IDataset, ISchemaLock, IClassSchemaEdit, IVersionedObject

        Friend ReadOnly m_pWS As Geodatabase.Workspace
        Friend Info As ClassInfo
        Friend Data As DataTable

        Friend Sub New(ByVal pWS As Geodatabase.Workspace, ByVal pInfo As ClassInfo)
            m_pWS = pWS
            Info = pInfo
            Data = BuildDataTable(pInfo)
        End Sub

#Region "Columns and values"

        Friend Shared Function ColumnType(ByVal eType As esriFieldType) As Global.System.Type
            Select Case eType
                Case esriFieldType.esriFieldTypeOID, esriFieldType.esriFieldTypeInteger
                    Return GetType(Integer)
                Case esriFieldType.esriFieldTypeSmallInteger
                    Return GetType(Short)
                Case esriFieldType.esriFieldTypeSingle
                    Return GetType(Single)
                Case esriFieldType.esriFieldTypeDouble
                    Return GetType(Double)
                Case esriFieldType.esriFieldTypeDate
                    Return GetType(Date)
                Case esriFieldType.esriFieldTypeString, esriFieldType.esriFieldTypeGUID, esriFieldType.esriFieldTypeGlobalID
                    Return GetType(String)
                Case Else
                    Return GetType(Object)
            End Select
        End Function

        Friend Shared Function NewColumn(ByVal pField As IField) As DataColumn
            Return New DataColumn(pField.Name, ColumnType(pField.Type))
        End Function

        Friend Shared Function BuildDataTable(ByVal pInfo As ClassInfo) As DataTable
            Dim dt As New DataTable(pInfo.Name)
            For i As Integer = 0 To pInfo.Fields.FieldCount - 1
                Dim pCol As DataColumn = NewColumn(pInfo.Fields.Field(i))
                dt.Columns.Add(pCol)
                SetColumnDefault(pCol, pInfo.Fields.Field(i))
            Next
            Dim iOID As Integer = pInfo.OIDIndex
            If iOID >= 0 Then dt.PrimaryKey = New DataColumn() {dt.Columns(iOID)}
            Return dt
        End Function

        Private Shared Sub SetColumnDefault(ByVal pCol As DataColumn, ByVal pField As IField)
            If pField.Type = esriFieldType.esriFieldTypeOID OrElse pField.Type = esriFieldType.esriFieldTypeGeometry Then Return
            Dim o As Object = pField.DefaultValue
            If ValueOrder.IsNull(o) Then Return
            pCol.DefaultValue = ToColumnValue(pField, o)
        End Sub

        ''' <summary>A value as the column of pField holds it: DBNull for null, converted to the field's type.</summary>
        Friend Shared Function ToColumnValue(ByVal pField As IField, ByVal o As Object) As Object
            If ValueOrder.IsNull(o) Then Return DBNull.Value
            Dim inv As Global.System.Globalization.CultureInfo = Global.System.Globalization.CultureInfo.InvariantCulture
            Select Case pField.Type
                Case esriFieldType.esriFieldTypeOID, esriFieldType.esriFieldTypeInteger
                    If TypeOf o Is String AndAlso CStr(o).Trim() = "" Then Return DBNull.Value
                    Return Convert.ToInt32(o, inv)
                Case esriFieldType.esriFieldTypeSmallInteger
                    If TypeOf o Is String AndAlso CStr(o).Trim() = "" Then Return DBNull.Value
                    Return Convert.ToInt16(o, inv)
                Case esriFieldType.esriFieldTypeSingle
                    If TypeOf o Is String AndAlso CStr(o).Trim() = "" Then Return DBNull.Value
                    Return Convert.ToSingle(o, inv)
                Case esriFieldType.esriFieldTypeDouble
                    If TypeOf o Is String AndAlso CStr(o).Trim() = "" Then Return DBNull.Value
                    Return Convert.ToDouble(o, inv)
                Case esriFieldType.esriFieldTypeDate
                    If TypeOf o Is String Then
                        If CStr(o).Trim() = "" Then Return DBNull.Value
                        Return Date.Parse(CStr(o), inv, Global.System.Globalization.DateTimeStyles.RoundtripKind)
                    End If
                    Return CDate(o)
                Case esriFieldType.esriFieldTypeString, esriFieldType.esriFieldTypeGUID, esriFieldType.esriFieldTypeGlobalID
                    Dim sValue As String = Convert.ToString(o, inv)
                    If pField.Type = esriFieldType.esriFieldTypeString AndAlso pField.Length > 0 AndAlso sValue.Length > pField.Length Then
                        Throw New Global.System.Runtime.InteropServices.COMException("The value for field " & pField.Name & " is longer than its " & pField.Length & " characters.")
                    End If
                    Return sValue
                Case esriFieldType.esriFieldTypeGeometry
                    ' Any IGeometry is accepted, whatever geometry type, Z or M awareness the
                    ' class's GeometryDef declares, and it is stored without projecting it to the
                    ' class's spatial reference. In ArcGIS, storing for example a point in a
                    ' polygon class fails.
                    If Not TypeOf o Is IGeometry Then Throw New ArgumentException("The value for field " & pField.Name & " is not a geometry.")
                    Return ShapeText.CopyOf(CType(o, IGeometry))
                Case Else
                    Return o
            End Select
        End Function

        ''' <summary>The values of a stored row, one per field; shapes are copies.</summary>
        Friend Function ReadValues(ByVal dr As DataRow) As Object()
            Dim o(Info.Fields.FieldCount - 1) As Object
            For i As Integer = 0 To o.Length - 1
                Dim v As Object = dr(i)
                If TypeOf v Is IGeometry Then v = ShapeText.CopyOf(CType(v, IGeometry))
                o(i) = v
            Next
            Return o
        End Function

        ''' <summary>Writes the values (all but the object ID) into a stored row.</summary>
        Friend Sub WriteValues(ByVal dr As DataRow, ByVal oValues() As Object)
            Dim iOID As Integer = Info.OIDIndex
            For i As Integer = 0 To Math.Min(oValues.Length, Info.Fields.FieldCount) - 1
                If i = iOID Then Continue For
                dr(i) = ToColumnValue(Info.Fields.Field(i), oValues(i))
            Next
            ' The geodatabase keeps the shape's length and area in their fields.
            Dim iShape As Integer = Info.ShapeIndex
            If iShape < 0 OrElse iShape >= oValues.Length Then Exit Sub
            Dim pShape As ESRI.ArcGIS.Geometry.IGeometry = TryCast(oValues(iShape), ESRI.ArcGIS.Geometry.IGeometry)
            Dim sShape As String = Info.Fields.Field(iShape).Name
            Dim iLength As Integer = Info.Fields.FindField(sShape & "_Length")
            Dim iArea As Integer = Info.Fields.FindField(sShape & "_Area")
            If iLength >= 0 Then dr(iLength) = If(TypeOf pShape Is ESRI.ArcGIS.Geometry.ICurve AndAlso Not pShape.IsEmpty, CObj(CType(pShape, ESRI.ArcGIS.Geometry.ICurve).Length), DBNull.Value)
            If iArea >= 0 Then dr(iArea) = If(TypeOf pShape Is ESRI.ArcGIS.Geometry.IArea AndAlso Not pShape.IsEmpty, CObj(CType(pShape, ESRI.ArcGIS.Geometry.IArea).Area), DBNull.Value)
        End Sub

        ''' <summary>The values a new row starts with: the fields' defaults, null elsewhere.</summary>
        Friend Function DefaultValues() As Object()
            Dim o(Info.Fields.FieldCount - 1) As Object
            For i As Integer = 0 To o.Length - 1
                Dim pField As IField = Info.Fields.Field(i)
                If pField.Type = esriFieldType.esriFieldTypeOID OrElse pField.Type = esriFieldType.esriFieldTypeGeometry OrElse ValueOrder.IsNull(pField.DefaultValue) Then
                    o(i) = DBNull.Value
                Else
                    o(i) = ToColumnValue(pField, pField.DefaultValue)
                End If
            Next
            Return o
        End Function

        Friend Function FindDataRow(ByVal lOID As Integer) As DataRow
            If Data.PrimaryKey.Length = 0 Then Return Nothing
            Return Data.Rows.Find(lOID)
        End Function

        ''' <summary>Stores a new row with the values given; its object ID is the next of the class.</summary>
        Friend Function AddDataRow(ByVal oValues() As Object) As Integer
            Dim dr As DataRow = Data.NewRow()
            Dim lOID As Integer = Info.NextOID
            Info.NextOID += 1
            If Info.OIDIndex >= 0 Then dr(Info.OIDIndex) = lOID
            If oValues IsNot Nothing Then WriteValues(dr, oValues)
            Data.Rows.Add(dr)
            Return lOID
        End Function

        Friend Function MakeRow(ByVal dr As DataRow) As Row
            Dim lOID As Integer = CInt(dr(Info.OIDIndex))
            If Info.IsFeatureClass Then Return New Feature(Me, lOID, ReadValues(dr), False)
            Return New Row(Me, lOID, ReadValues(dr), False)
        End Function

#End Region

#Region "Queries"

        ''' <summary>The object IDs of the rows that pass the filter, in object ID order.</summary>
        Friend Function FindOIDs(ByVal pFilter As IQueryFilter) As List(Of Integer)
            Dim iOID As Integer = Info.OIDIndex
            Dim sWhere As String = If(pFilter Is Nothing, "", If(pFilter.WhereClause, ""))
            ' Rows always come back in ascending object ID order, and the filter's SubFields and
            ' PostfixClause are not read, so every row carries all fields and any ORDER BY is
            ' ignored. ArcGIS fetches only the listed subfields (plus the required ones), honours
            ' a postfix ORDER BY, and otherwise promises no order.
            Dim sSort As String = "[" & Data.Columns(iOID).ColumnName & "] ASC"
            Dim pRows() As DataRow
            If sWhere.Trim() = "" Then
                pRows = Data.Select("", sSort)
            Else
                ' The where clause is run through the DataTable filter expression language, so
                ' only what that syntax understands works. SQL functions the geodatabase accepts,
                ' such as UPPER, and date literals written as date 'yyyy-mm-dd' fail here, though
                ' they work against a real geodatabase.
                pRows = Data.Select(WhereSql.ToFilterExpression(sWhere), sSort)
            End If
            Dim pSpatial As ISpatialFilter = TryCast(pFilter, ISpatialFilter)
            Dim pList As New List(Of Integer)(pRows.Length)
            For Each dr As DataRow In pRows
                If pSpatial IsNot Nothing AndAlso pSpatial.Geometry IsNot Nothing Then
                    Dim iShape As Integer = -1
                    If Not String.IsNullOrEmpty(pSpatial.GeometryField) Then iShape = Info.Fields.FindField(pSpatial.GeometryField)
                    If iShape < 0 Then iShape = Info.ShapeIndex
                    If iShape < 0 Then Throw New ArgumentException("Table " & Info.Name & " has no geometry field for a spatial filter.")
                    Dim pShape As IGeometry = TryCast(dr(iShape), IGeometry)
                    If pShape Is Nothing OrElse Not SpatialTest.Passes(pSpatial.Geometry, pSpatial.SpatialRel, pShape) Then Continue For
                End If
                pList.Add(CInt(dr(iOID)))
            Next
            Return pList
        End Function

#End Region

#Region "IClass, IObjectClass"

        Public ReadOnly Property Fields() As IFields Implements IClass.Fields
            Get
                Return Info.Fields
            End Get
        End Property

        Public Function FindField(ByVal Name As String) As Integer Implements IClass.FindField
            Return Info.Fields.FindField(Name)
        End Function

        ''' <summary>Adds a column; the rows already stored hold null in it.</summary>
        Public Sub AddField(ByVal Field As IField) Implements IClass.AddField
            If Field Is Nothing Then Throw New ArgumentNullException("Field")
            If Info.Fields.FindField(Field.Name) >= 0 Then Throw New ArgumentException("Table " & Info.Name & " already has a field " & Field.Name & ".")
            Dim pCopy As Field = Geodatabase.Field.CopyOf(Field)
            Dim pCol As DataColumn = NewColumn(pCopy)
            Data.Columns.Add(pCol)
            SetColumnDefault(pCol, pCopy)
            Info.Fields.AddField(pCopy)
        End Sub

        Public Sub DeleteField(ByVal Field As IField) Implements IClass.DeleteField
            If Field Is Nothing Then Throw New ArgumentNullException("Field")
            Dim i As Integer = Info.Fields.FindField(Field.Name)
            If i < 0 Then Throw New ArgumentException("Table " & Info.Name & " has no field " & Field.Name & ".")
            Dim eType As esriFieldType = Info.Fields.Field(i).Type
            If eType = esriFieldType.esriFieldTypeOID OrElse (Info.IsFeatureClass AndAlso eType = esriFieldType.esriFieldTypeGeometry) Then
                Throw New InvalidOperationException("The field " & Field.Name & " of " & Info.Name & " is required and cannot be deleted.")
            End If
            Data.Columns.RemoveAt(i)
            Dim pNew As New Fields
            For k As Integer = 0 To Info.Fields.FieldCount - 1
                If k <> i Then pNew.AddField(Info.Fields.Field(k))
            Next
            Info.Fields = pNew
            Info.Indexes.RemoveAll(Function(x As IIndex) x.Fields IsNot Nothing AndAlso x.Fields.FindField(Field.Name) >= 0)
        End Sub

        Public Sub AddIndex(ByVal Index As IIndex) Implements IClass.AddIndex
            If Index Is Nothing Then Throw New ArgumentNullException("Index")
            For Each p As IIndex In Info.Indexes
                If String.Equals(p.Name, Index.Name, StringComparison.OrdinalIgnoreCase) Then Throw New ArgumentException("Table " & Info.Name & " already has an index " & Index.Name & ".")
            Next
            If Index.Fields IsNot Nothing Then
                For i As Integer = 0 To Index.Fields.FieldCount - 1
                    If Info.Fields.FindField(Index.Fields.Field(i).Name) < 0 Then Throw New ArgumentException("Table " & Info.Name & " has no field " & Index.Fields.Field(i).Name & " to index.")
                Next
            End If
            Info.Indexes.Add(Index)
        End Sub

        Public Sub DeleteIndex(ByVal Index As IIndex) Implements IClass.DeleteIndex
            If Index Is Nothing Then Throw New ArgumentNullException("Index")
            Dim n As Integer = Info.Indexes.RemoveAll(Function(x As IIndex) String.Equals(x.Name, Index.Name, StringComparison.OrdinalIgnoreCase))
            If n = 0 Then Throw New ArgumentException("Table " & Info.Name & " has no index " & Index.Name & ".")
        End Sub

        Public ReadOnly Property Indexes() As IIndexes Implements IClass.Indexes
            Get
                Return New IndexList(Info.Indexes)
            End Get
        End Property

        Public ReadOnly Property HasOID() As Boolean Implements IClass.HasOID
            Get
                Return Info.OIDIndex >= 0
            End Get
        End Property

        Public ReadOnly Property OIDFieldName() As String Implements IClass.OIDFieldName
            Get
                Dim i As Integer = Info.OIDIndex
                Return If(i < 0, "", Info.Fields.Field(i).Name)
            End Get
        End Property

        Public ReadOnly Property CLSID() As UID Implements IClass.CLSID
            Get
                Return Info.CLSID
            End Get
        End Property

        Public ReadOnly Property EXTCLSID() As UID Implements IClass.EXTCLSID
            Get
                Return Info.EXTCLSID
            End Get
        End Property

        ''' <summary>No class extension: Nothing.</summary>
        Public ReadOnly Property ExtensionProperties() As IPropertySet Implements IClass.ExtensionProperties
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property AliasName() As String Implements IObjectClass.AliasName
            Get
                Return If(String.IsNullOrEmpty(Info.AliasName), Info.Name, Info.AliasName)
            End Get
        End Property

#End Region

#Region "ITable"

        ''' <summary>A new row, stored at once with the fields' defaults; its first Store counts as its creation.</summary>
        Public Function CreateRow() As IRow Implements ITable.CreateRow
            Dim oValues() As Object = DefaultValues()
            Dim lOID As Integer = AddDataRow(oValues)
            If Info.OIDIndex >= 0 Then oValues(Info.OIDIndex) = lOID
            If Info.IsFeatureClass Then Return New Feature(Me, lOID, oValues, True)
            Return New Row(Me, lOID, oValues, True)
        End Function

        Public Function GetRow(ByVal OID As Integer) As IRow Implements ITable.GetRow
            Dim dr As DataRow = FindDataRow(OID)
            If dr Is Nothing Then Throw New Global.System.Runtime.InteropServices.COMException("Table " & Info.Name & " has no row with object ID " & OID & ".")
            Return MakeRow(dr)
        End Function

        Public Function CreateRowBuffer() As IRowBuffer Implements ITable.CreateRowBuffer
            If Info.IsFeatureClass Then Return New Feature(Me, -1, DefaultValues(), False)
            Return New Row(Me, -1, DefaultValues(), False)
        End Function

        Public Function RowCount(ByVal QueryFilter As IQueryFilter) As Integer Implements ITable.RowCount
            Return FindOIDs(QueryFilter).Count
        End Function

        ''' <summary>
        ''' Recycling is ignored, here and in Update, GetFeatures and SelectionSet.Search: each
        ''' NextRow builds a new, independent row. In ArcGIS a recycling cursor hands back the same
        ''' row object each time, overwritten with the next row's values.
        ''' </summary>
        Public Function Search(ByVal QueryFilter As IQueryFilter, ByVal Recycling As Boolean) As ICursor Implements ITable.Search
            Return New RowCursor(Me, FindOIDs(QueryFilter), RowCursor.Mode.Search)
        End Function

        Public Function Update(ByVal QueryFilter As IQueryFilter, ByVal Recycling As Boolean) As ICursor Implements ITable.Update
            Return New RowCursor(Me, FindOIDs(QueryFilter), RowCursor.Mode.Update)
        End Function

        ''' <summary>
        ''' useBuffering is ignored and InsertRow writes each row at once. In ArcGIS a buffered
        ''' insert cursor may hold rows until Flush is called or the cursor is released.
        ''' </summary>
        Public Function Insert(ByVal useBuffering As Boolean) As ICursor Implements ITable.Insert
            Return New RowCursor(Me, New List(Of Integer), RowCursor.Mode.Insert)
        End Function

        Public Function [Select](ByVal QueryFilter As IQueryFilter, ByVal selType As esriSelectionType, ByVal selOption As esriSelectionOption, ByVal selectionContainer As IWorkspace) As ISelectionSet Implements ITable.Select
            ' selType, selOption and selectionContainer are ignored, so every matching row is
            ' added. ArcGIS adds only the first matching row for esriSelectionOptionOnlyOne and
            ' returns an empty set for esriSelectionOptionEmpty.
            Dim pSet As New SelectionSet(Me)
            For Each l As Integer In FindOIDs(QueryFilter)
                pSet.Add(l)
            Next
            Return pSet
        End Function

        Public Sub DeleteSearchedRows(ByVal QueryFilter As IQueryFilter) Implements ITable.DeleteSearchedRows
            For Each l As Integer In FindOIDs(QueryFilter)
                Dim dr As DataRow = FindDataRow(l)
                If dr Is Nothing Then Continue For
                Data.Rows.Remove(dr)
            Next
        End Sub

#End Region

#Region "IDataset"

        Public ReadOnly Property Name() As String Implements IDataset.Name
            Get
                Return Info.Name
            End Get
        End Property

        Public Property BrowseName() As String Implements IDataset.BrowseName
            Get
                Return If(String.IsNullOrEmpty(Info.BrowseName), Info.Name, Info.BrowseName)
            End Get
            Set(ByVal value As String)
                Info.BrowseName = value
            End Set
        End Property

        Public ReadOnly Property FullName() As IName Implements IDataset.FullName
            Get
                Return New DatasetName(m_pWS, Info.Name, If(Info.IsFeatureClass, esriDatasetType.esriDTFeatureClass, esriDatasetType.esriDTTable))
            End Get
        End Property

        Public ReadOnly Property Workspace() As IWorkspace Implements IDataset.Workspace
            Get
                Return m_pWS
            End Get
        End Property

        Public Sub Delete() Implements IDataset.Delete
            m_pWS.RemoveClass(Me)
        End Sub

        Public Sub Rename(ByVal Name As String) Implements IDataset.Rename
            If String.IsNullOrEmpty(Name) Then Throw New ArgumentException("A table needs a name.")
            Dim pOther As Table = m_pWS.FindClass(Name)
            If pOther IsNot Nothing AndAlso pOther IsNot Me Then Throw New ArgumentException("The workspace already has a dataset named " & Name & ".")
            Info.Name = Name
            Data.TableName = Name
        End Sub

#End Region

#Region "ISchemaLock, IClassSchemaEdit, IVersionedObject"

        ''' <summary>One user at a time uses a workspace here: every lock is granted.</summary>
        Public Sub ChangeSchemaLock(ByVal schemaLock As esriSchemaLock) Implements ISchemaLock.ChangeSchemaLock
        End Sub

        Public Sub AlterDomain(ByVal FieldName As String, ByVal Domain As IDomain) Implements IClassSchemaEdit.AlterDomain
            Dim i As Integer = Info.Fields.FindField(FieldName)
            If i < 0 Then Throw New ArgumentException("Table " & Info.Name & " has no field " & FieldName & ".")
            CType(Info.Fields.Field(i), IFieldEdit).Domain = Domain
        End Sub

        ''' <summary>Gives the class an object ID field when it has none.</summary>
        Public Sub RegisterAsObjectClass(ByVal OIDFieldName As String, ByVal ConfigKeyword As String) Implements IClassSchemaEdit.RegisterAsObjectClass
            If Info.OIDIndex >= 0 Then Return
            Dim pField As New Field
            pField.Name = OIDFieldName
            pField.Type = esriFieldType.esriFieldTypeOID
            Dim pCol As DataColumn = NewColumn(pField)
            Data.Columns.Add(pCol)
            Info.Fields.AddField(pField)
            For Each dr As DataRow In Data.Rows
                dr(pCol) = Info.NextOID
                Info.NextOID += 1
            Next
            Data.PrimaryKey = New DataColumn() {pCol}
        End Sub

        Public ReadOnly Property IsRegisteredAsVersioned() As Boolean Implements IVersionedObject.IsRegisteredAsVersioned
            Get
                ' Fixed at False for every class. In ArcGIS this is True once the dataset has been
                ' registered as versioned.
                Return False
            End Get
        End Property

#End Region

    End Class

    ''' <summary>A table whose rows are features: one geometry field holds their shapes.</summary>
    Public Class FeatureClass
        Inherits Table
        Implements IFeatureClass, IGeoDataset

        Friend Sub New(ByVal pWS As Geodatabase.Workspace, ByVal pInfo As ClassInfo)
            MyBase.New(pWS, pInfo)
        End Sub

        Private ReadOnly Property ShapeField() As IField
            Get
                Dim i As Integer = Info.ShapeIndex
                Return If(i < 0, Nothing, Info.Fields.Field(i))
            End Get
        End Property

        Public ReadOnly Property ShapeType() As esriGeometryType Implements IFeatureClass.ShapeType
            Get
                Dim p As IField = ShapeField
                If p Is Nothing OrElse p.GeometryDef Is Nothing Then Return esriGeometryType.esriGeometryNull
                Return p.GeometryDef.GeometryType
            End Get
        End Property

        Public ReadOnly Property ShapeFieldName() As String Implements IFeatureClass.ShapeFieldName
            Get
                Dim p As IField = ShapeField
                Return If(p Is Nothing, "", p.Name)
            End Get
        End Property

        ''' <summary>The field named Shape_Area when the class has one.</summary>
        Public ReadOnly Property AreaField() As IField Implements IFeatureClass.AreaField
            Get
                Dim i As Integer = Info.Fields.FindField(ShapeFieldName & "_Area")
                Return If(i < 0, Nothing, Info.Fields.Field(i))
            End Get
        End Property

        ''' <summary>The field named Shape_Length when the class has one.</summary>
        Public ReadOnly Property LengthField() As IField Implements IFeatureClass.LengthField
            Get
                Dim i As Integer = Info.Fields.FindField(ShapeFieldName & "_Length")
                Return If(i < 0, Nothing, Info.Fields.Field(i))
            End Get
        End Property

        Public ReadOnly Property FeatureDataset() As IFeatureDataset Implements IFeatureClass.FeatureDataset
            Get
                If String.IsNullOrEmpty(Info.FeatureDataset) Then Return Nothing
                Return m_pWS.FindFeatureDataset(Info.FeatureDataset)
            End Get
        End Property

        Public ReadOnly Property FeatureClassID() As Integer Implements IFeatureClass.FeatureClassID
            Get
                Return Info.ClassID
            End Get
        End Property

        Public Function CreateFeature() As IFeature Implements IFeatureClass.CreateFeature
            Return CType(CreateRow(), IFeature)
        End Function

        Public Function GetFeature(ByVal ID As Integer) As IFeature Implements IFeatureClass.GetFeature
            Return CType(GetRow(ID), IFeature)
        End Function

        ''' <summary>The features whose object IDs are given (an array or list of numbers), in that order.</summary>
        Public Function GetFeatures(ByVal fids As Object, ByVal Recycling As Boolean) As IFeatureCursor Implements IFeatureClass.GetFeatures
            Dim pList As New List(Of Integer)
            If TypeOf fids Is IEnumerable Then
                For Each o As Object In CType(fids, IEnumerable)
                    pList.Add(Convert.ToInt32(o))
                Next
            ElseIf fids IsNot Nothing Then
                pList.Add(Convert.ToInt32(fids))
            End If
            Return New RowCursor(Me, pList, RowCursor.Mode.Search)
        End Function

        Public Function CreateFeatureBuffer() As IFeatureBuffer Implements IFeatureClass.CreateFeatureBuffer
            Return CType(CreateRowBuffer(), IFeatureBuffer)
        End Function

        Public Function FeatureCount(ByVal QueryFilter As IQueryFilter) As Integer Implements IFeatureClass.FeatureCount
            Return RowCount(QueryFilter)
        End Function

        Public Function SearchFeatures(ByVal Filter As IQueryFilter, ByVal Recycling As Boolean) As IFeatureCursor Implements IFeatureClass.Search
            Return CType(Search(Filter, Recycling), IFeatureCursor)
        End Function

        Public Function UpdateFeatures(ByVal Filter As IQueryFilter, ByVal Recycling As Boolean) As IFeatureCursor Implements IFeatureClass.Update
            Return CType(Update(Filter, Recycling), IFeatureCursor)
        End Function

        Public Function InsertFeatures(ByVal useBuffering As Boolean) As IFeatureCursor Implements IFeatureClass.Insert
            Return CType(Insert(useBuffering), IFeatureCursor)
        End Function

        Public Function SelectFeatures(ByVal QueryFilter As IQueryFilter, ByVal selType As esriSelectionType, ByVal selOption As esriSelectionOption, ByVal selectionContainer As IWorkspace) As ISelectionSet Implements IFeatureClass.Select
            Return [Select](QueryFilter, selType, selOption, selectionContainer)
        End Function

        Public ReadOnly Property SpatialReference() As ISpatialReference Implements IGeoDataset.SpatialReference
            Get
                Dim p As IField = ShapeField
                If p Is Nothing OrElse p.GeometryDef Is Nothing Then Return Nothing
                Return p.GeometryDef.SpatialReference
            End Get
        End Property
    End Class

#Region "Rows"

    ''' <summary>
    ''' A row read from a table (or a buffer for an insert cursor, object ID -1): its own copy of the
    ''' values, written back by Store.
    ''' </summary>
    Public Class Row
        Implements IRow, IObject

        Friend ReadOnly m_pTable As Table
        Friend m_lOID As Integer
        Friend m_oValues() As Object
        Friend m_bNew As Boolean

        Friend Sub New(ByVal pTable As Table, ByVal lOID As Integer, ByVal oValues() As Object, ByVal bNew As Boolean)
            m_pTable = pTable
            m_lOID = lOID
            m_oValues = oValues
            m_bNew = bNew
        End Sub

        ''' <summary>A field's value: DBNull for null, Date for dates; setting converts to the field's type.</summary>
        Public Property Value(ByVal Index As Integer) As Object Implements IRowBuffer.Value
            Get
                CheckIndex(Index)
                Return m_oValues(Index)
            End Get
            Set(ByVal value As Object)
                CheckIndex(Index)
                Dim pField As IField = m_pTable.Info.Fields.Field(Index)
                If pField.Type = esriFieldType.esriFieldTypeOID Then Throw New InvalidOperationException("The object ID field " & pField.Name & " cannot be set.")
                If pField.Type = esriFieldType.esriFieldTypeGeometry Then
                    m_oValues(Index) = If(ValueOrder.IsNull(value), DBNull.Value, value)
                Else
                    m_oValues(Index) = Geodatabase.Table.ToColumnValue(pField, value)
                End If
            End Set
        End Property

        Private Sub CheckIndex(ByVal Index As Integer)
            Dim n As Integer = m_pTable.Info.Fields.FieldCount
            If Index < 0 OrElse Index >= n Then Throw New ArgumentOutOfRangeException("Index", "The row has no field at index " & Index & ".")
            If m_oValues.Length < n Then
                Dim l As Integer = m_oValues.Length
                ReDim Preserve m_oValues(n - 1)
                For i As Integer = l To n - 1
                    m_oValues(i) = DBNull.Value
                Next
            End If
        End Sub

        Public ReadOnly Property Fields() As IFields Implements IRowBuffer.Fields
            Get
                Return m_pTable.Info.Fields
            End Get
        End Property

        Public ReadOnly Property OID() As Integer Implements IRow.OID
            Get
                Return m_lOID
            End Get
        End Property

        Public ReadOnly Property HasOID() As Boolean Implements IRow.HasOID
            Get
                Return m_lOID >= 0 AndAlso m_pTable.HasOID
            End Get
        End Property

        Public ReadOnly Property Table() As ITable Implements IRow.Table
            Get
                Return m_pTable
            End Get
        End Property

        Public ReadOnly Property [Class]() As IObjectClass Implements IObject.Class
            Get
                Return m_pTable
            End Get
        End Property

        ''' <summary>Writes the row's values into the table.</summary>
        Public Sub Store() Implements IRow.Store
            If m_lOID < 0 Then Throw New InvalidOperationException("A row buffer is stored through an insert cursor.")
            Dim dr As DataRow = m_pTable.FindDataRow(m_lOID)
            If dr Is Nothing Then Throw New Global.System.Runtime.InteropServices.COMException("The row " & m_lOID & " of " & m_pTable.Info.Name & " no longer exists.")
            m_pTable.WriteValues(dr, m_oValues)
            If m_bNew Then
                m_bNew = False
                m_pTable.m_pWS.OnRowCreated(Me)
            End If
        End Sub

        Public Sub Delete() Implements IRow.Delete
            Dim dr As DataRow = m_pTable.FindDataRow(m_lOID)
            If dr Is Nothing Then Throw New Global.System.Runtime.InteropServices.COMException("The row " & m_lOID & " of " & m_pTable.Info.Name & " no longer exists.")
            m_pTable.Data.Rows.Remove(dr)
        End Sub
    End Class

    ''' <summary>A row of a feature class; Shape is the value of its geometry field.</summary>
    Public Class Feature
        Inherits Row
        Implements IFeature, IFeatureBuffer

        Friend Sub New(ByVal pTable As Table, ByVal lOID As Integer, ByVal oValues() As Object, ByVal bNew As Boolean)
            MyBase.New(pTable, lOID, oValues, bNew)
        End Sub

        Private ReadOnly Property ShapeIndex() As Integer
            Get
                Dim i As Integer = m_pTable.Info.ShapeIndex
                If i < 0 Then Throw New InvalidOperationException(m_pTable.Info.Name & " has no geometry field.")
                Return i
            End Get
        End Property

        Public Property Shape() As IGeometry Implements IFeature.Shape, IFeatureBuffer.Shape
            Get
                Return TryCast(Value(ShapeIndex), IGeometry)
            End Get
            Set(ByVal value As IGeometry)
                Me.Value(ShapeIndex) = value
            End Set
        End Property

        Public ReadOnly Property ShapeCopy() As IGeometry Implements IFeature.ShapeCopy
            Get
                Dim g As IGeometry = Shape
                If g Is Nothing Then Return Nothing
                Return ShapeText.CopyOf(g)
            End Get
        End Property
    End Class

#End Region

#Region "Cursors"

    ''' <summary>Search, update and insert cursors over a table; rows are independent copies.</summary>
    Friend Class RowCursor
        Implements ICursor, IFeatureCursor

        Friend Enum Mode
            Search
            Update
            Insert
        End Enum

        Private ReadOnly m_pTable As Table
        Private ReadOnly m_pOIDs As List(Of Integer)
        Private ReadOnly m_eMode As Mode
        Private m_iNext As Integer
        Private m_pCurrent As Row

        Friend Sub New(ByVal pTable As Table, ByVal pOIDs As List(Of Integer), ByVal eMode As Mode)
            m_pTable = pTable
            m_pOIDs = pOIDs
            m_eMode = eMode
        End Sub

        Public ReadOnly Property Fields() As IFields Implements ICursor.Fields, IFeatureCursor.Fields
            Get
                Return m_pTable.Info.Fields
            End Get
        End Property

        Public Function FindField(ByVal Name As String) As Integer Implements ICursor.FindField, IFeatureCursor.FindField
            Return m_pTable.Info.Fields.FindField(Name)
        End Function

        ''' <summary>The next row still in the table; Nothing at the end.</summary>
        Public Function NextRow() As IRow Implements ICursor.NextRow
            If m_eMode = Mode.Insert Then Throw New InvalidOperationException("An insert cursor does not read rows.")
            m_pCurrent = Nothing
            Do While m_iNext < m_pOIDs.Count
                Dim dr As DataRow = m_pTable.FindDataRow(m_pOIDs(m_iNext))
                m_iNext += 1
                If dr IsNot Nothing Then
                    m_pCurrent = m_pTable.MakeRow(dr)
                    Return m_pCurrent
                End If
            Loop
            Return Nothing
        End Function

        Public Function NextFeature() As IFeature Implements IFeatureCursor.NextFeature
            Return CType(NextRow(), IFeature)
        End Function

        ''' <summary>Stores a new row with the buffer's values; returns its object ID.</summary>
        Public Function InsertRow(ByVal buffer As IRowBuffer) As Object Implements ICursor.InsertRow
            If m_eMode <> Mode.Insert Then Throw New InvalidOperationException("Only an insert cursor inserts rows.")
            If buffer Is Nothing Then Throw New ArgumentNullException("buffer")
            Dim n As Integer = m_pTable.Info.Fields.FieldCount
            Dim oValues(n - 1) As Object
            Dim iOID As Integer = m_pTable.Info.OIDIndex
            For i As Integer = 0 To n - 1
                If i = iOID Then Continue For
                Dim j As Integer = i
                If buffer.Fields IsNot m_pTable.Info.Fields Then j = buffer.Fields.FindField(m_pTable.Info.Fields.Field(i).Name)
                oValues(i) = If(j < 0, DBNull.Value, buffer.Value(j))
            Next
            Dim lOID As Integer = m_pTable.AddDataRow(oValues)
            m_pTable.m_pWS.OnRowCreated(m_pTable.MakeRow(m_pTable.FindDataRow(lOID)))
            Return lOID
        End Function

        Public Function InsertFeature(ByVal buffer As IFeatureBuffer) As Object Implements IFeatureCursor.InsertFeature
            Return InsertRow(buffer)
        End Function

        Public Sub UpdateRow(ByVal Row As IRow) Implements ICursor.UpdateRow
            If m_eMode <> Mode.Update Then Throw New InvalidOperationException("Only an update cursor updates rows.")
            If Row Is Nothing Then Throw New ArgumentNullException("Row")
            Row.Store()
        End Sub

        Public Sub UpdateFeature(ByVal Feature As IFeature) Implements IFeatureCursor.UpdateFeature
            UpdateRow(Feature)
        End Sub

        Public Sub DeleteRow() Implements ICursor.DeleteRow
            If m_eMode <> Mode.Update Then Throw New InvalidOperationException("Only an update cursor deletes rows.")
            If m_pCurrent Is Nothing Then Throw New InvalidOperationException("The cursor has no current row to delete.")
            m_pCurrent.Delete()
            m_pCurrent = Nothing
        End Sub

        Public Sub DeleteFeature() Implements IFeatureCursor.DeleteFeature
            DeleteRow()
        End Sub

        ''' <summary>Rows are written as they are inserted: nothing waits.</summary>
        Public Sub Flush() Implements ICursor.Flush, IFeatureCursor.Flush
        End Sub
    End Class

#End Region

#Region "Selections"

    ''' <summary>A set of object IDs of one table.</summary>
    Public Class SelectionSet
        Implements ISelectionSet

        Private ReadOnly m_pTable As Table
        Private ReadOnly m_pSeen As New HashSet(Of Integer)

        Friend Sub New(ByVal pTable As Table)
            m_pTable = pTable
        End Sub

        Public ReadOnly Property Count() As Integer Implements ISelectionSet.Count
            Get
                Return m_pSeen.Count
            End Get
        End Property

        Public Sub Add(ByVal OID As Integer)
            m_pSeen.Add(OID)
        End Sub

        ''' <summary>The selected rows that pass the filter, in object ID order.</summary>
        Public Sub Search(ByVal QueryFilter As IQueryFilter, ByVal Recycling As Boolean, ByRef Cursor As ICursor) Implements ISelectionSet.Search
            Dim pList As New List(Of Integer)
            For Each l As Integer In m_pTable.FindOIDs(QueryFilter)
                If m_pSeen.Contains(l) Then pList.Add(l)
            Next
            Cursor = New RowCursor(m_pTable, pList, RowCursor.Mode.Search)
        End Sub
    End Class

    ''' <summary>Features handed out one after another (a map's or an editor's selection).</summary>
    Public Class FeatureEnumerator
        Implements IEnumFeature, IEnumFeatureSetup

        Private ReadOnly m_pList As ListCursor(Of IFeature)

        Public Sub New(ByVal pFeatures As IEnumerable(Of IFeature))
            m_pList = New ListCursor(Of IFeature)(New List(Of IFeature)(pFeatures))
        End Sub

        Public Function [Next]() As IFeature Implements IEnumFeature.Next
            Return m_pList.Next()
        End Function

        Public Sub Reset() Implements IEnumFeature.Reset
            m_pList.Reset()
        End Sub

        ''' <summary>Features always carry all their fields here.</summary>
        Public Property AllFields() As Boolean = True Implements IEnumFeatureSetup.AllFields
    End Class

#End Region

#Region "Indexes"

    Friend Class IndexList
        Implements IIndexes

        Private ReadOnly m_pList As List(Of IIndex)

        Friend Sub New(ByVal pList As List(Of IIndex))
            m_pList = New List(Of IIndex)(pList)
        End Sub

        Public ReadOnly Property FindIndexesByFieldName(ByVal FieldName As String) As IEnumIndex Implements IIndexes.FindIndexesByFieldName
            Get
                Dim p As New List(Of IIndex)
                For Each x As IIndex In m_pList
                    If x.Fields IsNot Nothing AndAlso x.Fields.FindField(FieldName) >= 0 Then p.Add(x)
                Next
                Return New IndexEnumerator(p)
            End Get
        End Property
    End Class

    Friend Class IndexEnumerator
        Implements IEnumIndex

        Private ReadOnly m_pList As ListCursor(Of IIndex)

        Friend Sub New(ByVal pList As List(Of IIndex))
            m_pList = New ListCursor(Of IIndex)(pList)
        End Sub

        Public Function [Next]() As IIndex Implements IEnumIndex.Next
            Return m_pList.Next()
        End Function

        Public Sub Reset() Implements IEnumIndex.Reset
            m_pList.Reset()
        End Sub
    End Class

#End Region

#Region "Spatial tests, shapes as text, where clauses"

    ''' <summary>Spatial relations of a filter geometry to a feature's shape, worked out by the geometry stand-in.</summary>
    Friend Module SpatialTest
        Friend Function Passes(ByVal pQuery As IGeometry, ByVal eRel As esriSpatialRelEnum, ByVal pShape As IGeometry) As Boolean
            If pShape.IsEmpty OrElse pQuery.IsEmpty Then Return False
            Dim bEnv As Boolean = EnvelopesMeet(pQuery.Envelope, pShape.Envelope)
            Select Case eRel
                Case esriSpatialRelEnum.esriSpatialRelEnvelopeIntersects
                    Return bEnv
                Case esriSpatialRelEnum.esriSpatialRelIntersects
                    Return bEnv AndAlso Not CType(pQuery, IRelationalOperator).Disjoint(pShape)
                Case esriSpatialRelEnum.esriSpatialRelContains
                    Return bEnv AndAlso CType(pShape, IRelationalOperator).Within(pQuery)
                Case esriSpatialRelEnum.esriSpatialRelWithin
                    Return bEnv AndAlso CType(pQuery, IRelationalOperator).Within(pShape)
                ' Only envelope-intersects, intersects, contains and within are handled here.
                ' ArcGIS also evaluates the other relations, such as touches, overlaps and
                ' crosses, instead of throwing.
                Case Else
                    Throw New NotSupportedException("Spatial relation " & eRel.ToString() & " is not one the add-in uses.")
            End Select
        End Function

        Private Function EnvelopesMeet(ByVal a As IEnvelope, ByVal b As IEnvelope) As Boolean
            Return Not (a.XMax < b.XMin OrElse b.XMax < a.XMin OrElse a.YMax < b.YMin OrElse b.YMax < a.YMin)
        End Function
    End Module

    ''' <summary>Shapes copied, and written to and read from text (WKT with M) by the geometry stand-in.</summary>
    Friend Module ShapeText
        Friend Function ToText(ByVal g As IGeometry) As String
            Return GeometryWkt.ToWkt(g)
        End Function

        Friend Function FromText(ByVal s As String) As IGeometry
            Return GeometryWkt.FromWkt(s)
        End Function

        ''' <summary>An independent copy of a shape.</summary>
        Friend Function CopyOf(ByVal g As IGeometry) As IGeometry
            If g Is Nothing Then Return Nothing
            If TypeOf g Is IClone Then Return CType(CType(g, IClone).Clone(), IGeometry)
            Return FromText(ToText(g))
        End Function
    End Module

    ''' <summary>Turns the SQL of a where clause into a DataTable filter expression.</summary>
    Friend Module WhereSql
        ''' <summary>Double-quoted names become bracketed names and != becomes &lt;&gt;; quoted text is left alone.</summary>
        Friend Function ToFilterExpression(ByVal sWhere As String) As String
            Dim sb As New Global.System.Text.StringBuilder
            Dim i As Integer = 0
            Dim s As String = If(sWhere, "")
            While i < s.Length
                Dim c As Char = s(i)
                If c = "'"c Then
                    Dim j As Integer = i + 1
                    While j < s.Length
                        If s(j) = "'"c Then
                            If j + 1 < s.Length AndAlso s(j + 1) = "'"c Then
                                j += 2
                                Continue While
                            End If
                            Exit While
                        End If
                        j += 1
                    End While
                    sb.Append(s, i, Math.Min(j, s.Length - 1) - i + 1)
                    i = j + 1
                ElseIf c = """"c Then
                    Dim j As Integer = s.IndexOf(""""c, i + 1)
                    If j < 0 Then j = s.Length
                    sb.Append("[").Append(s.Substring(i + 1, j - i - 1)).Append("]")
                    i = j + 1
                ElseIf c = "!"c AndAlso i + 1 < s.Length AndAlso s(i + 1) = "="c Then
                    sb.Append("<>")
                    i += 2
                Else
                    sb.Append(c)
                    i += 1
                End If
            End While
            Return sb.ToString()
        End Function

        ''' <summary>A bare table name: brackets, quotes and owner prefixes taken off.</summary>
        Friend Function BareName(ByVal s As String) As String
            Dim t As String = s.Trim().Replace("[", "").Replace("]", "").Replace("""", "")
            Dim k As Integer = t.LastIndexOf("."c)
            If k >= 0 Then t = t.Substring(k + 1)
            Return t
        End Function

        ''' <summary>Splits on commas outside quoted text.</summary>
        Friend Function SplitList(ByVal s As String) As List(Of String)
            Dim p As New List(Of String)
            Dim bQuote As Boolean
            Dim iStart As Integer = 0
            For i As Integer = 0 To s.Length - 1
                If s(i) = "'"c Then bQuote = Not bQuote
                If s(i) = ","c AndAlso Not bQuote Then
                    p.Add(s.Substring(iStart, i - iStart))
                    iStart = i + 1
                End If
            Next
            p.Add(s.Substring(iStart))
            Return p
        End Function

        ''' <summary>The value of an SQL literal: a number, quoted text or NULL.</summary>
        Friend Function Literal(ByVal s As String) As Object
            Dim t As String = s.Trim()
            If String.Equals(t, "NULL", StringComparison.OrdinalIgnoreCase) Then Return DBNull.Value
            If t.Length >= 2 AndAlso t.StartsWith("'") AndAlso t.EndsWith("'") Then Return t.Substring(1, t.Length - 2).Replace("''", "'")
            Dim d As Double
            If Double.TryParse(t, Global.System.Globalization.NumberStyles.Float, Global.System.Globalization.CultureInfo.InvariantCulture, d) Then Return d
            Throw New NotSupportedException("The SQL value " & t & " is not a literal.")
        End Function
    End Module

#End Region

End Namespace
