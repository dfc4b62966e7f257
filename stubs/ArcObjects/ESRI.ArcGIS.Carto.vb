' Stand-in for the ArcGIS host's ESRI.ArcGIS.Carto library (not the host's code).
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Carto

    Public Interface IMap
        ReadOnly Property Layers(Optional ByVal uid As ESRI.ArcGIS.esriSystem.IUID = Nothing, Optional ByVal recursive As Boolean = False) As IEnumLayer
        ReadOnly Property LayerCount() As Integer
        Property SpatialReference() As ISpatialReference
        ReadOnly Property FeatureSelection() As IEnumFeature
        Property MapUnits() As esriUnits
        Sub SelectByShape(ByVal Shape As IGeometry, ByVal env As Object, ByVal justOne As Boolean)
        Sub AddLayer(ByVal Layer As ILayer)
        Sub ClearSelection()
    End Interface

    Public Interface IActiveView
        Property Extent() As IEnvelope
        ReadOnly Property ScreenDisplay() As IScreenDisplay
        Sub PartialRefresh(ByVal phase As esriViewDrawPhase, ByVal data As Object, ByVal envelope As IEnvelope)
        Sub Refresh()
        Sub ContentsChanged()
    End Interface

    Public Interface ILayer
        Property Name() As String
        ReadOnly Property Valid() As Boolean
    End Interface

    ''' <summary>src/ enumerates the map's layers with this id and uses each one as an IFeatureLayer
    ''' (SetSelectableLayers); Map.Layers filters by the interface carrying the id.</summary>
    <System.Runtime.InteropServices.Guid("40A9E885-5533-11d0-98BE-00805F7CED21")>
    Public Interface IFeatureLayer
        Inherits ILayer
        Property FeatureClass() As IFeatureClass
        Property Selectable() As Boolean
        Property DisplayField() As String
        Function Search(ByVal queryFilter As IQueryFilter, ByVal recycling As Boolean) As IFeatureCursor
    End Interface

    Public Interface IFeatureLayer2
        Inherits IFeatureLayer
    End Interface

    ''' <summary>src/ enumerates the map's feature layers with this id (GetFCFromTOC: "this id must
    ''' select feature layers only"); Map.Layers filters by the interface carrying the id.</summary>
    <System.Runtime.InteropServices.Guid("E156D7E5-22AF-11D3-9F99-00C04F6BC78E")>
    Public Interface IGeoFeatureLayer
        Inherits IFeatureLayer
    End Interface

    Public Interface IGroupLayer
        Inherits ILayer
    End Interface

    Public Interface ILayerFields
        Function FindField(ByVal FieldName As String) As Integer
    End Interface

    Public Interface IFeatureSelection
        Property SelectionSet() As ISelectionSet
        Sub Add(ByVal Feature As IFeature)
        Sub Clear()
        Sub SelectFeatures(ByVal Filter As IQueryFilter, ByVal Method As esriSelectionResultEnum, ByVal justOne As Boolean)
        Sub SelectionChanged()
    End Interface

    Public Interface ITableSelection
        Property SelectionSet() As ISelectionSet
        Sub AddRow(ByVal Row As IRow)
        Sub Clear()
        Sub SelectionChanged()
    End Interface

    Public Interface ISelectionEvents
        Sub SelectionChanged()
    End Interface

    Public Interface IEnumLayer
        Function [Next]() As ILayer
        Sub Reset()
    End Interface

    Public Interface IStandaloneTable
        Property Name() As String
        Property Table() As ITable
    End Interface

    Public Interface IStandaloneTableCollection
        ReadOnly Property StandaloneTable(ByVal Index As Integer) As IStandaloneTable
        ReadOnly Property StandaloneTableCount() As Integer
    End Interface

    Public Interface IElement
        Property Geometry() As IGeometry
    End Interface

    Public Interface IElementProperties
        Property Name() As String
        Property CustomProperty() As Object
    End Interface

    Public Interface IGroupElement
        Sub AddElement(ByVal Element As IElement)
    End Interface

    Public Interface ILineElement
        Property Symbol() As ILineSymbol
    End Interface

    Public Interface IMarkerElement
        Property Symbol() As IMarkerSymbol
    End Interface

    Public Interface IFillShapeElement
        Property Symbol() As IFillSymbol
    End Interface

    Public Interface IGraphicsContainer
        Sub AddElement(ByVal Element As IElement, ByVal zorder As Integer)
        Sub DeleteElement(ByVal Element As IElement)
        Sub UpdateElement(ByVal Element As IElement)
        Function [Next]() As IElement
        Sub Reset()
    End Interface

    ''' <summary>A layer over a feature class: search, field lookup and the dataset are the class's;
    ''' the selection is the list of selected object ids, kept in the order they were selected.</summary>
    Public Class FeatureLayer
        Implements ILayer, IFeatureLayer, IFeatureLayer2, IGeoFeatureLayer, ILayerFields, IFeatureSelection, ITableSelection, IDataset, IGeoDataset

        Private ReadOnly m_selection As OidSelection
        Private m_name As String

        ''' <summary>Raised by SelectionChanged (the host redraws the selection then).</summary>
        Public Event SelectionHasChanged As EventHandler

        Public Sub New()
            m_selection = New OidSelection(Function() CType(ClassOrFail, ITable))
        End Sub

        ''' <summary>The layer's name; the feature class's name until one is given.</summary>
        Public Property Name() As String Implements ILayer.Name
            Get
                If m_name Is Nothing AndAlso FeatureClass IsNot Nothing Then Return CType(FeatureClass, IDataset).Name
                Return m_name
            End Get
            Set(ByVal value As String)
                m_name = value
            End Set
        End Property
        Public Property FeatureClass() As IFeatureClass Implements IFeatureLayer.FeatureClass
        Public Property Selectable() As Boolean = True Implements IFeatureLayer.Selectable
        Public Property DisplayField() As String Implements IFeatureLayer.DisplayField

        ''' <summary>True when the layer has a feature class behind it.</summary>
        Public ReadOnly Property Valid() As Boolean Implements ILayer.Valid
            Get
                Return FeatureClass IsNot Nothing
            End Get
        End Property

        Private ReadOnly Property ClassOrFail() As IFeatureClass
            Get
                If FeatureClass Is Nothing Then Throw New InvalidOperationException("The layer '" & m_name & "' has no feature class.")
                Return FeatureClass
            End Get
        End Property

        Public Function Search(ByVal queryFilter As IQueryFilter, ByVal recycling As Boolean) As IFeatureCursor Implements IFeatureLayer.Search
            Return ClassOrFail.Search(queryFilter, recycling)
        End Function

        Public Function FindField(ByVal FieldName As String) As Integer Implements ILayerFields.FindField
            Return ClassOrFail.FindField(FieldName)
        End Function

#Region "Selection"
        ''' <summary>The selected object ids (a copy).</summary>
        Friend Function SelectedIDs() As List(Of Integer)
            Return New List(Of Integer)(m_selection.IDs)
        End Function

        ''' <summary>The layer's selection, live: it follows later changes of the selection.
        ''' Setting it selects the rows of the given set.</summary>
        Public Property SelectionSet() As ISelectionSet Implements IFeatureSelection.SelectionSet, ITableSelection.SelectionSet
            Get
                Return New SelectionSetView(m_selection)
            End Get
            Set(ByVal value As ISelectionSet)
                m_selection.SetFrom(value)
            End Set
        End Property

        Public Sub Add(ByVal Feature As IFeature) Implements IFeatureSelection.Add
            m_selection.Add(Feature)
        End Sub

        Public Sub AddRow(ByVal Row As IRow) Implements ITableSelection.AddRow
            m_selection.Add(Row)
        End Sub

        Public Sub Clear() Implements IFeatureSelection.Clear, ITableSelection.Clear
            m_selection.IDs.Clear()
        End Sub

        ''' <summary>Selects the features the filter finds (only the first with justOne), combined with
        ''' the current selection by the method: New replaces it, Add adds to it, And keeps the common ones.</summary>
        Public Sub SelectFeatures(ByVal Filter As IQueryFilter, ByVal Method As esriSelectionResultEnum, ByVal justOne As Boolean) Implements IFeatureSelection.SelectFeatures
            Dim lFound As New List(Of Integer)
            Dim pCursor As IFeatureCursor = ClassOrFail.Search(Filter, False)
            Dim pFeature As IFeature = pCursor.NextFeature()
            Do Until pFeature Is Nothing
                If Not lFound.Contains(pFeature.OID) Then lFound.Add(pFeature.OID)
                If justOne Then Exit Do
                pFeature = pCursor.NextFeature()
            Loop
            m_selection.Combine(lFound, Method)
        End Sub

        Public Sub SelectionChanged() Implements IFeatureSelection.SelectionChanged, ITableSelection.SelectionChanged
            RaiseEvent SelectionHasChanged(Me, EventArgs.Empty)
        End Sub
#End Region

#Region "IDataset, IGeoDataset of the feature class"
        Private ReadOnly Property ClassDataset() As IDataset
            Get
                Return CType(ClassOrFail, IDataset)
            End Get
        End Property
        Private ReadOnly Property DatasetName() As String Implements IDataset.Name
            Get
                Return ClassDataset.Name
            End Get
        End Property
        Private Property BrowseName() As String Implements IDataset.BrowseName
            Get
                Return ClassDataset.BrowseName
            End Get
            Set(ByVal value As String)
                ClassDataset.BrowseName = value
            End Set
        End Property
        Private ReadOnly Property FullName() As IName Implements IDataset.FullName
            Get
                Return ClassDataset.FullName
            End Get
        End Property
        Private ReadOnly Property Workspace() As IWorkspace Implements IDataset.Workspace
            Get
                Return ClassDataset.Workspace
            End Get
        End Property
        Private Sub Delete() Implements IDataset.Delete
            ClassDataset.Delete()
        End Sub
        Private Sub Rename(ByVal Name As String) Implements IDataset.Rename
            ClassDataset.Rename(Name)
        End Sub
        Private ReadOnly Property SpatialReference() As ISpatialReference Implements IGeoDataset.SpatialReference
            Get
                Return CType(ClassOrFail, IGeoDataset).SpatialReference
            End Get
        End Property
#End Region
    End Class

    ''' <summary>The selection of a layer or standalone table: selected object ids in the order they
    ''' were selected, over the table that the getter gives.</summary>
    Friend Class OidSelection
        Private ReadOnly m_ids As New List(Of Integer)
        Private ReadOnly m_table As Func(Of ITable)

        ''' <summary>The selected ids; a row deleted since it was selected has left the selection.</summary>
        Friend ReadOnly Property IDs() As List(Of Integer)
            Get
                If m_ids.Count > 0 Then
                    Dim pTable As Table = TryCast(m_table(), Table)
                    If pTable IsNot Nothing Then m_ids.RemoveAll(Function(lID) pTable.FindDataRow(lID) Is Nothing)
                End If
                Return m_ids
            End Get
        End Property

        Friend Sub New(ByVal table As Func(Of ITable))
            m_table = table
        End Sub

        Friend ReadOnly Property Table() As ITable
            Get
                Return m_table()
            End Get
        End Property

        Friend Sub Add(ByVal Row As IRow)
            If Row Is Nothing Then Throw New ArgumentNullException("Row")
            If Not IDs.Contains(Row.OID) Then IDs.Add(Row.OID)
        End Sub

        ''' <summary>Selects the rows of the given set (none for Nothing).</summary>
        Friend Sub SetFrom(ByVal value As ISelectionSet)
            Dim lIDs As New List(Of Integer)
            If value IsNot Nothing Then
                Dim pCursor As ICursor = Nothing
                value.Search(Nothing, False, pCursor)
                If pCursor IsNot Nothing Then
                    Dim pRow As IRow = pCursor.NextRow()
                    Do Until pRow Is Nothing
                        If Not lIDs.Contains(pRow.OID) Then lIDs.Add(pRow.OID)
                        pRow = pCursor.NextRow()
                    Loop
                End If
            End If
            IDs.Clear()
            IDs.AddRange(lIDs)
        End Sub

        ''' <summary>New replaces the selection with the ids found, Add adds them, And keeps the common ones.</summary>
        Friend Sub Combine(ByVal lFound As List(Of Integer), ByVal Method As esriSelectionResultEnum)
            Select Case Method
                Case esriSelectionResultEnum.esriSelectionResultNew
                    IDs.Clear()
                    IDs.AddRange(lFound)
                Case esriSelectionResultEnum.esriSelectionResultAdd
                    For Each lID As Integer In lFound
                        If Not IDs.Contains(lID) Then IDs.Add(lID)
                    Next
                Case esriSelectionResultEnum.esriSelectionResultAnd
                    IDs.RemoveAll(Function(lID) Not lFound.Contains(lID))
                Case Else
                    Throw New ArgumentOutOfRangeException("Method")
            End Select
        End Sub
    End Class

    ''' <summary>A layer's or table's selection seen as a selection set (live: reads the current ids).</summary>
    Friend Class SelectionSetView
        Implements ISelectionSet

        Private ReadOnly m_selection As OidSelection

        Friend Sub New(ByVal selection As OidSelection)
            m_selection = selection
        End Sub

        Public ReadOnly Property Count() As Integer Implements ISelectionSet.Count
            Get
                Return m_selection.IDs.Count
            End Get
        End Property

        ''' <summary>The selected rows the filter finds, in the order the table gives them.</summary>
        Public Sub Search(ByVal QueryFilter As IQueryFilter, ByVal Recycling As Boolean, ByRef Cursor As ICursor) Implements ISelectionSet.Search
            Dim lIDs As New List(Of Integer)(m_selection.IDs)
            Dim lRows As New List(Of IRow)
            Dim pTable As ITable = m_selection.Table
            If lIDs.Count > 0 Then
                Dim pSource As ICursor = pTable.Search(QueryFilter, False)
                Dim pRow As IRow = pSource.NextRow()
                Do Until pRow Is Nothing
                    If lIDs.Contains(pRow.OID) Then lRows.Add(pRow)
                    pRow = pSource.NextRow()
                Loop
            End If
            Cursor = New RowListCursor(lRows, pTable.Fields)
        End Sub
    End Class

    ''' <summary>A layer holding other layers, in table-of-contents order.</summary>
    Public Class GroupLayer
        Implements ILayer, IGroupLayer

        Private ReadOnly m_layers As New List(Of ILayer)

        Public Property Name() As String Implements ILayer.Name

        ''' <summary>A group layer is valid whatever its members are.</summary>
        Public ReadOnly Property Valid() As Boolean Implements ILayer.Valid
            Get
                Return True
            End Get
        End Property

        ''' <summary>Adds a layer at the bottom of the group.</summary>
        Public Sub Add(ByVal Layer As ILayer)
            If Layer Is Nothing Then Throw New ArgumentNullException("Layer")
            m_layers.Add(Layer)
        End Sub

        Friend ReadOnly Property Layers() As List(Of ILayer)
            Get
                Return m_layers
            End Get
        End Property
    End Class

    ''' <summary>A table shown in the map's table list, with its selection.</summary>
    Public Class StandaloneTable
        Implements IStandaloneTable, ITableSelection

        Private ReadOnly m_selection As OidSelection

        ''' <summary>Raised by SelectionChanged.</summary>
        Public Event SelectionHasChanged As EventHandler

        Public Sub New()
            m_selection = New OidSelection(Function() Me.Table)
        End Sub

        Public Property Name() As String Implements IStandaloneTable.Name
        Public Property Table() As ITable Implements IStandaloneTable.Table

        ''' <summary>The table's selection, live. Setting it selects the rows of the given set.</summary>
        Public Property SelectionSet() As ISelectionSet Implements ITableSelection.SelectionSet
            Get
                Return New SelectionSetView(m_selection)
            End Get
            Set(ByVal value As ISelectionSet)
                m_selection.SetFrom(value)
            End Set
        End Property
        Public Sub AddRow(ByVal Row As IRow) Implements ITableSelection.AddRow
            m_selection.Add(Row)
        End Sub
        Public Sub Clear() Implements ITableSelection.Clear
            m_selection.IDs.Clear()
        End Sub
        Public Sub SelectionChanged() Implements ITableSelection.SelectionChanged
            RaiseEvent SelectionHasChanged(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>Enumerates a fixed list of layers.</summary>
    Friend Class EnumLayer
        Implements IEnumLayer
        Private ReadOnly m_layers As ESRI.ArcGIS.esriSystem.ListCursor(Of ILayer)

        Friend Sub New(ByVal layers As List(Of ILayer))
            m_layers = New ESRI.ArcGIS.esriSystem.ListCursor(Of ILayer)(layers)
        End Sub
        Public Function [Next]() As ILayer Implements IEnumLayer.Next
            Return m_layers.Next()
        End Function
        Public Sub Reset() Implements IEnumLayer.Reset
            m_layers.Reset()
        End Sub
    End Class

    ''' <summary>
    ''' The map (data view): layers in table-of-contents order, standalone tables, the graphics
    ''' container, the view's extent and its screen display (1:1 with map units, draws nothing).
    ''' </summary>
    Public Class Map
        Implements IMap, IActiveView, IGraphicsContainer, IStandaloneTableCollection

        Private ReadOnly m_layers As New List(Of ILayer)
        Private ReadOnly m_tables As New List(Of IStandaloneTable)
        Private ReadOnly m_elements As New List(Of IElement)
        Private m_nextElement As Integer
        Private m_extent As IEnvelope
        Private m_spatialReference As ISpatialReference
        Private ReadOnly m_screenDisplay As ESRI.ArcGIS.Display.ScreenDisplay

        ''' <summary>Raised by Refresh, PartialRefresh and ContentsChanged (the start program redraws).</summary>
        Public Event ViewRefreshed As EventHandler
        ''' <summary>Raised when SelectByShape or ClearSelection changed the selection.</summary>
        Public Event SelectionHasChanged As EventHandler

        Public Sub New()
            m_screenDisplay = New ESRI.ArcGIS.Display.ScreenDisplay(Function() Me.Extent)
        End Sub

        Public Property Name() As String = "Layers"

#Region "Layers"
        ''' <summary>Adds a layer at the top of the table of contents, as the host does. The first layer
        ''' with a spatial reference gives the map its spatial reference.</summary>
        Public Sub AddLayer(ByVal Layer As ILayer) Implements IMap.AddLayer
            If Layer Is Nothing Then Throw New ArgumentNullException("Layer")
            m_layers.Insert(0, Layer)
            If m_spatialReference Is Nothing Then
                Dim pFLayer As IFeatureLayer = TryCast(Layer, IFeatureLayer)
                Dim pGeo As IGeoDataset = If(pFLayer Is Nothing, Nothing, TryCast(pFLayer.FeatureClass, IGeoDataset))
                If pGeo IsNot Nothing Then SpatialReference = pGeo.SpatialReference
            End If
        End Sub

        ''' <summary>The top-level layer at index i (0 is the top of the table of contents).</summary>
        Public ReadOnly Property Layer(ByVal Index As Integer) As ILayer
            Get
                Return m_layers(Index)
            End Get
        End Property

        Public ReadOnly Property LayerCount() As Integer Implements IMap.LayerCount
            Get
                Return m_layers.Count
            End Get
        End Property

        ''' <summary>The layers in table-of-contents order (a group before its members; members only when
        ''' recursive). A uid keeps the layers implementing the interface whose Guid is the uid's value.</summary>
        Public ReadOnly Property Layers(Optional ByVal uid As ESRI.ArcGIS.esriSystem.IUID = Nothing, Optional ByVal recursive As Boolean = False) As IEnumLayer Implements IMap.Layers
            Get
                Dim tFilter As Type = Nothing
                If uid IsNot Nothing AndAlso uid.Value IsNot Nothing AndAlso CStr(uid.Value) <> "" Then tFilter = LayerInterface(CStr(uid.Value))
                Dim lResult As New List(Of ILayer)
                Collect(m_layers, tFilter, recursive, lResult)
                Return New EnumLayer(lResult)
            End Get
        End Property

        Private Shared Sub Collect(ByVal layers As List(Of ILayer), ByVal tFilter As Type, ByVal recursive As Boolean, ByVal lResult As List(Of ILayer))
            For Each pLayer As ILayer In layers
                If tFilter Is Nothing OrElse tFilter.IsInstanceOfType(pLayer) Then lResult.Add(pLayer)
                Dim pGroup As GroupLayer = TryCast(pLayer, GroupLayer)
                If recursive AndAlso pGroup IsNot Nothing Then Collect(pGroup.Layers, tFilter, recursive, lResult)
            Next
        End Sub

        ''' <summary>The Carto layer interface carrying the given id as its Guid.</summary>
        Private Shared Function LayerInterface(ByVal sID As String) As Type
            Dim gID As Guid
            Try
                gID = New Guid(sID.Trim())
            Catch ex As FormatException
                Throw New ArgumentException("'" & sID & "' is not a layer interface id.", "uid", ex)
            End Try
            For Each t As Type In GetType(ILayer).Assembly.GetTypes()
                If t.IsInterface AndAlso t.Namespace = GetType(ILayer).Namespace AndAlso t.IsDefined(GetType(System.Runtime.InteropServices.GuidAttribute), False) AndAlso t.GUID = gID Then Return t
            Next
            Throw New ArgumentException("No layer interface has the id " & sID & ".", "uid")
        End Function

        Private Function FeatureLayers() As List(Of FeatureLayer)
            Dim lAll As New List(Of ILayer)
            Collect(m_layers, GetType(FeatureLayer), True, lAll)
            Return lAll.ConvertAll(Function(l) CType(l, FeatureLayer))
        End Function
#End Region

#Region "Selection"
        ''' <summary>The document's search tolerance in pixels.</summary>
        Friend ReadOnly SearchTolerancePixels As Integer = 3

        ''' <summary>Selects in every selectable valid feature layer the features the shape intersects,
        ''' a point within the search tolerance of it (a new selection; with justOne, only the first
        ''' feature found over all layers).</summary>
        Public Sub SelectByShape(ByVal Shape As IGeometry, ByVal env As Object, ByVal justOne As Boolean) Implements IMap.SelectByShape
            If Shape Is Nothing Then Throw New ArgumentNullException("Shape")
            If TypeOf Shape Is IPoint Then Shape = CType(Shape, ITopologicalOperator).Buffer(m_screenDisplay.DisplayTransformation.FromPoints(SearchTolerancePixels))
            Dim bFound As Boolean
            For Each pLayer As FeatureLayer In FeatureLayers()
                If Not pLayer.Valid OrElse Not pLayer.Selectable Then Continue For
                If justOne AndAlso bFound Then
                    pLayer.Clear()
                    Continue For
                End If
                Dim pFilter As New SpatialFilter
                pFilter.Geometry = Shape
                pFilter.GeometryField = pLayer.FeatureClass.ShapeFieldName
                pFilter.SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
                pLayer.SelectFeatures(pFilter, esriSelectionResultEnum.esriSelectionResultNew, justOne)
                If pLayer.SelectionSet.Count > 0 Then bFound = True
            Next
            RaiseEvent SelectionHasChanged(Me, EventArgs.Empty)
        End Sub

        ''' <summary>The selected features of every feature layer, layer by layer in table-of-contents order.</summary>
        Public ReadOnly Property FeatureSelection() As IEnumFeature Implements IMap.FeatureSelection
            Get
                Dim lFeatures As New List(Of IFeature)
                For Each pLayer As FeatureLayer In FeatureLayers()
                    If Not pLayer.Valid Then Continue For
                    For Each lID As Integer In pLayer.SelectedIDs()
                        lFeatures.Add(pLayer.FeatureClass.GetFeature(lID))
                    Next
                Next
                Return New FeatureEnumerator(lFeatures)
            End Get
        End Property

        Public Sub ClearSelection() Implements IMap.ClearSelection
            For Each pLayer As FeatureLayer In FeatureLayers()
                pLayer.Clear()
            Next
            RaiseEvent SelectionHasChanged(Me, EventArgs.Empty)
        End Sub
#End Region

        ''' <summary>The map's spatial reference; a geographic one makes the map units decimal degrees, a projected one (the stand-in's are in metres) metres.</summary>
        Public Property SpatialReference() As ISpatialReference Implements IMap.SpatialReference
            Get
                Return m_spatialReference
            End Get
            Set(ByVal value As ISpatialReference)
                m_spatialReference = value
                If TypeOf value Is IGeographicCoordinateSystem Then MapUnits = esriUnits.esriDecimalDegrees
                If TypeOf value Is IProjectedCoordinateSystem Then MapUnits = esriUnits.esriMeters
            End Set
        End Property

        Public Property MapUnits() As esriUnits = esriUnits.esriUnknownUnits Implements IMap.MapUnits

#Region "Standalone tables"
        ''' <summary>Adds a table to the map's table list.</summary>
        Public Sub AddStandaloneTable(ByVal Table As IStandaloneTable)
            If Table Is Nothing Then Throw New ArgumentNullException("Table")
            m_tables.Add(Table)
        End Sub
        Public ReadOnly Property StandaloneTable(ByVal Index As Integer) As IStandaloneTable Implements IStandaloneTableCollection.StandaloneTable
            Get
                Return m_tables(Index)
            End Get
        End Property
        Public ReadOnly Property StandaloneTableCount() As Integer Implements IStandaloneTableCollection.StandaloneTableCount
            Get
                Return m_tables.Count
            End Get
        End Property
#End Region

#Region "IActiveView"
        ''' <summary>The visible extent: the one set last, else the envelope of every feature of the
        ''' valid feature layers (an empty envelope when there are none).</summary>
        Public Property Extent() As IEnvelope Implements IActiveView.Extent
            Get
                If m_extent IsNot Nothing Then Return m_extent
                Return FullExtent()
            End Get
            Set(ByVal value As IEnvelope)
                m_extent = value
            End Set
        End Property

        Private Function FullExtent() As IEnvelope
            Dim pExtent As IEnvelope = Nothing
            For Each pLayer As FeatureLayer In FeatureLayers()
                If Not pLayer.Valid Then Continue For
                Dim pCursor As IFeatureCursor = pLayer.FeatureClass.Search(Nothing, False)
                Dim pFeature As IFeature = pCursor.NextFeature()
                Do Until pFeature Is Nothing
                    Dim pShape As IGeometry = pFeature.Shape
                    If pShape IsNot Nothing AndAlso Not pShape.IsEmpty Then
                        If pExtent Is Nothing Then
                            Dim pEnv As IEnvelope = pShape.Envelope
                            pExtent = New Envelope
                            pExtent.PutCoords(pEnv.XMin, pEnv.YMin, pEnv.XMax, pEnv.YMax)
                        Else
                            pExtent.Union(pShape.Envelope)
                        End If
                    End If
                    pFeature = pCursor.NextFeature()
                Loop
            Next
            If pExtent Is Nothing Then pExtent = New Envelope
            Return pExtent
        End Function

        Public ReadOnly Property ScreenDisplay() As ESRI.ArcGIS.Display.IScreenDisplay Implements IActiveView.ScreenDisplay
            Get
                Return m_screenDisplay
            End Get
        End Property

        Public Sub PartialRefresh(ByVal phase As esriViewDrawPhase, ByVal data As Object, ByVal envelope As IEnvelope) Implements IActiveView.PartialRefresh
            RaiseEvent ViewRefreshed(Me, EventArgs.Empty)
        End Sub
        Public Sub Refresh() Implements IActiveView.Refresh
            RaiseEvent ViewRefreshed(Me, EventArgs.Empty)
        End Sub
        Public Sub ContentsChanged() Implements IActiveView.ContentsChanged
            RaiseEvent ViewRefreshed(Me, EventArgs.Empty)
        End Sub
#End Region

#Region "IGraphicsContainer"
        ''' <summary>Adds an element on top of the others (zorder is not used by the host either for
        ''' a new element).</summary>
        Public Sub AddElement(ByVal Element As IElement, ByVal zorder As Integer) Implements IGraphicsContainer.AddElement
            If Element Is Nothing Then Throw New ArgumentNullException("Element")
            If Not m_elements.Contains(Element) Then m_elements.Add(Element)
        End Sub

        ''' <summary>Removes an element; an enumeration under way (Reset/Next) goes on with the next one.</summary>
        Public Sub DeleteElement(ByVal Element As IElement) Implements IGraphicsContainer.DeleteElement
            Dim i As Integer = m_elements.IndexOf(Element)
            If i < 0 Then Throw New ArgumentException("The element is not in the graphics container.", "Element")
            m_elements.RemoveAt(i)
            If i < m_nextElement Then m_nextElement -= 1
        End Sub

        ''' <summary>The element changed; it must be in the container. Drawing is the host's.</summary>
        Public Sub UpdateElement(ByVal Element As IElement) Implements IGraphicsContainer.UpdateElement
            If Not m_elements.Contains(Element) Then Throw New ArgumentException("The element is not in the graphics container.", "Element")
            RaiseEvent ViewRefreshed(Me, EventArgs.Empty)
        End Sub

        Public Function [Next]() As IElement Implements IGraphicsContainer.Next
            If m_nextElement >= m_elements.Count Then Return Nothing
            m_nextElement += 1
            Return m_elements(m_nextElement - 1)
        End Function

        Public Sub Reset() Implements IGraphicsContainer.Reset
            m_nextElement = 0
        End Sub

        ''' <summary>The elements, bottom first (a copy).</summary>
        Public ReadOnly Property Elements() As List(Of IElement)
            Get
                Return New List(Of IElement)(m_elements)
            End Get
        End Property
#End Region
    End Class

    ''' <summary>Holds a list of child elements; its shape is the envelope of theirs.</summary>
    Public Class GroupElement
        Implements IElement, IElementProperties, IGroupElement

        Private ReadOnly m_Elements As New List(Of IElement)

        Public Property Name() As String Implements IElementProperties.Name
        Public Property CustomProperty() As Object Implements IElementProperties.CustomProperty

        ''' <summary>The envelope of the children's shapes (Nothing when no child has one). The group's
        ''' shape follows its children: it cannot be set.</summary>
        Public Property Geometry() As IGeometry Implements IElement.Geometry
            Get
                Dim pExtent As IEnvelope = Nothing
                For Each pElement As IElement In m_Elements
                    Dim pShape As IGeometry = pElement.Geometry
                    If pShape Is Nothing OrElse pShape.IsEmpty Then Continue For
                    If pExtent Is Nothing Then
                        Dim pEnv As IEnvelope = pShape.Envelope
                        pExtent = New Envelope
                        pExtent.PutCoords(pEnv.XMin, pEnv.YMin, pEnv.XMax, pEnv.YMax)
                    Else
                        pExtent.Union(pShape.Envelope)
                    End If
                Next
                Return pExtent
            End Get
            Set(ByVal value As IGeometry)
                Throw New NotSupportedException("A group element's shape is made by its elements.")
            End Set
        End Property

        Public Sub AddElement(ByVal Element As IElement) Implements IGroupElement.AddElement
            m_Elements.Add(Element)
        End Sub

        ''' <summary>The child elements (a copy).</summary>
        Public ReadOnly Property Elements() As List(Of IElement)
            Get
                Return New List(Of IElement)(m_Elements)
            End Get
        End Property
    End Class

    Public Class LineElement
        Implements IElement, IElementProperties, ILineElement
        Public Property Geometry() As IGeometry Implements IElement.Geometry
        Public Property Name() As String Implements IElementProperties.Name
        Public Property CustomProperty() As Object Implements IElementProperties.CustomProperty
        Public Property Symbol() As ILineSymbol Implements ILineElement.Symbol
    End Class

    Public Class MarkerElement
        Implements IElement, IElementProperties, IMarkerElement
        Public Property Geometry() As IGeometry Implements IElement.Geometry
        Public Property Name() As String Implements IElementProperties.Name
        Public Property CustomProperty() As Object Implements IElementProperties.CustomProperty
        Public Property Symbol() As IMarkerSymbol Implements IMarkerElement.Symbol
    End Class

    Public Class PolygonElement
        Implements IElement, IElementProperties, IFillShapeElement
        Public Property Geometry() As IGeometry Implements IElement.Geometry
        Public Property Name() As String Implements IElementProperties.Name
        Public Property CustomProperty() As Object Implements IElementProperties.CustomProperty
        Public Property Symbol() As IFillSymbol Implements IFillShapeElement.Symbol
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
