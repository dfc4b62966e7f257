' Stand-in for the ArcGIS host's ESRI.ArcGIS.Catalog library (not the host's code).
Namespace ESRI.ArcGIS.Catalog

    ''' <summary>
    ''' IGxObject declares no members in this stub, whereas the ArcObjects interface exposes members
    ''' such as Name, FullName and Category.
    ''' </summary>
    Public Interface IGxObject
    End Interface

    Public Interface IGxDatabase
        ReadOnly Property Workspace() As ESRI.ArcGIS.Geodatabase.IWorkspace
    End Interface

    Public Interface IGxDataset
        ReadOnly Property Dataset() As ESRI.ArcGIS.Geodatabase.IDataset
        ReadOnly Property Type() As ESRI.ArcGIS.Geodatabase.esriDatasetType
    End Interface

    ''' <summary>
    ''' IGxSelection is empty here, unlike the ArcObjects interface, which carries the selection
    ''' members itself (such as SelectedObjects, Select and Clear); in this stub those live only on
    ''' the GxSelection class.
    ''' </summary>
    Public Interface IGxSelection
    End Interface

    ''' <summary>
    ''' IGxObjectFilter has no members in this stub, while in ArcObjects a filter answers
    ''' CanDisplayObject and CanChooseObject for a catalog dialog; here that choice is carried
    ''' instead by the Friend IGxFilterKind interface.
    ''' </summary>
    Public Interface IGxObjectFilter
    End Interface

    Public Interface IEnumGxObject
        Function [Next]() As IGxObject
        Sub Reset()
    End Interface

    ''' <summary>A dataset shown in the catalog.</summary>
    Public Class GxDataset
        Implements IGxObject, IGxDataset

        Public Sub New(ByVal dataset As ESRI.ArcGIS.Geodatabase.IDataset)
            If dataset Is Nothing Then Throw New ArgumentNullException("dataset")
            Me.Dataset = dataset
        End Sub

        Public ReadOnly Property Dataset() As ESRI.ArcGIS.Geodatabase.IDataset Implements IGxDataset.Dataset

        ''' <summary>Feature class, feature dataset or table, by what the dataset is.</summary>
        Public ReadOnly Property Type() As ESRI.ArcGIS.Geodatabase.esriDatasetType Implements IGxDataset.Type
            Get
                Return TypeOfDataset(Me.Dataset)
            End Get
        End Property

        ''' <summary>
        ''' The stub sorts a dataset only into feature class, feature dataset or table and throws
        ''' ArgumentException for any other kind, whereas esriDatasetType in ArcObjects also covers
        ''' further kinds such as raster datasets.
        ''' </summary>
        Friend Shared Function TypeOfDataset(ByVal pDataset As Object) As ESRI.ArcGIS.Geodatabase.esriDatasetType
            If TypeOf pDataset Is ESRI.ArcGIS.Geodatabase.IFeatureClass Then Return ESRI.ArcGIS.Geodatabase.esriDatasetType.esriDTFeatureClass
            If TypeOf pDataset Is ESRI.ArcGIS.Geodatabase.IFeatureDataset Then Return ESRI.ArcGIS.Geodatabase.esriDatasetType.esriDTFeatureDataset
            If TypeOf pDataset Is ESRI.ArcGIS.Geodatabase.ITable Then Return ESRI.ArcGIS.Geodatabase.esriDatasetType.esriDTTable
            Throw New ArgumentException("Not a table, feature class or feature dataset.", "pDataset")
        End Function

        Public Overrides Function ToString() As String
            Return Me.Dataset.Name
        End Function
    End Class

    ''' <summary>A geodatabase (workspace) shown in the catalog.</summary>
    Public Class GxDatabase
        Implements IGxObject, IGxDatabase

        Public Sub New(ByVal workspace As ESRI.ArcGIS.Geodatabase.IWorkspace)
            If workspace Is Nothing Then Throw New ArgumentNullException("workspace")
            Me.Workspace = workspace
        End Sub

        Public ReadOnly Property Workspace() As ESRI.ArcGIS.Geodatabase.IWorkspace Implements IGxDatabase.Workspace

        Public Overrides Function ToString() As String
            Return Me.Workspace.PathName
        End Function
    End Class

    ''' <summary>Enumerates a fixed list of catalog objects.</summary>
    Public Class EnumGxObject
        Implements IEnumGxObject
        Private ReadOnly m_objects As ESRI.ArcGIS.esriSystem.ListCursor(Of IGxObject)

        Public Sub New(ByVal objects As IEnumerable(Of IGxObject))
            m_objects = New ESRI.ArcGIS.esriSystem.ListCursor(Of IGxObject)(New List(Of IGxObject)(objects))
        End Sub
        Public Function [Next]() As IGxObject Implements IEnumGxObject.Next
            Return m_objects.Next()
        End Function
        Public Sub Reset() Implements IEnumGxObject.Reset
            m_objects.Reset()
        End Sub
    End Class

    Public Delegate Sub IGxSelectionEvents_OnSelectionChangedEventHandler(ByVal Selection As IGxSelection, ByRef initiator As Object)

    ''' <summary>The catalog's selection; raises OnSelectionChanged when it changes.</summary>
    Public Class GxSelection
        Implements IGxSelection
        Private ReadOnly m_selected As New List(Of IGxObject)

        Public Event OnSelectionChanged As IGxSelectionEvents_OnSelectionChangedEventHandler

        ''' <summary>The selected objects, in order (a copy).</summary>
        Public ReadOnly Property SelectedObjects() As List(Of IGxObject)
            Get
                Return New List(Of IGxObject)(m_selected)
            End Get
        End Property

        ''' <summary>Makes the given objects the selection and raises OnSelectionChanged.</summary>
        Public Sub SetSelection(ByVal initiator As Object, ByVal ParamArray objects() As IGxObject)
            m_selected.Clear()
            If objects IsNot Nothing Then
                For Each o As IGxObject In objects
                    If o IsNot Nothing AndAlso Not m_selected.Contains(o) Then m_selected.Add(o)
                Next
            End If
            RaiseEvent OnSelectionChanged(Me, initiator)
        End Sub
    End Class

    ''' <summary>What a catalog dialog filter shows: a geodatabase itself, or datasets in one.</summary>
    Friend Interface IGxFilterKind
        ''' <summary>True when the filter picks geodatabases; False when it picks datasets in one.</summary>
        ReadOnly Property PicksDatabase() As Boolean
        ''' <summary>True when the dataset is one the filter shows.</summary>
        Function Shows(ByVal dataset As ESRI.ArcGIS.Geodatabase.IDataset) As Boolean
        ReadOnly Property Description() As String
    End Interface

    ''' <summary>Catalog dialog filter showing feature classes.</summary>
    Public Class GxFilterFeatureClasses
        Implements IGxObjectFilter, IGxFilterKind
        Public ReadOnly Property PicksDatabase() As Boolean Implements IGxFilterKind.PicksDatabase
            Get
                Return False
            End Get
        End Property
        Public Function Shows(ByVal dataset As ESRI.ArcGIS.Geodatabase.IDataset) As Boolean Implements IGxFilterKind.Shows
            Return TypeOf dataset Is ESRI.ArcGIS.Geodatabase.IFeatureClass
        End Function
        Public ReadOnly Property Description() As String Implements IGxFilterKind.Description
            Get
                Return "Feature classes"
            End Get
        End Property
    End Class

    ''' <summary>Catalog dialog filter showing personal geodatabases.</summary>
    Public Class GxFilterPersonalGeodatabases
        Implements IGxObjectFilter, IGxFilterKind
        Public ReadOnly Property PicksDatabase() As Boolean Implements IGxFilterKind.PicksDatabase
            Get
                Return True
            End Get
        End Property
        Public Function Shows(ByVal dataset As ESRI.ArcGIS.Geodatabase.IDataset) As Boolean Implements IGxFilterKind.Shows
            Return False
        End Function
        Public ReadOnly Property Description() As String Implements IGxFilterKind.Description
            Get
                Return "Personal geodatabases"
            End Get
        End Property
    End Class

    ''' <summary>Catalog dialog filter showing tables (not feature classes).</summary>
    Public Class GxFilterTables
        Implements IGxObjectFilter, IGxFilterKind
        Public ReadOnly Property PicksDatabase() As Boolean Implements IGxFilterKind.PicksDatabase
            Get
                Return False
            End Get
        End Property
        Public Function Shows(ByVal dataset As ESRI.ArcGIS.Geodatabase.IDataset) As Boolean Implements IGxFilterKind.Shows
            Return TypeOf dataset Is ESRI.ArcGIS.Geodatabase.ITable AndAlso Not TypeOf dataset Is ESRI.ArcGIS.Geodatabase.IFeatureClass
        End Function
        Public ReadOnly Property Description() As String Implements IGxFilterKind.Description
            Get
                Return "Tables"
            End Get
        End Property
    End Class

    ''' <summary>Catalog dialog filter showing route feature classes (polyline feature classes).</summary>
    Public Class GxFilterRoute
        Implements IGxObjectFilter, IGxFilterKind
        Public ReadOnly Property PicksDatabase() As Boolean Implements IGxFilterKind.PicksDatabase
            Get
                Return False
            End Get
        End Property
        Public Function Shows(ByVal dataset As ESRI.ArcGIS.Geodatabase.IDataset) As Boolean Implements IGxFilterKind.Shows
            Dim pFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = TryCast(dataset, ESRI.ArcGIS.Geodatabase.IFeatureClass)
            Return pFC IsNot Nothing AndAlso pFC.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline
        End Function
        Public ReadOnly Property Description() As String Implements IGxFilterKind.Description
            Get
                Return "Routes"
            End Get
        End Property
    End Class

End Namespace
