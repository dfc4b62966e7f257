' Stand-in for the ArcGIS host's ESRI.ArcGIS.NetworkAnalysis library (not the host's code).
Namespace ESRI.ArcGIS.NetworkAnalysis

    Public Interface IFlagDisplay
        Property ClientClassID() As Integer
        Property ClientFID() As Integer
        Property FID() As Integer
        Property FeatureClassID() As Integer
        Property Geometry() As ESRI.ArcGIS.Geometry.IGeometry
        Property SubID() As Integer
        Property Symbol() As ESRI.ArcGIS.Display.ISymbol
    End Interface

    Public Interface IEdgeFlagDisplay
        Inherits IFlagDisplay
        Property Percentage() As Double
    End Interface

    Public Interface INetFlag
    End Interface

    Public Interface IPointToEID
        Property GeometricNetwork() As ESRI.ArcGIS.Geodatabase.IGeometricNetwork
        Property SourceMap() As ESRI.ArcGIS.Carto.IMap
        Property SnapTolerance() As Double
        Sub GetNearestEdge(ByVal location As ESRI.ArcGIS.Geometry.IPoint, ByRef nearestEdge As Integer, ByRef edgeLocation As ESRI.ArcGIS.Geometry.IPoint, ByRef percentAlong As Double)
    End Interface

    ''' <summary>A flag (or barrier) on an edge: plain properties, drawn by the host's display.</summary>
    Public Class EdgeFlagDisplay
        Implements IEdgeFlagDisplay, ESRI.ArcGIS.Geodatabase.IFeatureDraw

        Private m_clientClassID As Integer
        Private m_clientFID As Integer
        Private m_fid As Integer
        Private m_featureClassID As Integer
        Private m_geometry As ESRI.ArcGIS.Geometry.IGeometry
        Private m_subID As Integer
        Private m_symbol As ESRI.ArcGIS.Display.ISymbol
        Private m_percentage As Double
        Private m_invalidArea As ESRI.ArcGIS.Geodatabase.IInvalidArea

        Public Property ClientClassID() As Integer Implements IFlagDisplay.ClientClassID
            Get
                Return m_clientClassID
            End Get
            Set(ByVal value As Integer)
                m_clientClassID = value
            End Set
        End Property

        Public Property ClientFID() As Integer Implements IFlagDisplay.ClientFID
            Get
                Return m_clientFID
            End Get
            Set(ByVal value As Integer)
                m_clientFID = value
            End Set
        End Property

        Public Property FID() As Integer Implements IFlagDisplay.FID
            Get
                Return m_fid
            End Get
            Set(ByVal value As Integer)
                m_fid = value
            End Set
        End Property

        Public Property FeatureClassID() As Integer Implements IFlagDisplay.FeatureClassID
            Get
                Return m_featureClassID
            End Get
            Set(ByVal value As Integer)
                m_featureClassID = value
            End Set
        End Property

        Public Property Geometry() As ESRI.ArcGIS.Geometry.IGeometry Implements IFlagDisplay.Geometry
            Get
                Return m_geometry
            End Get
            Set(ByVal value As ESRI.ArcGIS.Geometry.IGeometry)
                m_geometry = value
            End Set
        End Property

        Public Property SubID() As Integer Implements IFlagDisplay.SubID
            Get
                Return m_subID
            End Get
            Set(ByVal value As Integer)
                m_subID = value
            End Set
        End Property

        Public Property Symbol() As ESRI.ArcGIS.Display.ISymbol Implements IFlagDisplay.Symbol
            Get
                Return m_symbol
            End Get
            Set(ByVal value As ESRI.ArcGIS.Display.ISymbol)
                m_symbol = value
            End Set
        End Property

        Public Property Percentage() As Double Implements IEdgeFlagDisplay.Percentage
            Get
                Return m_percentage
            End Get
            Set(ByVal value As Double)
                m_percentage = value
            End Set
        End Property

        Public Property InvalidArea() As ESRI.ArcGIS.Geodatabase.IInvalidArea Implements ESRI.ArcGIS.Geodatabase.IFeatureDraw.InvalidArea
            Get
                Return m_invalidArea
            End Get
            Set(ByVal value As ESRI.ArcGIS.Geodatabase.IInvalidArea)
                m_invalidArea = value
            End Set
        End Property

        ''' <summary>Draws the flag's point with the symbol given (its own when none is given) on the
        ''' display; a flag without a point, or no display, draws nothing.</summary>
        Public Sub Draw(ByVal drawPhase As ESRI.ArcGIS.esriSystem.esriDrawPhase, ByVal Display As ESRI.ArcGIS.Display.IDisplay, ByVal symbol As ESRI.ArcGIS.Display.ISymbol, ByVal symbolInstalled As Boolean, ByVal Geometry As ESRI.ArcGIS.Geometry.IGeometry, ByVal drawStyle As ESRI.ArcGIS.Geodatabase.esriDrawStyle) Implements ESRI.ArcGIS.Geodatabase.IFeatureDraw.Draw
            Dim pGeometry As ESRI.ArcGIS.Geometry.IGeometry = If(Geometry, m_geometry)
            Dim pSymbol As ESRI.ArcGIS.Display.ISymbol = If(symbol, m_symbol)
            If Display Is Nothing OrElse pGeometry Is Nothing Then Return
            If pSymbol IsNot Nothing AndAlso Not symbolInstalled Then Display.SetSymbol(pSymbol)
            Display.DrawPoint(pGeometry)
        End Sub
    End Class

    Public Class EdgeFlagDisplayClass
        Inherits EdgeFlagDisplay
    End Class

    ''' <summary>Finds the network element nearest a point; its settings are plain properties.</summary>
    Public Class PointToEID
        Implements IPointToEID

        Private m_geometricNetwork As ESRI.ArcGIS.Geodatabase.IGeometricNetwork
        Private m_sourceMap As ESRI.ArcGIS.Carto.IMap
        Private m_snapTolerance As Double

        Public Property GeometricNetwork() As ESRI.ArcGIS.Geodatabase.IGeometricNetwork Implements IPointToEID.GeometricNetwork
            Get
                Return m_geometricNetwork
            End Get
            Set(ByVal value As ESRI.ArcGIS.Geodatabase.IGeometricNetwork)
                m_geometricNetwork = value
            End Set
        End Property

        Public Property SourceMap() As ESRI.ArcGIS.Carto.IMap Implements IPointToEID.SourceMap
            Get
                Return m_sourceMap
            End Get
            Set(ByVal value As ESRI.ArcGIS.Carto.IMap)
                m_sourceMap = value
            End Set
        End Property

        Public Property SnapTolerance() As Double Implements IPointToEID.SnapTolerance
            Get
                Return m_snapTolerance
            End Get
            Set(ByVal value As Double)
                m_snapTolerance = value
            End Set
        End Property

        ''' <summary>
        ''' The edge of the network nearest the location within the snap tolerance (map units): its
        ''' EID, the nearest point on it (with its M) and the fraction of the edge's length before that
        ''' point (0 to 1). With no edge that near, the EID is 0 and the point Nothing.
        ''' </summary>
        Public Sub GetNearestEdge(ByVal location As ESRI.ArcGIS.Geometry.IPoint, ByRef nearestEdge As Integer, ByRef edgeLocation As ESRI.ArcGIS.Geometry.IPoint, ByRef percentAlong As Double) Implements IPointToEID.GetNearestEdge
            If location Is Nothing Then Throw New ArgumentNullException("location")
            Dim pNet As ESRI.ArcGIS.Geodatabase.GeometricNetwork = TryCast(m_geometricNetwork, ESRI.ArcGIS.Geodatabase.GeometricNetwork)
            If pNet Is Nothing Then Throw New InvalidOperationException("PointToEID.GeometricNetwork is not set to a geometric network.")
            Dim pNearest As ESRI.ArcGIS.Geodatabase.NetVertex
            Dim dRatio As Double
            nearestEdge = pNet.NearestEdge(location.X, location.Y, m_snapTolerance, pNearest, dRatio)
            If nearestEdge = 0 Then
                edgeLocation = Nothing
                percentAlong = 0
            Else
                edgeLocation = ESRI.ArcGIS.Geodatabase.NetworkGeometry.MakePoint(pNearest, location.SpatialReference)
                percentAlong = dRatio
            End If
        End Sub
    End Class

End Namespace
