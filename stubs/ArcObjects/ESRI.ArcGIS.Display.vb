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

    Public Class NewEnvelopeFeedback
        Implements INewEnvelopeFeedback
        Public Property Display() As IScreenDisplay Implements INewEnvelopeFeedback.Display

        Public Sub Start(ByVal Point As IPoint) Implements INewEnvelopeFeedback.Start
            Throw New NotImplementedException("NewEnvelopeFeedback.Start")
        End Sub

        Public Sub MoveTo(ByVal Point As IPoint) Implements INewEnvelopeFeedback.MoveTo
            Throw New NotImplementedException("NewEnvelopeFeedback.MoveTo")
        End Sub

        Public Function [Stop]() As IEnvelope Implements INewEnvelopeFeedback.Stop
            Throw New NotImplementedException("NewEnvelopeFeedback.Stop")
        End Function
    End Class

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
        esriNoScreenCache = 0
    End Enum

    Public Enum esriTextHorizontalAlignment
        esriTHALeft = 0
    End Enum

End Namespace
