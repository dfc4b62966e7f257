' Stand-in for the ArcGIS host's ESRI.ArcGIS.Geodatabase library: workspaces, feature datasets and names (not the host's code).
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Geodatabase

    ''' <summary>The state of a workspace's classes, kept for undo and for stopping edits without saving.</summary>
    Friend Class WorkspaceState
        Friend Classes As New List(Of Table)
        Friend Infos As New List(Of ClassInfo)
        Friend Datas As New List(Of DataTable)
        Friend FeatureDatasets As List(Of FeatureDataset)
        Friend Domains As List(Of IDomain)
        Friend NextClassID As Integer
    End Class

    ''' <summary>
    ''' A geodatabase kept in memory and saved to one file (DataSet XML with its schema; shapes as
    ''' WKT). The same object is handed back for the same file every time.
    ''' </summary>
    Public Class Workspace
        Implements IWorkspace, IWorkspace2, IFeatureWorkspace, IWorkspaceEdit2, IWorkspaceDomains, ISQLSyntax, IDataset,
            ITransactions, IDatabaseCompact, IDatabaseConnectionInfo, IGeodatabaseRelease2, IWorkspaceProperties, IWorkspaceConfiguration

        Private Shared ReadOnly s_pOpen As New Dictionary(Of String, Workspace)(StringComparer.OrdinalIgnoreCase)

        Private m_sPath As String
        Private m_sFile As String
        Friend Classes As New List(Of Table)
        Friend FeatureDatasets As New List(Of FeatureDataset)
        Friend Domains As New List(Of IDomain)
        Friend Factory As IWorkspaceFactory
        Friend Kind As esriWorkspaceType = esriWorkspaceType.esriLocalDatabaseWorkspace

        Private m_bEditing As Boolean
        Private m_bInTransaction As Boolean
        Private m_pEditStart As WorkspaceState
        Private m_pOperationStart As WorkspaceState
        Private ReadOnly m_pUndo As New Stack(Of WorkspaceState)

        ''' <summary>Raised when a row is stored for the first time (Store of a created row, insert cursor).</summary>
        Friend Event RowCreated(ByVal row As IRow)

        Private Sub New(ByVal sPath As String, ByVal sFile As String)
            m_sPath = sPath
            m_sFile = sFile
        End Sub

        ''' <summary>A personal geodatabase keeps what is written outside an edit session at once:
        ''' here such writes reach the file when an edit session starts or the program ends.</summary>
        Shared Sub New()
            AddHandler AppDomain.CurrentDomain.ProcessExit,
                Sub()
                    SyncLock s_pOpen
                        For Each pWS As Workspace In s_pOpen.Values
                            If Not pWS.m_bEditing AndAlso pWS.Kind = esriWorkspaceType.esriLocalDatabaseWorkspace Then
                                Try
                                    pWS.Save()
                                Catch ex As Exception
                                    Console.Error.WriteLine("The workspace " & pWS.m_sPath & " could not be saved: " & ex.GetType().Name & ": " & ex.Message)
                                End Try
                            End If
                        Next
                    End SyncLock
                End Sub
        End Sub

#Region "Files"

        ''' <summary>The file a path names: the path itself, or workspace.xml inside a folder.</summary>
        Private Shared Function FileFor(ByVal sPath As String) As String
            If Global.System.IO.Directory.Exists(sPath) Then Return Global.System.IO.Path.Combine(sPath, "workspace.xml")
            Return sPath
        End Function

        Private Shared Function KeyFor(ByVal sPath As String) As String
            Return Global.System.IO.Path.GetFullPath(sPath.Replace("\"c, Global.System.IO.Path.DirectorySeparatorChar)).TrimEnd(Global.System.IO.Path.DirectorySeparatorChar)
        End Function

        ''' <summary>The workspace of a file (or a folder of tables): the same object for the same path every time.</summary>
        Public Shared Function OpenFile(ByVal path As String) As Workspace
            If String.IsNullOrEmpty(path) Then Throw New ArgumentException("No workspace path given.")
            Dim sKey As String = KeyFor(path)
            SyncLock s_pOpen
                Dim pWS As Workspace = Nothing
                If s_pOpen.TryGetValue(sKey, pWS) Then Return pWS
                Dim sFile As String = FileFor(sKey)
                If Not Global.System.IO.File.Exists(sFile) Then
                    If Global.System.IO.Directory.Exists(sKey) Then
                        pWS = New Workspace(sKey, sFile)
                        pWS.Kind = esriWorkspaceType.esriFileSystemWorkspace
                        s_pOpen(sKey) = pWS
                        Return pWS
                    End If
                    Throw New Global.System.Runtime.InteropServices.COMException("There is no workspace at " & path & ".")
                End If
                pWS = New Workspace(sKey, sFile)
                If Global.System.IO.Directory.Exists(sKey) Then pWS.Kind = esriWorkspaceType.esriFileSystemWorkspace
                pWS.Load()
                s_pOpen(sKey) = pWS
                Return pWS
            End SyncLock
        End Function

        ''' <summary>A new empty workspace written to path (which must not exist yet).</summary>
        Public Shared Function CreateFile(ByVal path As String) As Workspace
            If String.IsNullOrEmpty(path) Then Throw New ArgumentException("No workspace path given.")
            Dim sKey As String = KeyFor(path)
            Dim sFile As String = FileFor(sKey)
            If Global.System.IO.File.Exists(sFile) Then Throw New Global.System.Runtime.InteropServices.COMException("A workspace already exists at " & path & ".")
            Dim pWS As New Workspace(sKey, sFile)
            If Global.System.IO.Directory.Exists(sKey) Then pWS.Kind = esriWorkspaceType.esriFileSystemWorkspace
            Dim sDir As String = Global.System.IO.Path.GetDirectoryName(sFile)
            If Not String.IsNullOrEmpty(sDir) Then Global.System.IO.Directory.CreateDirectory(sDir)
            pWS.Save()
            SyncLock s_pOpen
                s_pOpen(sKey) = pWS
            End SyncLock
            Return pWS
        End Function

        ''' <summary>Writes the workspace to its file.</summary>
        Public Sub Save()
            Dim ds As DataSet = WorkspaceFile.ToDataSet(Me)
            ds.WriteXml(m_sFile, XmlWriteMode.WriteSchema)
        End Sub

        Private Sub Load()
            Dim ds As New DataSet
            ds.ReadXml(m_sFile, XmlReadMode.ReadSchema)
            WorkspaceFile.FromDataSet(Me, ds)
        End Sub

        Friend Property NextClassID() As Integer = 1

