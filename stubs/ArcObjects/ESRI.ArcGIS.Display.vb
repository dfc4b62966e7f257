' Stand-in for the ArcGIS host's ESRI.ArcGIS.Display library (not the host's code).
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Display

    Public Interface ISymbol
        Property ROP2() As esriRasterOpCode
    End Interface

    Public Interface IMarkerSymbol
        Property Color() As IRgbColor
        Property Size() As Double
        Property Angle() As Double
    End Interface

    Public Interface ISimpleMarkerSymbol
        Inherits IMarkerSymbol
        Property Style() As esriSimpleMarkerStyle
        Property Outline() As Boolean
        Property OutlineColor() As IRgbColor
        Property OutlineSize() As Double
    End Interface

    Public Interface ILineSymbol
        Property Color() As IRgbColor
        Property Width() As Double
    End Interface

    Public Interface ISimpleLineSymbol
        Inherits ILineSymbol
        Property Style() As esriSimpleLineStyle
    End Interface

    Public Interface IFillSymbol
        Property Color() As IRgbColor
        Property Outline() As ILineSymbol
    End Interface

    Public Interface ISimpleFillSymbol
        Inherits IFillSymbol
        Property Style() As esriSimpleFillStyle
    End Interface

    Public Interface ISimpleTextSymbol
        Property Color() As IRgbColor
        Property Font() As stdole.IFontDisp
        Property Angle() As Double
        Property HorizontalAlignment() As esriTextHorizontalAlignment
        Property XOffset() As Double
        Property YOffset() As Double
    End Interface

    Public Interface IRgbColor
        Property Red() As Integer
        Property Green() As Integer
        Property Blue() As Integer
        Property RGB() As Integer
        Property NullColor() As Boolean
    End Interface

    Public Interface IDisplay
        ReadOnly Property hDC() As Integer
        ReadOnly Property DisplayTransformation() As IDisplayTransformation
        Sub StartDrawing(ByVal hDC As Integer, ByVal cacheID As Short)
        Sub FinishDrawing()
        Sub SetSymbol(ByVal sym As ISymbol)
        Sub DrawPoint(ByVal Point As IGeometry)
        Sub DrawPolyline(ByVal Polyline As IGeometry)
        Sub DrawPolygon(ByVal Polygon As IGeometry)
        Sub DrawText(ByVal Shape As IGeometry, ByVal Text As String)
    End Interface

    Public Interface IScreenDisplay
        Inherits IDisplay
    End Interface

    Public Interface IDisplayTransformation
        ReadOnly Property DeviceFrame() As ESRI.ArcGIS.esriSystem.tagRECT
        ReadOnly Property VisibleBounds() As IEnvelope
        Function FromPoints(ByVal Points As Double) As Double
        Function ToMapPoint(ByVal x As Integer, ByVal y As Integer) As IPoint
    End Interface

    Public Interface INewEnvelopeFeedback
        Property Display() As IScreenDisplay
        Sub Start(ByVal Point As IPoint)
        Sub MoveTo(ByVal Point As IPoint)
        Function [Stop]() As IEnvelope
    End Interface

    Public Class SimpleMarkerSymbol
        Implements ISymbol, IMarkerSymbol, ISimpleMarkerSymbol
        Public Property ROP2() As esriRasterOpCode Implements ISymbol.ROP2
        Public Property Color() As IRgbColor Implements IMarkerSymbol.Color
        Public Property Size() As Double Implements IMarkerSymbol.Size
        Public Property Angle() As Double Implements IMarkerSymbol.Angle
        Public Property Style() As esriSimpleMarkerStyle Implements ISimpleMarkerSymbol.Style
        Public Property Outline() As Boolean Implements ISimpleMarkerSymbol.Outline
        Public Property OutlineColor() As IRgbColor Implements ISimpleMarkerSymbol.OutlineColor
        Public Property OutlineSize() As Double Implements ISimpleMarkerSymbol.OutlineSize
    End Class

    Public Class SimpleMarkerSymbolClass
        Inherits SimpleMarkerSymbol
    End Class

    Public Class SimpleLineSymbol
        Implements ISymbol, ILineSymbol, ISimpleLineSymbol
        Public Property ROP2() As esriRasterOpCode Implements ISymbol.ROP2
        Public Property Color() As IRgbColor Implements ILineSymbol.Color
        Public Property Width() As Double Implements ILineSymbol.Width
        Public Property Style() As esriSimpleLineStyle Implements ISimpleLineSymbol.Style
    End Class

    Public Class SimpleFillSymbol
        Implements ISymbol, IFillSymbol, ISimpleFillSymbol
        Public Property ROP2() As esriRasterOpCode Implements ISymbol.ROP2
        Public Property Color() As IRgbColor Implements IFillSymbol.Color
        Public Property Outline() As ILineSymbol Implements IFillSymbol.Outline
        Public Property Style() As esriSimpleFillStyle Implements ISimpleFillSymbol.Style
    End Class

    Public Class TextSymbol
        Implements ISymbol, ISimpleTextSymbol
        Public Property ROP2() As esriRasterOpCode Implements ISymbol.ROP2
        Public Property Color() As IRgbColor Implements ISimpleTextSymbol.Color
        Public Property Font() As stdole.IFontDisp Implements ISimpleTextSymbol.Font
        Public Property Angle() As Double Implements ISimpleTextSymbol.Angle
        Public Property HorizontalAlignment() As esriTextHorizontalAlignment Implements ISimpleTextSymbol.HorizontalAlignment
        Public Property XOffset() As Double Implements ISimpleTextSymbol.XOffset
        Public Property YOffset() As Double Implements ISimpleTextSymbol.YOffset
    End Class

    ''' <summary>A colour held as red, green and blue parts (0-255); RGB packs them as red + green*256 + blue*65536.</summary>
    Public Class RgbColor
        Implements IRgbColor
        Public Property Red() As Integer Implements IRgbColor.Red
        Public Property Green() As Integer Implements IRgbColor.Green
        Public Property Blue() As Integer Implements IRgbColor.Blue
        Public Property NullColor() As Boolean Implements IRgbColor.NullColor

        Public Property RGB() As Integer Implements IRgbColor.RGB
            Get
                Return Red + Green * 256 + Blue * 65536
            End Get
            Set(ByVal value As Integer)
                Red = value And &HFF
                Green = (value >> 8) And &HFF
                Blue = (value >> 16) And &HFF
            End Set
        End Property
    End Class

    ''' <summary>The envelope dragged from the start point to the last point moved to; draws nothing.</summary>
    Public Class NewEnvelopeFeedback
        Implements INewEnvelopeFeedback
        Private m_start As IPoint
        Private m_current As IPoint

        Public Property Display() As IScreenDisplay Implements INewEnvelopeFeedback.Display

        Public Sub Start(ByVal Point As IPoint) Implements INewEnvelopeFeedback.Start
            If Point Is Nothing Then Throw New ArgumentNullException("Point")
            m_start = Point
            m_current = Point
        End Sub

        Public Sub MoveTo(ByVal Point As IPoint) Implements INewEnvelopeFeedback.MoveTo
            If m_start Is Nothing Then Throw New InvalidOperationException("NewEnvelopeFeedback.MoveTo before Start.")
            If Point Is Nothing Then Throw New ArgumentNullException("Point")
            m_current = Point
        End Sub

        ''' <summary>The envelope with the start point and the last point as opposite corners; the
        ''' feedback is over (Start begins a new one).</summary>
        Public Function [Stop]() As IEnvelope Implements INewEnvelopeFeedback.Stop
            If m_start Is Nothing Then Throw New InvalidOperationException("NewEnvelopeFeedback.Stop before Start.")
            Dim pEnv As IEnvelope = New Envelope
            pEnv.PutCoords(Math.Min(m_start.X, m_current.X), Math.Min(m_start.Y, m_current.Y), Math.Max(m_start.X, m_current.X), Math.Max(m_start.Y, m_current.Y))
            pEnv.SpatialReference = m_start.SpatialReference
            m_start = Nothing
            m_current = Nothing
            Return pEnv
        End Function
    End Class

    ''' <summary>The view's screen display: drawing calls draw nothing (the start program draws the
    ''' map itself); its transformation maps device units to map units 1:1.</summary>
    Public Class ScreenDisplay
        Implements IScreenDisplay

        Private ReadOnly m_transformation As DisplayTransformation
        Private m_symbol As ISymbol

        ''' <summary>extent gives the view's visible extent when asked.</summary>
        Public Sub New(ByVal extent As Func(Of IEnvelope))
            m_transformation = New DisplayTransformation(extent)
        End Sub

        ''' <summary>No device context: the stand-in draws on none.</summary>
        Public ReadOnly Property hDC() As Integer Implements IDisplay.hDC
            Get
                Return 0
            End Get
        End Property
        Public ReadOnly Property DisplayTransformation() As IDisplayTransformation Implements IDisplay.DisplayTransformation
            Get
                Return m_transformation
            End Get
        End Property
        ''' <summary>The symbol set last (held, not drawn with).</summary>
        Public ReadOnly Property Symbol() As ISymbol
            Get
                Return m_symbol
            End Get
        End Property

        ''' <summary>
        ''' StartDrawing ignores hDC and cacheID and prepares nothing, whereas ArcObjects begins
        ''' drawing to that device context and screen cache until FinishDrawing.
        ''' </summary>
        Public Sub StartDrawing(ByVal hDC As Integer, ByVal cacheID As Short) Implements IDisplay.StartDrawing
        End Sub
        Public Sub FinishDrawing() Implements IDisplay.FinishDrawing
        End Sub
        Public Sub SetSymbol(ByVal sym As ISymbol) Implements IDisplay.SetSymbol
            m_symbol = sym
        End Sub
        Public Sub DrawPoint(ByVal Point As IGeometry) Implements IDisplay.DrawPoint
        End Sub
        Public Sub DrawPolyline(ByVal Polyline As IGeometry) Implements IDisplay.DrawPolyline
        End Sub
        Public Sub DrawPolygon(ByVal Polygon As IGeometry) Implements IDisplay.DrawPolygon
        End Sub
        Public Sub DrawText(ByVal Shape As IGeometry, ByVal Text As String) Implements IDisplay.DrawText
        End Sub

    End Class

    ''' <summary>Maps device units to map units 1:1: a device point (x, y) is the map point (x, y), a
    ''' printer's point is one map unit, the visible bounds are the view's extent and the device frame
    ''' is that extent in whole device units.</summary>
    Public Class DisplayTransformation
        Implements IDisplayTransformation

        Private ReadOnly m_extent As Func(Of IEnvelope)

        Public Sub New(ByVal extent As Func(Of IEnvelope))
            m_extent = extent
        End Sub

        Public ReadOnly Property DeviceFrame() As ESRI.ArcGIS.esriSystem.tagRECT Implements IDisplayTransformation.DeviceFrame
            Get
                Dim pEnv As IEnvelope = VisibleBounds
                Dim r As New ESRI.ArcGIS.esriSystem.tagRECT
                If pEnv Is Nothing OrElse pEnv.IsEmpty Then Return r
                r.left = CInt(Math.Floor(pEnv.XMin))
                r.top = CInt(Math.Floor(pEnv.YMin))
                r.right = CInt(Math.Ceiling(pEnv.XMax))
                r.bottom = CInt(Math.Ceiling(pEnv.YMax))
                Return r
            End Get
        End Property

        Public ReadOnly Property VisibleBounds() As IEnvelope Implements IDisplayTransformation.VisibleBounds
            Get
                Return m_extent()
            End Get
        End Property

        Public Function FromPoints(ByVal Points As Double) As Double Implements IDisplayTransformation.FromPoints
            Return Points
        End Function

        Public Function ToMapPoint(ByVal x As Integer, ByVal y As Integer) As IPoint Implements IDisplayTransformation.ToMapPoint
            Dim pPoint As IPoint = New Point
            pPoint.PutCoords(x, y)
            Return pPoint
        End Function
    End Class

    ''' <summary>Tracks a cancel request of a long operation (nothing asks for one: progress shows nothing).</summary>
    Public Class CancelTracker
        Implements ESRI.ArcGIS.esriSystem.ITrackCancel
    End Class

    Public Enum esriRasterOpCode
        esriROPNotXOrPen = 0
    End Enum

    Public Enum esriSimpleFillStyle
        esriSFSNull = 0
    End Enum

    Public Enum esriSimpleLineStyle
        esriSLSSolid = 0
    End Enum

    Public Enum esriSimpleMarkerStyle
        esriSMSCircle = 0
        esriSMSCross = 1
        esriSMSSquare = 2
    End Enum

    Public Enum esriScreenCache
        esriNoScreenCache = -1
    End Enum

    Public Enum esriTextHorizontalAlignment
        esriTHALeft = 0
    End Enum

End Namespace
