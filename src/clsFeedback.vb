' Draws a polygon outline on the map's screen display as rubber-band feedback, using a NOT XOR pen
' so that drawing the same polygon twice restores the pixels beneath it. Start binds the display
' and document. MoveTo, Refresh and StopIt all go through DrawIt, and StopIt erases the last
' outline before forgetting the polygon. Nothing is drawn while the polygon is Nothing.
Option Explicit On
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto

Public Class clsFeedback
    Private m_Display As IScreenDisplay
    Private m_Polygon As IPolygon
    Private m_MxDoc As IMxDocument
    Private m_PixelTol As Long
    Private m_Sym As ISymbol

    ''' <summary>
    ''' Call this before MoveTo or any drawing, because m_Display and m_MxDoc are set only here; the
    ''' display is the focus map's view.
    ''' </summary>
    Public Sub Start(ByRef pMxDoc As IMxDocument)
        Dim pActiveView As IActiveView

        pActiveView = CType(pMxDoc.FocusMap, IActiveView)
        m_Display = pActiveView.ScreenDisplay
        m_MxDoc = pMxDoc

    End Sub

    ''' <summary>
    ''' Relies on the XOR pen: drawing over the outline already on screen removes it. Only after
    ''' that is m_Polygon cleared, so later DrawIt calls do nothing.
    ''' </summary>
    Public Sub StopIt()
        DrawIt()
        m_Polygon = Nothing

    End Sub

    ''' <summary>
    ''' Redraws into a device context supplied by the caller, for example during a repaint, instead
    ''' of the display's own.
    ''' </summary>
    Public Sub Refresh(ByRef hDC As Integer)
        DrawIt(hDC)

    End Sub


    Public Sub MoveTo(ByRef x As Object, ByRef y As Object)
        Dim pPoint As IPoint
        Dim pProxOP As IProximityOperator
        Dim pTopoOp As ITopologicalOperator

        ' The two DrawIt calls bracket the move: the first erases the outline that is showing, and
        ' the second paints it again.
        DrawIt()

        pPoint = m_Display.DisplayTransformation.ToMapPoint(CInt(x), CInt(y))
        pTopoOp = CType(pPoint, ITopologicalOperator)
        pProxOP = CType(m_Display.DisplayTransformation.ToMapPoint(CInt(x - m_MxDoc.SearchTolerancePixels), CInt(y - m_MxDoc.SearchTolerancePixels)), IProximityOperator)

        DrawIt()

    End Sub

    ''' <summary>
    ''' An hDC of 0 (Nothing for an Integer) selects the display's own device context.
    ''' esriNoScreenCache draws straight to the window instead of into a cache bitmap.
    ''' </summary>
    Private Sub DrawIt(Optional ByRef hDC As Integer = Nothing)
        Dim pScreenDisplay As IScreenDisplay

        If Not m_Polygon Is Nothing Then
            pScreenDisplay = m_Display
            With pScreenDisplay
                If (hDC = Nothing) Then .StartDrawing(.hDC, esriScreenCache.esriNoScreenCache) Else .StartDrawing(hDC, esriScreenCache.esriNoScreenCache)
                .SetSymbol(m_Sym)
                .DrawPolygon(m_Polygon)
                .FinishDrawing()
            End With
            pScreenDisplay = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Builds the shared symbol: a hollow fill with a solid black outline. The outline and the fill
    ''' both use the NOT XOR raster op, so drawing twice cancels out.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        Dim pSimpleFill As ISimpleFillSymbol
        Dim pSimpleOutline As ISimpleLineSymbol
        Dim pSym As ISymbol

        pSimpleFill = New SimpleFillSymbol
        pSimpleFill.Style = ESRI.ArcGIS.Display.esriSimpleFillStyle.esriSFSNull
        pSimpleOutline = New SimpleLineSymbol
        pSimpleOutline.Style = ESRI.ArcGIS.Display.esriSimpleLineStyle.esriSLSSolid
        pSimpleOutline.Color = MakeColor(System.Drawing.ColorTranslator.ToOle(Drawing.Color.Black))

        pSym = pSimpleOutline
        pSym.ROP2 = ESRI.ArcGIS.Display.esriRasterOpCode.esriROPNotXOrPen
        pSimpleFill.Outline = CType(pSym, ESRI.ArcGIS.Display.ILineSymbol) 'Set the outline

        pSym = pSimpleFill
        pSym.ROP2 = ESRI.ArcGIS.Display.esriRasterOpCode.esriROPNotXOrPen

        m_Sym = pSym

    End Sub

    ''' <summary>
    ''' Wraps an OLE color integer, such as ColorTranslator.ToOle returns, in an IRgbColor; black
    ''' gives 0.
    ''' </summary>
    Public Function MakeColor(ByRef lRGB As Integer) As IRgbColor
        'the integer value of the color to make
        Dim pRgbColor As IRgbColor
        pRgbColor = New RgbColor
        pRgbColor.RGB = lRGB
        MakeColor = pRgbColor

    End Function

    Private Sub Class_Terminate_Renamed()
        m_Display = Nothing
        m_Polygon = Nothing
        m_Sym = Nothing
        m_MxDoc = Nothing
    End Sub

End Class