#End Region

#Region "Classes"

        Friend Function FindClass(ByVal sName As String) As Table
            If sName Is Nothing Then Return Nothing
            Dim sBare As String = WhereSql.BareName(sName)
            For Each p As Table In Classes
                If String.Equals(p.Info.Name, sName.Trim(), StringComparison.OrdinalIgnoreCase) OrElse String.Equals(p.Info.Name, sBare, StringComparison.OrdinalIgnoreCase) Then Return p
            Next
            Return Nothing
        End Function

        Friend Function FindFeatureDataset(ByVal sName As String) As FeatureDataset
            For Each p As FeatureDataset In FeatureDatasets
                If String.Equals(p.Name, sName, StringComparison.OrdinalIgnoreCase) Then Return p
            Next
            Return Nothing
        End Function

        Private Function NameTaken(ByVal sName As String) As Boolean
            Return FindClass(sName) IsNot Nothing OrElse FindFeatureDataset(sName) IsNot Nothing
        End Function

        Friend Sub RemoveClass(ByVal p As Table)
            Classes.Remove(p)
        End Sub

        ''' <summary>Adds a class made from a copy of the fields given.</summary>
        Friend Function AddClass(ByVal sName As String, ByVal pFields As IFields, ByVal bFeatureClass As Boolean, ByVal sShapeField As String, ByVal sDataset As String, ByVal pCLSID As UID, ByVal pEXTCLSID As UID) As Table
            If String.IsNullOrEmpty(sName) Then Throw New ArgumentException("A table needs a name.")
            If NameTaken(sName) Then Throw New Global.System.Runtime.InteropServices.COMException("The workspace already has a dataset named " & sName & ".")
            If pFields Is Nothing Then Throw New ArgumentNullException("Fields")
            Dim pInfo As New ClassInfo
            pInfo.Name = sName
            pInfo.IsFeatureClass = bFeatureClass
            pInfo.FeatureDataset = If(sDataset, "")
            pInfo.CLSID = pCLSID
            pInfo.EXTCLSID = pEXTCLSID
            For i As Integer = 0 To pFields.FieldCount - 1
                Dim pField As IField = pFields.Field(i)
                If pField Is Nothing Then Continue For
                If pInfo.Fields.FindField(pField.Name) >= 0 Then Throw New ArgumentException("The field " & pField.Name & " is given twice.")
                pInfo.Fields.AddField(Field.CopyOf(pField))
            Next
            If pInfo.OIDIndex < 0 Then
                Dim pOID As New Field
                pOID.Name = "OBJECTID"
                pOID.Type = esriFieldType.esriFieldTypeOID
                Dim pNew As New Fields
                pNew.AddField(pOID)
                For i As Integer = 0 To pInfo.Fields.FieldCount - 1
                    pNew.AddField(pInfo.Fields.Field(i))
                Next
                pInfo.Fields = pNew
            End If
            If bFeatureClass Then
                Dim iShape As Integer = pInfo.ShapeIndex
                If iShape < 0 Then Throw New ArgumentException("A feature class needs a geometry field" & If(String.IsNullOrEmpty(sShapeField), "", " (" & sShapeField & ")") & ".")
                ' Line and polygon classes get the length (and area) fields that the geodatabase
                ' keeps up to date itself.
                Dim pShapeField As IField = pInfo.Fields.Field(iShape)
                Dim eShape As esriGeometryType = If(pShapeField.GeometryDef Is Nothing, esriGeometryType.esriGeometryPoint, pShapeField.GeometryDef.GeometryType)
                If eShape = esriGeometryType.esriGeometryPolyline OrElse eShape = esriGeometryType.esriGeometryPolygon Then AddMaintainedField(pInfo, pShapeField.Name & "_Length")
                If eShape = esriGeometryType.esriGeometryPolygon Then AddMaintainedField(pInfo, pShapeField.Name & "_Area")
            End If
            pInfo.ClassID = NextClassID
            NextClassID += 1
            Dim pTable As Table = If(bFeatureClass, New FeatureClass(Me, pInfo), New Table(Me, pInfo))
            Classes.Add(pTable)
            Return pTable
        End Function

        Private Shared Sub AddMaintainedField(ByVal pInfo As ClassInfo, ByVal sName As String)
            If pInfo.Fields.FindField(sName) >= 0 Then Exit Sub
            Dim pField As New Field
            pField.Name = sName
            pField.Type = esriFieldType.esriFieldTypeDouble
            pField.Editable = False
            pInfo.Fields.AddField(pField)
        End Sub

        Friend Sub OnRowCreated(ByVal p As IRow)
            RaiseEvent RowCreated(p)
        End Sub

#End Region

#Region "IWorkspace, IWorkspace2"

        Public ReadOnly Property Type() As esriWorkspaceType Implements IWorkspace.Type
            Get
                Return Kind
            End Get
        End Property

        Public ReadOnly Property PathName() As String Implements IWorkspace.PathName
            Get
                Return m_sPath
            End Get
        End Property

        Public ReadOnly Property WorkspaceFactory() As IWorkspaceFactory Implements IWorkspace.WorkspaceFactory
            Get
                If Factory Is Nothing Then
                    If Kind = esriWorkspaceType.esriFileSystemWorkspace Then
                        Factory = New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory
                    Else
                        Factory = New ESRI.ArcGIS.DataSourcesGDB.AccessWorkspaceFactory
                    End If
                End If
                Return Factory
            End Get
        End Property

        Public Function IsDirectory() As Boolean Implements IWorkspace.IsDirectory
            Return Kind = esriWorkspaceType.esriFileSystemWorkspace
        End Function

        ''' <summary>Runs UPDATE t SET c = v[, ...] [WHERE ...] and DELETE FROM t [WHERE ...]; values are literals.</summary>
        Public Sub ExecuteSQL(ByVal sqlStmt As String) Implements IWorkspace.ExecuteSQL
            Dim sSql As String = If(sqlStmt, "").Trim().TrimEnd(";"c)
            Dim opts As Global.System.Text.RegularExpressions.RegexOptions = Global.System.Text.RegularExpressions.RegexOptions.IgnoreCase Or Global.System.Text.RegularExpressions.RegexOptions.Singleline
            Dim m As Global.System.Text.RegularExpressions.Match = Global.System.Text.RegularExpressions.Regex.Match(sSql, "^UPDATE\s+(?<t>\S+)\s+SET\s+(?<s>.+?)(\s+WHERE\s+(?<w>.+))?$", opts)
            If m.Success Then
                Dim pTable As Table = FindClass(m.Groups("t").Value)
                If pTable Is Nothing Then Throw New Global.System.Runtime.InteropServices.COMException("ExecuteSQL: no table " & m.Groups("t").Value & ".")
                Dim pSets As New List(Of KeyValuePair(Of Integer, Object))
                For Each sPart As String In WhereSql.SplitList(m.Groups("s").Value)
                    Dim k As Integer = sPart.IndexOf("="c)
                    If k < 0 Then Throw New NotSupportedException("ExecuteSQL: cannot read " & sPart & ".")
                    Dim i As Integer = pTable.Info.Fields.FindField(WhereSql.BareName(sPart.Substring(0, k)))
                    If i < 0 Then Throw New Global.System.Runtime.InteropServices.COMException("ExecuteSQL: table " & pTable.Info.Name & " has no field " & sPart.Substring(0, k).Trim() & ".")
                    If i = pTable.Info.OIDIndex Then Throw New NotSupportedException("ExecuteSQL: the object ID cannot be set.")
                    pSets.Add(New KeyValuePair(Of Integer, Object)(i, Table.ToColumnValue(pTable.Info.Fields.Field(i), WhereSql.Literal(sPart.Substring(k + 1)))))
                Next
                Dim pFilter As New QueryFilter
                pFilter.WhereClause = m.Groups("w").Value
                For Each l As Integer In pTable.FindOIDs(pFilter)
                    Dim dr As DataRow = pTable.FindDataRow(l)
                    For Each kv As KeyValuePair(Of Integer, Object) In pSets
                        dr(kv.Key) = kv.Value
                    Next
                Next
                Return
            End If
            m = Global.System.Text.RegularExpressions.Regex.Match(sSql, "^DELETE\s+FROM\s+(?<t>\S+)(\s+WHERE\s+(?<w>.+))?$", opts)
            If m.Success Then
                Dim pTable As Table = FindClass(m.Groups("t").Value)
                If pTable Is Nothing Then Throw New Global.System.Runtime.InteropServices.COMException("ExecuteSQL: no table " & m.Groups("t").Value & ".")
                Dim pFilter As New QueryFilter
                pFilter.WhereClause = m.Groups("w").Value
                For Each l As Integer In pTable.FindOIDs(pFilter)
                    pTable.Data.Rows.Remove(pTable.FindDataRow(l))
                Next
                Return
            End If
            Throw New NotSupportedException("ExecuteSQL runs UPDATE and DELETE statements only: " & sSql)
        End Sub

        Public ReadOnly Property DatasetNames(ByVal DatasetType As esriDatasetType) As IEnumDatasetName Implements IWorkspace.DatasetNames
            Get
                Dim p As New List(Of IDatasetName)
                For Each d As IDataset In DatasetList(DatasetType)
                    p.Add(CType(d.FullName, IDatasetName))
                Next
                Return New DatasetNameEnumerator(p)
            End Get
        End Property

        Public ReadOnly Property Datasets(ByVal DatasetType As esriDatasetType) As IEnumDataset Implements IWorkspace.Datasets
            Get
                Return New DatasetEnumerator(DatasetList(DatasetType))
            End Get
        End Property

        ''' <summary>Tables, feature classes outside feature datasets, or feature datasets.</summary>
        Friend Function DatasetList(ByVal eType As esriDatasetType) As List(Of IDataset)
            Dim p As New List(Of IDataset)
            Select Case eType
                Case esriDatasetType.esriDTTable
                    For Each t As Table In Classes
                        If Not t.Info.IsFeatureClass Then p.Add(t)
                    Next
                Case esriDatasetType.esriDTFeatureClass
                    For Each t As Table In Classes
                        If t.Info.IsFeatureClass AndAlso t.Info.FeatureDataset = "" Then p.Add(t)
                    Next
                Case esriDatasetType.esriDTFeatureDataset
                    For Each f As FeatureDataset In FeatureDatasets
                        p.Add(f)
                    Next
            End Select
            Return p
        End Function

        Public ReadOnly Property NameExists(ByVal DatasetType As esriDatasetType, ByVal Name As String) As Boolean Implements IWorkspace2.NameExists
            Get
                Select Case DatasetType
                    Case esriDatasetType.esriDTFeatureDataset
                        Return FindFeatureDataset(Name) IsNot Nothing
                    Case esriDatasetType.esriDTTable
                        Dim t As Table = FindClass(Name)
                        Return t IsNot Nothing AndAlso Not t.Info.IsFeatureClass
                    Case esriDatasetType.esriDTFeatureClass
                        Dim t As Table = FindClass(Name)
                        Return t IsNot Nothing AndAlso t.Info.IsFeatureClass
                    Case Else
                        Return False
                End Select
            End Get
        End Property

#End Region

#Region "IFeatureWorkspace"

        ''' <summary>A table or feature class by name, ignoring case and any owner prefix.</summary>
        Public Function OpenTable(ByVal Name As String) As ITable Implements IFeatureWorkspace.OpenTable
            Dim t As Table = FindClass(Name)
            If t Is Nothing Then Throw New Global.System.Runtime.InteropServices.COMException("The workspace " & m_sPath & " has no table " & Name & ".")
            Return t
        End Function

        Public Function OpenFeatureClass(ByVal Name As String) As IFeatureClass Implements IFeatureWorkspace.OpenFeatureClass
            Dim t As Table = FindClass(Name)
            If t Is Nothing OrElse Not t.Info.IsFeatureClass Then Throw New Global.System.Runtime.InteropServices.COMException("The workspace " & m_sPath & " has no feature class " & Name & ".")
            Return CType(t, IFeatureClass)
        End Function

        Public Function OpenFeatureDataset(ByVal Name As String) As IFeatureDataset Implements IFeatureWorkspace.OpenFeatureDataset
            Dim f As FeatureDataset = FindFeatureDataset(Name)
            If f Is Nothing Then Throw New Global.System.Runtime.InteropServices.COMException("The workspace " & m_sPath & " has no feature dataset " & Name & ".")
            Return f
        End Function

        Public Function CreateTable(ByVal Name As String, ByVal Fields As IFields, ByVal CLSID As UID, ByVal EXTCLSID As UID, ByVal ConfigKeyword As String) As ITable Implements IFeatureWorkspace.CreateTable
            Return AddClass(Name, Fields, False, "", "", CLSID, EXTCLSID)
        End Function

        Public Function CreateFeatureClass(ByVal Name As String, ByVal Fields As IFields, ByVal CLSID As UID, ByVal EXTCLSID As UID, ByVal FeatureType As esriFeatureType, ByVal ShapeFieldName As String, ByVal ConfigKeyword As String) As IFeatureClass Implements IFeatureWorkspace.CreateFeatureClass
            Return CType(AddClass(Name, Fields, True, ShapeFieldName, "", CLSID, EXTCLSID), IFeatureClass)
        End Function

        ''' <summary>A new feature dataset (for the stand-in's own use and the tests' data).</summary>
        Public Function CreateFeatureDataset(ByVal Name As String, ByVal SpatialReference As ISpatialReference) As IFeatureDataset
            If NameTaken(Name) Then Throw New Global.System.Runtime.InteropServices.COMException("The workspace already has a dataset named " & Name & ".")
            Dim f As New FeatureDataset(Me, Name)
            f.SpatialReference = SpatialReference
            FeatureDatasets.Add(f)
            Return f
        End Function

#End Region

#Region "IWorkspaceEdit and undo"

        Friend Function TakeState() As WorkspaceState
            Dim s As New WorkspaceState
            For Each t As Table In Classes
                s.Classes.Add(t)
                s.Infos.Add(t.Info.Copy())
                s.Datas.Add(t.Data.Copy())
            Next
            s.FeatureDatasets = New List(Of FeatureDataset)(FeatureDatasets)
            s.Domains = New List(Of IDomain)(Domains)
            s.NextClassID = NextClassID
            Return s
        End Function

        Friend Sub PutState(ByVal s As WorkspaceState)
            Classes = New List(Of Table)(s.Classes)
            For i As Integer = 0 To s.Classes.Count - 1
                s.Classes(i).Info = s.Infos(i).Copy()
                s.Classes(i).Data = s.Datas(i).Copy()
            Next
            FeatureDatasets = New List(Of FeatureDataset)(s.FeatureDatasets)
            Domains = New List(Of IDomain)(s.Domains)
            NextClassID = s.NextClassID
        End Sub

        ''' <summary>
        ''' The withUndoRedo argument is ignored in this stub: a snapshot is pushed for undo after
        ''' every stopped edit operation whatever is passed, whereas ArcObjects turns undo and redo
        ''' off when it is False.
        ''' </summary>
        Public Sub StartEditing(ByVal withUndoRedo As Boolean) Implements IWorkspaceEdit.StartEditing
            If m_bEditing Then Throw New Global.System.Runtime.InteropServices.COMException("The workspace is already being edited.")
            If Kind = esriWorkspaceType.esriLocalDatabaseWorkspace Then Save()
            m_pEditStart = TakeState()
            m_pUndo.Clear()
            m_bEditing = True
        End Sub

        ''' <summary>Saving writes the file; not saving puts back the state at StartEditing.</summary>
        Public Sub StopEditing(ByVal saveEdits As Boolean) Implements IWorkspaceEdit.StopEditing
            If Not m_bEditing Then Throw New Global.System.Runtime.InteropServices.COMException("The workspace is not being edited.")
            If saveEdits Then
                Save()
            Else
                PutState(m_pEditStart)
            End If
            m_bEditing = False
            m_pEditStart = Nothing
            m_pOperationStart = Nothing
            m_pUndo.Clear()
        End Sub

        Public Sub StartEditOperation() Implements IWorkspaceEdit.StartEditOperation
            m_pOperationStart = TakeState()
        End Sub

        Public Sub StopEditOperation() Implements IWorkspaceEdit.StopEditOperation
            If m_pOperationStart Is Nothing Then Throw New Global.System.Runtime.InteropServices.COMException("No edit operation was started.")
            m_pUndo.Push(m_pOperationStart)
            m_pOperationStart = Nothing
        End Sub

        ''' <summary>Puts back the state at the start of the open operation.</summary>
        Public Sub AbortEditOperation()
            If m_pOperationStart Is Nothing Then Throw New Global.System.Runtime.InteropServices.COMException("No edit operation was started.")
            PutState(m_pOperationStart)
            m_pOperationStart = Nothing
        End Sub

        Public ReadOnly Property IsInEditOperation() As Boolean Implements IWorkspaceEdit2.IsInEditOperation
            Get
                Return m_pOperationStart IsNot Nothing
            End Get
        End Property

        ''' <summary>Puts back the state before the last stopped operation.</summary>
        Friend Sub UndoEditOperation()
            If m_pUndo.Count = 0 Then Throw New InvalidOperationException("There is no edit operation to undo.")
            PutState(m_pUndo.Pop())
        End Sub

#End Region

#Region "IWorkspaceDomains, ISQLSyntax, IDataset, and the rest"

        Public Function AddDomain(ByVal Domain As IDomain) As Integer Implements IWorkspaceDomains.AddDomain
            If Domain Is Nothing Then Throw New ArgumentNullException("Domain")
            If DomainByName(Domain.Name) IsNot Nothing Then Throw New Global.System.Runtime.InteropServices.COMException("The workspace already has a domain named " & Domain.Name & ".")
            Domains.Add(Domain)
            Return Domains.Count
        End Function

        Public ReadOnly Property DomainByName(ByVal DomainName As String) As IDomain Implements IWorkspaceDomains.DomainByName
            Get
                For Each d As IDomain In Domains
                    If String.Equals(d.Name, DomainName, StringComparison.OrdinalIgnoreCase) Then Return d
                Next
                Return Nothing
            End Get
        End Property

        ''' <summary>Local names have no database or owner: all but the last part are empty.</summary>
        Public Sub ParseTableName(ByVal FullName As String, ByRef dbName As String, ByRef ownerName As String, ByRef TableName As String) Implements ISQLSyntax.ParseTableName
            dbName = ""
            ownerName = ""
            TableName = WhereSql.BareName(If(FullName, ""))
        End Sub

        Public Function QualifyTableName(ByVal dbName As String, ByVal ownerName As String, ByVal TableName As String) As String Implements ISQLSyntax.QualifyTableName
            Return TableName
        End Function

        Public ReadOnly Property Name() As String Implements IDataset.Name
            Get
                Return Global.System.IO.Path.GetFileName(m_sPath)
            End Get
        End Property

        Private m_sBrowseName As String

        Public Property BrowseName() As String Implements IDataset.BrowseName
            Get
                Return If(m_sBrowseName, Name)
            End Get
            Set(ByVal value As String)
                m_sBrowseName = value
            End Set
        End Property

        Public ReadOnly Property FullName() As IName Implements IDataset.FullName
            Get
                Return New WorkspaceName(m_sPath, WorkspaceFactory)
            End Get
        End Property

        Private ReadOnly Property IDataset_Workspace() As IWorkspace Implements IDataset.Workspace
            Get
                Return Me
            End Get
        End Property

        ''' <summary>Deletes the workspace's file; the object is forgotten.</summary>
        Public Sub Delete() Implements IDataset.Delete
            SyncLock s_pOpen
                s_pOpen.Remove(m_sPath)
            End SyncLock
            If Global.System.IO.File.Exists(m_sFile) Then Global.System.IO.File.Delete(m_sFile)
            Classes.Clear()
            FeatureDatasets.Clear()
        End Sub

        Public Sub Rename(ByVal Name As String) Implements IDataset.Rename
            Dim sNew As String = Global.System.IO.Path.Combine(Global.System.IO.Path.GetDirectoryName(m_sPath), Name)
            If Global.System.IO.File.Exists(sNew) Then Throw New Global.System.Runtime.InteropServices.COMException("A file named " & Name & " already exists.")
            SyncLock s_pOpen
                s_pOpen.Remove(m_sPath)
                If Global.System.IO.File.Exists(m_sFile) AndAlso m_sFile = m_sPath Then Global.System.IO.File.Move(m_sFile, sNew)
                If m_sFile = m_sPath Then m_sFile = sNew
                m_sPath = sNew
                s_pOpen(KeyFor(sNew)) = Me
            End SyncLock
        End Sub

        ''' <summary>Changes are applied as they are made: a transaction has nothing to hold back, only its start to mark.</summary>
        Public Sub StartTransaction() Implements ITransactions.StartTransaction
            m_bInTransaction = True
        End Sub

        Public Sub CommitTransaction() Implements ITransactions.CommitTransaction
            m_bInTransaction = False
        End Sub

        Public Sub AbortTransaction() Implements ITransactions.AbortTransaction
            ' Aborting only clears the flag in this stub, so every change made since
            ' StartTransaction stays in place, unlike ArcObjects, where AbortTransaction rolls
            ' those changes back.
            m_bInTransaction = False
        End Sub

        Public Function InTransaction() As Boolean Implements ITransactions.InTransaction
            Return m_bInTransaction
        End Function

        ''' <summary>Compacting rewrites the file.</summary>
        Public Sub Compact() Implements IDatabaseCompact.Compact
            Save()
        End Sub

        ''' <summary>The file's name: a local database has no server.</summary>
        Public ReadOnly Property ConnectedDatabase() As String Implements IDatabaseConnectionInfo.ConnectedDatabase
            Get
                Return Global.System.IO.Path.GetFileNameWithoutExtension(m_sPath)
            End Get
        End Property

        ''' <summary>A local database has no connected user: empty.</summary>
        Public ReadOnly Property ConnectedUser() As String Implements IDatabaseConnectionInfo.ConnectedUser
            Get
                Return ""
            End Get
        End Property

        Public ReadOnly Property CurrentRelease() As Boolean Implements IGeodatabaseRelease2.CurrentRelease
            Get
                ' Fixed at True in this stub, whereas ArcObjects reports whether the geodatabase
                ' matches the release of the installed software.
                Return True
            End Get
        End Property

        ''' <summary>A local database supports none of the enterprise properties asked for.</summary>
        Public ReadOnly Property [Property](ByVal PropertyGroup As esriWorkspacePropertyGroupType, ByVal PropertyType As Integer) As IWorkspaceProperty Implements IWorkspaceProperties.Property
            Get
                Return New WorkspaceProperty(False)
            End Get
        End Property

        ''' <summary>A local database has no configuration keywords: an empty list.</summary>
        Public ReadOnly Property ConfigurationKeywords() As IEnumConfigurationKeyword Implements IWorkspaceConfiguration.ConfigurationKeywords
            Get
                Return New ConfigurationKeywordEnumerator()
            End Get
        End Property

#End Region

    End Class

    Friend Class WorkspaceProperty
        Implements IWorkspaceProperty
        Friend Sub New(ByVal bSupported As Boolean)
            Me.IsSupported = bSupported
        End Sub
        Public ReadOnly Property IsSupported() As Boolean Implements IWorkspaceProperty.IsSupported
    End Class

    Friend Class ConfigurationKeywordEnumerator
        Implements IEnumConfigurationKeyword
        Public Function [Next]() As IConfigurationKeyword Implements IEnumConfigurationKeyword.Next
            Return Nothing
        End Function
    End Class

    ''' <summary>A feature dataset: a named group of feature classes of a workspace.</summary>
    Public Class FeatureDataset
        Implements IFeatureDataset, IFeatureClassContainer

        Private ReadOnly m_pWS As Geodatabase.Workspace
        Private m_sName As String
        Private m_sBrowseName As String
        Friend SpatialReference As ISpatialReference

        Friend Sub New(ByVal pWS As Geodatabase.Workspace, ByVal sName As String)
            m_pWS = pWS
            m_sName = sName
        End Sub

        Public ReadOnly Property Name() As String Implements IDataset.Name
            Get
                Return m_sName
            End Get
        End Property

        Public Property BrowseName() As String Implements IDataset.BrowseName
            Get
                Return If(m_sBrowseName, m_sName)
            End Get
            Set(ByVal value As String)
                m_sBrowseName = value
            End Set
        End Property

        Public ReadOnly Property FullName() As IName Implements IDataset.FullName
            Get
                Return New DatasetName(m_pWS, m_sName, esriDatasetType.esriDTFeatureDataset)
            End Get
        End Property

        Public ReadOnly Property Workspace() As IWorkspace Implements IDataset.Workspace
            Get
                Return m_pWS
            End Get
        End Property

        ''' <summary>The feature classes in the dataset.</summary>
        Friend Function Members() As List(Of Table)
            Dim p As New List(Of Table)
            For Each t As Table In m_pWS.Classes
                If t.Info.IsFeatureClass AndAlso String.Equals(t.Info.FeatureDataset, m_sName, StringComparison.OrdinalIgnoreCase) Then p.Add(t)
            Next
            Return p
        End Function

        ''' <summary>Deletes the dataset with its feature classes.</summary>
        Public Sub Delete() Implements IDataset.Delete
            For Each t As Table In Members()
                m_pWS.RemoveClass(t)
            Next
            m_pWS.FeatureDatasets.Remove(Me)
        End Sub

        Public Sub Rename(ByVal Name As String) Implements IDataset.Rename
            If m_pWS.FindFeatureDataset(Name) IsNot Nothing OrElse m_pWS.FindClass(Name) IsNot Nothing Then Throw New Global.System.Runtime.InteropServices.COMException("The workspace already has a dataset named " & Name & ".")
            For Each t As Table In Members()
                t.Info.FeatureDataset = Name
            Next
            m_sName = Name
        End Sub

        Public Function CreateFeatureClass(ByVal Name As String, ByVal Fields As IFields, ByVal CLSID As UID, ByVal EXTCLSID As UID, ByVal FeatureType As esriFeatureType, ByVal ShapeFieldName As String, ByVal ConfigKeyword As String) As IFeatureClass Implements IFeatureDataset.CreateFeatureClass
            Return CType(m_pWS.AddClass(Name, Fields, True, ShapeFieldName, m_sName, CLSID, EXTCLSID), IFeatureClass)
        End Function

        Public ReadOnly Property ClassByID(ByVal ClassID As Integer) As IFeatureClass Implements IFeatureClassContainer.ClassByID
            Get
                For Each t As Table In Members()
                    If t.Info.ClassID = ClassID Then Return CType(t, IFeatureClass)
                Next
                Throw New Global.System.Runtime.InteropServices.COMException("The feature dataset " & m_sName & " has no class " & ClassID & ".")
            End Get
        End Property
    End Class

    ''' <summary>The name of a dataset of a workspace; Open gives the dataset.</summary>
    Public Class DatasetName
        Implements IDatasetName, IName, IFeatureClassName, ICompressionInfo

        Private ReadOnly m_pWS As Workspace
        Private ReadOnly m_eType As esriDatasetType

        Friend Sub New(ByVal pWS As Workspace, ByVal sName As String, ByVal eType As esriDatasetType)
            m_pWS = pWS
            Name = sName
            m_eType = eType
        End Sub

        Public Property Name() As String Implements IDatasetName.Name

        ''' <summary>The names of the feature classes of a feature dataset; empty for other datasets.</summary>
        Public ReadOnly Property SubsetNames() As IEnumDatasetName Implements IDatasetName.SubsetNames
            Get
                Dim p As New List(Of IDatasetName)
                If m_eType = esriDatasetType.esriDTFeatureDataset Then
                    Dim f As FeatureDataset = m_pWS.FindFeatureDataset(Name)
                    If f IsNot Nothing Then
                        For Each t As Table In f.Members()
                            p.Add(New DatasetName(m_pWS, t.Info.Name, esriDatasetType.esriDTFeatureClass))
                        Next
                    End If
                End If
                Return New DatasetNameEnumerator(p)
            End Get
        End Property

        Public Function Open() As Object Implements IName.Open
            If m_eType = esriDatasetType.esriDTFeatureDataset Then Return m_pWS.OpenFeatureDataset(Name)
            Return m_pWS.OpenTable(Name)
        End Function

        ''' <summary>A local database is never compressed.</summary>
        Public ReadOnly Property IsCompressed() As Boolean Implements ICompressionInfo.IsCompressed
            Get
                Return False
            End Get
        End Property
    End Class

    ''' <summary>The name of a workspace: its path; Open gives the workspace.</summary>
    Public Class WorkspaceName
        Implements IWorkspaceName, IName

        Private ReadOnly m_pFactory As IWorkspaceFactory

        Public Sub New(ByVal sPath As String, ByVal pFactory As IWorkspaceFactory)
            Me.PathName = sPath
            m_pFactory = pFactory
        End Sub

        Public ReadOnly Property PathName() As String

        Public Function Open() As Object Implements IName.Open
            Dim pWS As Workspace = Workspace.OpenFile(PathName)
            If pWS.Factory Is Nothing Then pWS.Factory = m_pFactory
            Return pWS
        End Function
    End Class

    ''' <summary>What the stand-in's workspace factories share: a workspace is a file (or a folder),
    ''' opened by its path or the DATABASE property, the same object every time.</summary>
    Public MustInherit Class FileWorkspaceFactory
        Implements IWorkspaceFactory

        ''' <summary>Opens the file or folder named by the DATABASE property.</summary>
        Public Function Open(ByVal ConnectionProperties As IPropertySet, ByVal hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.Open
            If ConnectionProperties Is Nothing Then Throw New ArgumentNullException("ConnectionProperties")
            Return OpenFromFile(CStr(ConnectionProperties.GetProperty("DATABASE")), hWnd)
        End Function

        ''' <summary>The workspace of the file or folder: the same object every time.</summary>
        Public Function OpenFromFile(ByVal fileName As String, ByVal hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.OpenFromFile
            Dim pWS As Workspace = Workspace.OpenFile(fileName)
            If pWS.Factory Is Nothing Then pWS.Factory = Me
            Return pWS
        End Function

        ''' <summary>A new empty workspace at NewPath.</summary>
        Public Function Create(ByVal parentDirectory As String, ByVal Name As String, ByVal ConnectionProperties As IPropertySet, ByVal hWnd As Integer) As IWorkspaceName Implements IWorkspaceFactory.Create
            Dim pWS As Workspace = Workspace.CreateFile(NewPath(If(parentDirectory, "").Replace("\"c, Global.System.IO.Path.DirectorySeparatorChar), Name))
            pWS.Factory = Me
            Return New WorkspaceName(pWS.PathName, Me)
        End Function

        ''' <summary>The path of a new workspace Name in the folder sParent (Name checked, the place made ready).</summary>
        Friend MustOverride Function NewPath(ByVal sParent As String, ByVal Name As String) As String

        Public MustOverride ReadOnly Property WorkspaceDescription(ByVal plural As Boolean) As String Implements IWorkspaceFactory.WorkspaceDescription
    End Class

    Friend Class DatasetEnumerator
        Implements IEnumDataset
        Private ReadOnly m_pList As ListCursor(Of IDataset)
        Friend Sub New(ByVal pList As List(Of IDataset))
            m_pList = New ListCursor(Of IDataset)(pList)
        End Sub
        Public Function [Next]() As IDataset Implements IEnumDataset.Next
            Return m_pList.Next()
        End Function
        Public Sub Reset() Implements IEnumDataset.Reset
            m_pList.Reset()
        End Sub
    End Class

    Friend Class DatasetNameEnumerator
        Implements IEnumDatasetName
        Private ReadOnly m_pList As ListCursor(Of IDatasetName)
        Friend Sub New(ByVal pList As List(Of IDatasetName))
            m_pList = New ListCursor(Of IDatasetName)(pList)
        End Sub
        Public Function [Next]() As IDatasetName Implements IEnumDatasetName.Next
            Return m_pList.Next()
        End Function
        Public Sub Reset() Implements IEnumDatasetName.Reset
            m_pList.Reset()
        End Sub
    End Class

    ''' <summary>Writes a workspace to a DataSet (with tables describing its classes, fields, indexes and domains) and reads it back.</summary>
    Friend Module WorkspaceFile
        Private ReadOnly Inv As Global.System.Globalization.CultureInfo = Global.System.Globalization.CultureInfo.InvariantCulture

        Private Function MetaTable(ByVal ds As DataSet, ByVal sName As String, ByVal ParamArray sCols() As String) As DataTable
            Dim dt As New DataTable(sName)
            For Each s As String In sCols
                Dim k As Integer = s.IndexOf(":"c)
                If k < 0 Then
                    dt.Columns.Add(s, GetType(String))
                Else
                    dt.Columns.Add(s.Substring(0, k), If(s.Substring(k + 1) = "i", GetType(Integer), GetType(Boolean)))
                End If
            Next
            ds.Tables.Add(dt)
            Return dt
        End Function

        Private Function ValueText(ByVal o As Object) As Object
            If ValueOrder.IsNull(o) Then Return DBNull.Value
            If TypeOf o Is Date Then Return CDate(o).ToString("o", Inv)
            Return Convert.ToString(o, Inv)
        End Function

        Friend Function ToDataSet(ByVal pWS As Workspace) As DataSet
            Dim ds As New DataSet("Workspace")
            Dim dtWS As DataTable = MetaTable(ds, "GDB_Workspace", "NextClassID:i")
            dtWS.Rows.Add(pWS.NextClassID)
            Dim dtFDS As DataTable = MetaTable(ds, "GDB_FeatureDatasets", "Name", "SpatialReference:i")
            For Each f As FeatureDataset In pWS.FeatureDatasets
                dtFDS.Rows.Add(f.Name, SRCode(f.SpatialReference))
            Next
            Dim dtDom As DataTable = MetaTable(ds, "GDB_Domains", "Name", "Description", "FieldType:i", "MergePolicy:i", "SplitPolicy:i")
            Dim dtCode As DataTable = MetaTable(ds, "GDB_Codes", "Domain", "Position:i", "Value", "CodeName")
            For Each d As IDomain In pWS.Domains
                dtDom.Rows.Add(d.Name, d.Description, CInt(d.FieldType), CInt(d.MergePolicy), CInt(d.SplitPolicy))
                Dim cv As CodedValueDomain = TryCast(d, CodedValueDomain)
                If cv IsNot Nothing Then
                    For i As Integer = 0 To cv.CodeCount - 1
                        dtCode.Rows.Add(d.Name, i, ValueText(cv.CodeValue(i)), cv.CodeName(i))
                    Next
                End If
            Next
            Dim dtCls As DataTable = MetaTable(ds, "GDB_Classes", "Name", "ClassID:i", "NextOID:i", "AliasName", "BrowseName", "FeatureDataset", "IsFeatureClass:b", "CLSID", "EXTCLSID")
            Dim dtFld As DataTable = MetaTable(ds, "GDB_Fields", "ClassID:i", "Position:i", "Name", "AliasName", "Type:i", "Length:i", "IsNullable:b", "Editable:b", "DefaultValue", "Domain", "GeometryType:i", "SpatialReference:i")
            Dim dtIdx As DataTable = MetaTable(ds, "GDB_Indexes", "ClassID:i", "Name", "Fields", "IsUnique:b", "IsAscending:b")
            For Each t As Table In pWS.Classes
                Dim pInfo As ClassInfo = t.Info
                dtCls.Rows.Add(pInfo.Name, pInfo.ClassID, pInfo.NextOID, pInfo.AliasName, pInfo.BrowseName, pInfo.FeatureDataset, pInfo.IsFeatureClass,
                               If(pInfo.CLSID Is Nothing, Nothing, CStr(pInfo.CLSID.Value)), If(pInfo.EXTCLSID Is Nothing, Nothing, CStr(pInfo.EXTCLSID.Value)))
                Dim dtData As New DataTable("C" & pInfo.ClassID)
                For i As Integer = 0 To pInfo.Fields.FieldCount - 1
                    Dim f As IField = pInfo.Fields.Field(i)
                    dtFld.Rows.Add(pInfo.ClassID, i, f.Name, If(f.AliasName = f.Name, Nothing, f.AliasName), CInt(f.Type), f.Length, f.IsNullable, f.Editable,
                                   ValueText(f.DefaultValue), If(f.Domain Is Nothing, Nothing, f.Domain.Name), If(f.GeometryDef Is Nothing, -1, CInt(f.GeometryDef.GeometryType)),
                                   If(f.GeometryDef Is Nothing, DBNull.Value, SRCode(f.GeometryDef.SpatialReference)))
                    Dim tCol As Global.System.Type = Table.ColumnType(f.Type)
                    If f.Type = esriFieldType.esriFieldTypeGeometry OrElse tCol Is GetType(Object) Then tCol = GetType(String)
                    dtData.Columns.Add("F" & i, tCol)
                Next
                For Each x As IIndex In pInfo.Indexes
                    Dim sFields As New List(Of String)
                    If x.Fields IsNot Nothing Then
                        For i As Integer = 0 To x.Fields.FieldCount - 1
                            sFields.Add(x.Fields.Field(i).Name)
                        Next
                    End If
                    dtIdx.Rows.Add(pInfo.ClassID, x.Name, String.Join(",", sFields), x.IsUnique, x.IsAscending)
                Next
                For Each dr As DataRow In t.Data.Rows
                    Dim o(pInfo.Fields.FieldCount - 1) As Object
                    For i As Integer = 0 To o.Length - 1
                        Dim v As Object = dr(i)
                        If TypeOf v Is IGeometry Then
                            v = ShapeText.ToText(CType(v, IGeometry))
                        ElseIf dtData.Columns(i).DataType Is GetType(String) AndAlso Not ValueOrder.IsNull(v) AndAlso Not TypeOf v Is String Then
                            v = DBNull.Value
                        End If
                        o(i) = v
                    Next
                    dtData.Rows.Add(o)
                Next
                ds.Tables.Add(dtData)
            Next
            Return ds
        End Function

        ''' <summary>A spatial reference as the file keeps it: its factory code (none for a system without one).</summary>
        Private Function SRCode(ByVal sr As ISpatialReference) As Object
            If sr Is Nothing OrElse sr.FactoryCode = 0 Then Return DBNull.Value
            Return sr.FactoryCode
        End Function

        Private Function SRFromCode(ByVal o As Object) As ISpatialReference
            If ValueOrder.IsNull(o) Then Return Nothing
            Return SpatialReferences.FromFactoryCode(CInt(o))
        End Function

        Private Function Str(ByVal o As Object) As String
            If ValueOrder.IsNull(o) Then Return Nothing
            Return CStr(o)
        End Function

        Friend Sub FromDataSet(ByVal pWS As Workspace, ByVal ds As DataSet)
            pWS.Classes.Clear()
            pWS.FeatureDatasets.Clear()
            pWS.Domains.Clear()
            If ds.Tables.Contains("GDB_Workspace") AndAlso ds.Tables("GDB_Workspace").Rows.Count > 0 Then pWS.NextClassID = CInt(ds.Tables("GDB_Workspace").Rows(0)("NextClassID"))
            If ds.Tables.Contains("GDB_FeatureDatasets") Then
                For Each dr As DataRow In ds.Tables("GDB_FeatureDatasets").Rows
                    pWS.FeatureDatasets.Add(New FeatureDataset(pWS, CStr(dr("Name"))) With {.SpatialReference = SRFromCode(dr("SpatialReference"))})
                Next
            End If
            If ds.Tables.Contains("GDB_Domains") Then
                For Each dr As DataRow In ds.Tables("GDB_Domains").Rows
                    Dim d As New CodedValueDomain
                    d.Name = Str(dr("Name"))
                    d.Description = Str(dr("Description"))
                    d.FieldType = CType(CInt(dr("FieldType")), esriFieldType)
                    d.MergePolicy = CType(CInt(dr("MergePolicy")), esriMergePolicyType)
                    d.SplitPolicy = CType(CInt(dr("SplitPolicy")), esriSplitPolicyType)
                    Dim pCodeField As New Field
                    pCodeField.Type = d.FieldType
                    For Each c As DataRow In ds.Tables("GDB_Codes").Select("Domain = '" & d.Name.Replace("'", "''") & "'", "Position ASC")
                        d.AddCode(Table.ToColumnValue(pCodeField, Str(c("Value"))), Str(c("CodeName")))
                    Next
                    pWS.Domains.Add(d)
                Next
            End If
            If Not ds.Tables.Contains("GDB_Classes") Then Return
            For Each dc As DataRow In ds.Tables("GDB_Classes").Rows
                Dim pInfo As New ClassInfo
                pInfo.Name = CStr(dc("Name"))
                pInfo.ClassID = CInt(dc("ClassID"))
                pInfo.NextOID = CInt(dc("NextOID"))
                pInfo.AliasName = If(Str(dc("AliasName")), "")
                pInfo.BrowseName = Str(dc("BrowseName"))
                pInfo.FeatureDataset = If(Str(dc("FeatureDataset")), "")
                pInfo.IsFeatureClass = CBool(dc("IsFeatureClass"))
                If Str(dc("CLSID")) IsNot Nothing Then pInfo.CLSID = New UID With {.Value = Str(dc("CLSID"))}
                If Str(dc("EXTCLSID")) IsNot Nothing Then pInfo.EXTCLSID = New UID With {.Value = Str(dc("EXTCLSID"))}
                For Each df As DataRow In ds.Tables("GDB_Fields").Select("ClassID = " & pInfo.ClassID, "Position ASC")
                    Dim f As New Field
                    f.Name = CStr(df("Name"))
                    If Str(df("AliasName")) IsNot Nothing Then f.AliasName = Str(df("AliasName"))
                    f.Type = CType(CInt(df("Type")), esriFieldType)
                    f.Length = CInt(df("Length"))
                    f.IsNullable = CBool(df("IsNullable"))
                    If CBool(df("Editable")) <> f.Editable Then f.Editable = CBool(df("Editable"))
                    If Str(df("DefaultValue")) IsNot Nothing Then f.DefaultValue = Table.ToColumnValue(f, Str(df("DefaultValue")))
                    If Str(df("Domain")) IsNot Nothing Then f.Domain = pWS.DomainByName(Str(df("Domain")))
                    If CInt(df("GeometryType")) >= 0 Then
                        Dim g As New GeometryDef
                        g.GeometryType = CType(CInt(df("GeometryType")), esriGeometryType)
                        g.SpatialReference = SRFromCode(df("SpatialReference"))
                        f.GeometryDef = g
                    End If
                    pInfo.Fields.AddField(f)
                Next
                For Each di As DataRow In ds.Tables("GDB_Indexes").Select("ClassID = " & pInfo.ClassID)
                    Dim x As New Index
                    x.Name = CStr(di("Name"))
                    x.IsUnique = CBool(di("IsUnique"))
                    x.IsAscending = CBool(di("IsAscending"))
                    Dim pFields As New Fields
                    For Each s As String In If(Str(di("Fields")), "").Split(","c)
                        Dim k As Integer = pInfo.Fields.FindField(s)
                        If k >= 0 Then pFields.AddField(pInfo.Fields.Field(k))
                    Next
                    x.Fields = pFields
                    pInfo.Indexes.Add(x)
                Next
                Dim t As Table = If(pInfo.IsFeatureClass, New FeatureClass(pWS, pInfo), New Table(pWS, pInfo))
                Dim dtData As DataTable = ds.Tables("C" & pInfo.ClassID)
                If dtData IsNot Nothing Then
                    For Each dr As DataRow In dtData.Rows
                        Dim nr As DataRow = t.Data.NewRow()
                        For i As Integer = 0 To pInfo.Fields.FieldCount - 1
                            Dim v As Object = If(dtData.Columns.Contains("F" & i), dr("F" & i), DBNull.Value)
                            Dim f As IField = pInfo.Fields.Field(i)
                            If f.Type = esriFieldType.esriFieldTypeGeometry Then
                                nr(i) = If(ValueOrder.IsNull(v), DBNull.Value, CObj(ShapeText.FromText(CStr(v))))
                            ElseIf Table.ColumnType(f.Type) Is GetType(Object) Then
                                nr(i) = DBNull.Value
                            Else
                                nr(i) = Table.ToColumnValue(f, v)
                            End If
                        Next
                        t.Data.Rows.Add(nr)
                    Next
                End If
                pWS.Classes.Add(t)
            Next
        End Sub
    End Module

End Namespace
