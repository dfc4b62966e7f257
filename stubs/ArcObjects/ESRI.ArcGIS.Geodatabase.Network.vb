' Stand-in for the ArcGIS host's ESRI.ArcGIS.Geodatabase library, geometric network part (not the host's code).
Namespace ESRI.ArcGIS.Geodatabase

    Public Interface IGeometricNetwork
        ReadOnly Property Network() As INetwork
        Function GeometryForEdgeEID(ByVal edgeEID As Integer) As ESRI.ArcGIS.Geometry.IGeometry
    End Interface

    Public Interface INetwork
        Function CreateForwardStar(ByVal isDirected As Boolean, ByVal junctionWeight As INetWeight, ByVal fromToEdgeWeight As INetWeight, ByVal toFromEdgeWeight As INetWeight, ByVal edgeFilterWeight As INetWeight) As IForwardStar
    End Interface

    Public Interface INetElements
        Function IsValidElement(ByVal EID As Integer, ByVal elementType As esriElementType) As Boolean
        Sub QueryIDs(ByVal EID As Integer, ByVal elementType As esriElementType, ByRef userClassID As Integer, ByRef userID As Integer, ByRef userSubID As Integer)
    End Interface

    Public Interface IForwardStar
        Sub FindAdjacent(ByVal parentEdgeEID As Integer, ByVal junctionEID As Integer, ByRef adjacentEdgeCount As Integer)
        Sub QueryAdjacentEdge(ByVal index As Integer, ByRef adjacentEdgeEID As Integer, ByRef reverseOrientation As Boolean, ByRef adjacentEdgeWeightValue As Object)
        Sub QueryAdjacentJunction(ByVal index As Integer, ByRef adjacentJunctionEID As Integer, ByRef adjacentJunctionWeightValue As Object)
    End Interface

    Public Interface IEnumNetEID
        Function [Next]() As Integer
        Sub Reset()
    End Interface

    Public Interface IEnumNetEIDBuilder
        Property Network() As INetwork
        Property ElementType() As esriElementType
        Sub Add(ByVal EID As Integer)
    End Interface

    Public Interface IEIDHelper
        Property GeometricNetwork() As IGeometricNetwork
        Property ReturnFeatures() As Boolean
        Property ReturnGeometries() As Boolean
        Function CreateEnumEIDInfo(ByVal enumNetEID As IEnumNetEID) As IEnumEIDInfo
    End Interface

    Public Interface IEIDInfo
        ReadOnly Property Feature() As IFeature
    End Interface

    Public Interface IEnumEIDInfo
        Function [Next]() As IEIDInfo
        Sub Reset()
    End Interface

    Public Interface INetworkFeature
        ReadOnly Property GeometricNetwork() As IGeometricNetwork
    End Interface

    Public Interface IEdgeFeature
        ReadOnly Property FromJunctionEID() As Integer
        ReadOnly Property ToJunctionEID() As Integer
        ReadOnly Property GeometryForEdgeElement(ByVal subID As Integer) As ESRI.ArcGIS.Geometry.IGeometry
    End Interface

    Public Interface ISimpleEdgeFeature
        ReadOnly Property EID() As Integer
    End Interface

    Public Interface IComplexEdgeFeature
        ReadOnly Property GeometryForEID(ByVal EID As Integer) As ESRI.ArcGIS.Geometry.IGeometry
    End Interface

    Public Interface IComplexNetworkFeature
        Function FindEdgeEID(ByVal point As ESRI.ArcGIS.Geometry.IPoint) As Integer
    End Interface

    Public Interface ISimpleNetworkFeature
    End Interface

    Public Interface INetWeight
    End Interface

    ''' <summary>Turns element IDs into features and geometries; its settings are plain properties.</summary>
    Public Class EIDHelper
        Implements IEIDHelper

        Private m_geometricNetwork As IGeometricNetwork
        Private m_returnFeatures As Boolean
        Private m_returnGeometries As Boolean

        Public Property GeometricNetwork() As IGeometricNetwork Implements IEIDHelper.GeometricNetwork
            Get
                Return m_geometricNetwork
            End Get
            Set(ByVal value As IGeometricNetwork)
                m_geometricNetwork = value
            End Set
        End Property

        Public Property ReturnFeatures() As Boolean Implements IEIDHelper.ReturnFeatures
            Get
                Return m_returnFeatures
            End Get
            Set(ByVal value As Boolean)
                m_returnFeatures = value
            End Set
        End Property

        Public Property ReturnGeometries() As Boolean Implements IEIDHelper.ReturnGeometries
            Get
                Return m_returnGeometries
            End Get
            Set(ByVal value As Boolean)
                m_returnGeometries = value
            End Set
        End Property

        Public Function CreateEnumEIDInfo(ByVal enumNetEID As IEnumNetEID) As IEnumEIDInfo Implements IEIDHelper.CreateEnumEIDInfo
            Throw New NotImplementedException("EIDHelper.CreateEnumEIDInfo")
        End Function
    End Class

    ''' <summary>A list of element IDs of one type, built with Add and read back with Next (0 at the end).</summary>
    Public Class EnumNetEIDArray
        Implements IEnumNetEIDBuilder, IEnumNetEID

        Private ReadOnly m_eids As New System.Collections.Generic.List(Of Integer)
        Private m_position As Integer
        Private m_network As INetwork
        Private m_elementType As esriElementType

        Public Property Network() As INetwork Implements IEnumNetEIDBuilder.Network
            Get
                Return m_network
            End Get
            Set(ByVal value As INetwork)
                m_network = value
            End Set
        End Property

        Public Property ElementType() As esriElementType Implements IEnumNetEIDBuilder.ElementType
            Get
                Return m_elementType
            End Get
            Set(ByVal value As esriElementType)
                m_elementType = value
            End Set
        End Property

        Public Sub Add(ByVal EID As Integer) Implements IEnumNetEIDBuilder.Add
            m_eids.Add(EID)
        End Sub

        Public Function [Next]() As Integer Implements IEnumNetEID.Next
            If m_position >= m_eids.Count Then Return 0
            m_position += 1
            Return m_eids(m_position - 1)
        End Function

        Public Sub Reset() Implements IEnumNetEID.Reset
            m_position = 0
        End Sub
    End Class

    Public Enum esriElementType
        esriETEdge = 0
        esriET_Edge = 1
        esriElementTypeEdge = 2
        esriElementTypeJunction = 3
    End Enum

End Namespace
