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

    ''' <summary>A layer over a feature class. Name, feature class and settings are stored; search,
    ''' field lookup and selection need the host and are not done yet.</summary>
    Public Class FeatureLayer
        Implements ILayer, IFeatureLayer, IFeatureLayer2, IGeoFeatureLayer, ILayerFields, IFeatureSelection, ITableSelection

        Public Property Name() As String Implements ILayer.Name
        Public Property FeatureClass() As IFeatureClass Implements IFeatureLayer.FeatureClass
        Public Property Selectable() As Boolean = True Implements IFeatureLayer.Selectable
        Public Property DisplayField() As String Implements IFeatureLayer.DisplayField

        ''' <summary>True when the layer has a feature class behind it.</summary>
        Public ReadOnly Property Valid() As Boolean Implements ILayer.Valid
            Get
                Return FeatureClass IsNot Nothing
            End Get
        End Property

        Public Function Search(ByVal queryFilter As IQueryFilter, ByVal recycling As Boolean) As IFeatureCursor Implements IFeatureLayer.Search
            Throw New NotImplementedException("FeatureLayer.Search")
        End Function

        Public Function FindField(ByVal FieldName As String) As Integer Implements ILayerFields.FindField
            Throw New NotImplementedException("FeatureLayer.FindField")
        End Function

        Public Property SelectionSet() As ISelectionSet Implements IFeatureSelection.SelectionSet, ITableSelection.SelectionSet
            Get
                Throw New NotImplementedException("FeatureLayer.SelectionSet")
            End Get
            Set(ByVal value As ISelectionSet)
                Throw New NotImplementedException("FeatureLayer.SelectionSet")
            End Set
        End Property

        Public Sub Add(ByVal Feature As IFeature) Implements IFeatureSelection.Add
            Throw New NotImplementedException("FeatureLayer.Add")
        End Sub

        Public Sub AddRow(ByVal Row As IRow) Implements ITableSelection.AddRow
            Throw New NotImplementedException("FeatureLayer.AddRow")
        End Sub

        Public Sub Clear() Implements IFeatureSelection.Clear, ITableSelection.Clear
            Throw New NotImplementedException("FeatureLayer.Clear")
        End Sub

        Public Sub SelectFeatures(ByVal Filter As IQueryFilter, ByVal Method As esriSelectionResultEnum, ByVal justOne As Boolean) Implements IFeatureSelection.SelectFeatures
            Throw New NotImplementedException("FeatureLayer.SelectFeatures")
        End Sub

        Public Sub SelectionChanged() Implements IFeatureSelection.SelectionChanged, ITableSelection.SelectionChanged
            Throw New NotImplementedException("FeatureLayer.SelectionChanged")
        End Sub
    End Class

    ''' <summary>Holds a list of child elements.</summary>
    Public Class GroupElement
        Implements IElement, IElementProperties, IGroupElement

        Private ReadOnly m_Elements As New List(Of IElement)

        Public Property Name() As String Implements IElementProperties.Name
        Public Property CustomProperty() As Object Implements IElementProperties.CustomProperty

        ''' <summary>The group's shape comes from its children; not done yet.</summary>
        Public Property Geometry() As IGeometry Implements IElement.Geometry
            Get
                Throw New NotImplementedException("GroupElement.Geometry")
            End Get
            Set(ByVal value As IGeometry)
                Throw New NotImplementedException("GroupElement.Geometry")
            End Set
        End Property

        Public Sub AddElement(ByVal Element As IElement) Implements IGroupElement.AddElement
            m_Elements.Add(Element)
        End Sub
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
