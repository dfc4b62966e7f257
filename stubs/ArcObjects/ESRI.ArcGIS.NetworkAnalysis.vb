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

        Public Property ClientClassID() As Integer Implements IFlagDisplay.ClientClassID
        Public Property ClientFID() As Integer Implements IFlagDisplay.ClientFID
        Public Property FID() As Integer Implements IFlagDisplay.FID
        Public Property FeatureClassID() As Integer Implements IFlagDisplay.FeatureClassID
        Public Property Geometry() As ESRI.ArcGIS.Geometry.IGeometry Implements IFlagDisplay.Geometry
        Public Property SubID() As Integer Implements IFlagDisplay.SubID
        Public Property Symbol() As ESRI.ArcGIS.Display.ISymbol Implements IFlagDisplay.Symbol
        Public Property Percentage() As Double Implements IEdgeFlagDisplay.Percentage
        Public Property InvalidArea() As ESRI.ArcGIS.Geodatabase.IInvalidArea Implements ESRI.ArcGIS.Geodatabase.IFeatureDraw.InvalidArea

        ''' <summary>Draws the flag's point with the symbol given (its own when none is given) on the
        ''' display; a flag without a point, or no display, draws nothing.</summary>
        Public Sub Draw(ByVal drawPhase As ESRI.ArcGIS.esriSystem.esriDrawPhase, ByVal Display As ESRI.ArcGIS.Display.IDisplay, ByVal symbol As ESRI.ArcGIS.Display.ISymbol, ByVal symbolInstalled As Boolean, ByVal Geometry As ESRI.ArcGIS.Geometry.IGeometry, ByVal drawStyle As ESRI.ArcGIS.Geodatabase.esriDrawStyle) Implements ESRI.ArcGIS.Geodatabase.IFeatureDraw.Draw
            Dim pGeometry As ESRI.ArcGIS.Geometry.IGeometry = If(Geometry, Me.Geometry)
            Dim pSymbol As ESRI.ArcGIS.Display.ISymbol = If(symbol, Me.Symbol)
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

        Public Property GeometricNetwork() As ESRI.ArcGIS.Geodatabase.IGeometricNetwork Implements IPointToEID.GeometricNetwork
        Public Property SourceMap() As ESRI.ArcGIS.Carto.IMap Implements IPointToEID.SourceMap
        Public Property SnapTolerance() As Double Implements IPointToEID.SnapTolerance

        ''' <summary>
        ''' The edge of the network nearest the location within the snap tolerance (map units): its
        ''' EID, the nearest point on it (with its M) and the fraction of the edge's length before that
        ''' point (0 to 1). With no edge that near, the EID is 0 and the point Nothing.
        ''' </summary>
        Public Sub GetNearestEdge(ByVal location As ESRI.ArcGIS.Geometry.IPoint, ByRef nearestEdge As Integer, ByRef edgeLocation As ESRI.ArcGIS.Geometry.IPoint, ByRef percentAlong As Double) Implements IPointToEID.GetNearestEdge
            If location Is Nothing Then Throw New ArgumentNullException("location")
            Dim pNet As ESRI.ArcGIS.Geodatabase.GeometricNetwork = TryCast(GeometricNetwork, ESRI.ArcGIS.Geodatabase.GeometricNetwork)
            If pNet Is Nothing Then Throw New InvalidOperationException("PointToEID.GeometricNetwork is not set to a geometric network.")
            Dim pNearest As ESRI.ArcGIS.Geodatabase.NetVertex
            Dim dRatio As Double
            nearestEdge = pNet.NearestEdge(location.X, location.Y, SnapTolerance, pNearest, dRatio)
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
