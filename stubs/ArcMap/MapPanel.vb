' The host stand-in program: the map panel. Draws the map's features as plain lines and dots,
' fitted to their extent, and hands mouse and key events to the current tool in map coordinates.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.SystemUI

''' <summary>
''' The map display. The stand-in's display transformation maps screen to map 1:1, so the panel
''' does the fitting itself: it draws the features' extent to fill the panel, and hands the tool
''' the map coordinates under the mouse (rounded, as the tool's x and y are integers).
''' </summary>
Public Class MapPanel
    Inherits Control

    Private ReadOnly m_app As IApplication
    Private ReadOnly m_map As IMap
    Private m_xMin, m_yMax, m_scale, m_left, m_top As Double
    Private m_lastError As String

    ''' <summary>Raised when the current tool throws from a mouse or key handler.</summary>
    Public Event ToolFailed(ByVal ex As Exception)

    Public Sub New(ByVal app As IApplication, ByVal map As IMap)
        m_app = app
        m_map = map
        Me.BackColor = Color.White
        Me.DoubleBuffered = True
        Me.SetStyle(ControlStyles.Selectable, True)
        Me.TabStop = True
        Dim pMap As Map = TryCast(map, Map)
        If pMap IsNot Nothing Then
            AddHandler pMap.ViewRefreshed, Sub(sender, e) Me.Invalidate()
            AddHandler pMap.SelectionHasChanged, Sub(sender, e) Me.Invalidate()
        End If
    End Sub

    ''' <summary>The feature layers of the map, groups opened.</summary>
    Private Function FeatureLayers() As List(Of IFeatureLayer)
        Dim result As New List(Of IFeatureLayer)
        Dim pEnum As IEnumLayer = m_map.Layers(Nothing, True)
        pEnum.Reset()
        Dim pLayer As ILayer = pEnum.Next()
        Do While pLayer IsNot Nothing
            If TypeOf pLayer Is IFeatureLayer AndAlso CType(pLayer, IFeatureLayer).FeatureClass IsNot Nothing Then result.Add(CType(pLayer, IFeatureLayer))
            pLayer = pEnum.Next()
        Loop
        Return result
    End Function

    ''' <summary>The shapes of every feature of the map's feature layers.</summary>
    Private Function Shapes() As List(Of IGeometry)
        Dim result As New List(Of IGeometry)
        For Each pLayer As IFeatureLayer In FeatureLayers()
            Dim pCursor As IFeatureCursor = pLayer.FeatureClass.Search(Nothing, False)
            Dim pFeature As IFeature = pCursor.NextFeature()
            Do While pFeature IsNot Nothing
                If pFeature.Shape IsNot Nothing AndAlso Not pFeature.Shape.IsEmpty Then result.Add(pFeature.Shape)
                pFeature = pCursor.NextFeature()
            Loop
        Next
        Return result
    End Function

    ''' <summary>Fits the map's extent (the features' extent until something sets another), with a
    ''' margin, into the panel.</summary>
    Private Sub Fit(ByVal shapes As List(Of IGeometry))
        Dim xMin As Double = Double.MaxValue, yMin As Double = Double.MaxValue
        Dim xMax As Double = Double.MinValue, yMax As Double = Double.MinValue
        Dim pExtent As IEnvelope = CType(m_map, IActiveView).Extent
        If pExtent IsNot Nothing AndAlso Not pExtent.IsEmpty Then
            xMin = pExtent.XMin : yMin = pExtent.YMin : xMax = pExtent.XMax : yMax = pExtent.YMax
        Else
            For Each g As IGeometry In shapes
                Dim e As IEnvelope = g.Envelope
                xMin = Math.Min(xMin, e.XMin) : yMin = Math.Min(yMin, e.YMin)
                xMax = Math.Max(xMax, e.XMax) : yMax = Math.Max(yMax, e.YMax)
            Next
            If shapes.Count = 0 Then xMin = 0 : yMin = 0 : xMax = 1 : yMax = 1
        End If
        Dim w As Double = Math.Max(xMax - xMin, 1.0E-09), h As Double = Math.Max(yMax - yMin, 1.0E-09)
        Dim cw As Double = Math.Max(Me.ClientSize.Width - 40, 1), ch As Double = Math.Max(Me.ClientSize.Height - 40, 1)
        m_scale = Math.Min(cw / w, ch / h)
        m_xMin = xMin : m_yMax = yMax
        m_left = 20 + (cw - w * m_scale) / 2
        m_top = 20 + (ch - h * m_scale) / 2
    End Sub

    Private Function ToScreen(ByVal x As Double, ByVal y As Double) As PointF
        Return New PointF(CSng(m_left + (x - m_xMin) * m_scale), CSng(m_top + (m_yMax - y) * m_scale))
    End Function

    ''' <summary>The map coordinates under a panel pixel, as the tool receives them.</summary>
    Public Function ToMap(ByVal px As Integer, ByVal py As Integer) As System.Drawing.Point
        If m_scale <= 0 Then Return New System.Drawing.Point(px, py)
        Return New System.Drawing.Point(CInt(Math.Round(m_xMin + (px - m_left) / m_scale)), CInt(Math.Round(m_yMax - (py - m_top) / m_scale)))
    End Function

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Try
            Dim pShapes As List(Of IGeometry) = Shapes()
            Fit(pShapes)
            Using pen As New Pen(Color.RoyalBlue, 1.5F), brush As New SolidBrush(Color.DarkRed)
                For Each g As IGeometry In pShapes
                    DrawShape(e.Graphics, g, pen, brush)
                Next
            End Using
            DrawSelection(e.Graphics)
            DrawElements(e.Graphics)
            m_lastError = Nothing
        Catch ex As Exception
            m_lastError = CommandBarBuilder.Describe(ex)
        End Try
        If m_lastError IsNot Nothing Then e.Graphics.DrawString("Map: " & m_lastError, Me.Font, Brushes.Red, 4, 4)
    End Sub

    ''' <summary>The graphics the add-in put in the map's graphics container (flags, marks), over the rest.</summary>
    Private Sub DrawElements(ByVal gr As Graphics)
        Dim pGraphics As IGraphicsContainer = TryCast(m_map, IGraphicsContainer)
        If pGraphics Is Nothing Then Return
        pGraphics.Reset()
        Using pen As New Pen(Color.Green, 2.0F), brush As New SolidBrush(Color.Green)
            Dim pElement As IElement = pGraphics.Next()
            Do While pElement IsNot Nothing
                Dim pShape As IGeometry = pElement.Geometry
                If pShape IsNot Nothing AndAlso Not pShape.IsEmpty Then DrawShape(gr, pShape, pen, brush)
                pElement = pGraphics.Next()
            Loop
        End Using
    End Sub

    ''' <summary>The map's selected features, drawn again over the others.</summary>
    Private Sub DrawSelection(ByVal gr As Graphics)
        Dim pEnum As IEnumFeature = m_map.FeatureSelection
        If pEnum Is Nothing Then Return
        pEnum.Reset()
        Using pen As New Pen(Color.Cyan, 3.0F), brush As New SolidBrush(Color.Cyan)
            Dim pFeature As IFeature = pEnum.Next()
            Do While pFeature IsNot Nothing
                If pFeature.Shape IsNot Nothing AndAlso Not pFeature.Shape.IsEmpty Then DrawShape(gr, pFeature.Shape, pen, brush)
                pFeature = pEnum.Next()
            Loop
        End Using
    End Sub

    ''' <summary>A point or multipoint as dots; a polyline as lines; a polygon as its closed outline.</summary>
    Private Sub DrawShape(ByVal gr As Graphics, ByVal g As IGeometry, ByVal pen As Pen, ByVal brush As Brush)
        If TypeOf g Is IPoint Then
            Dot(gr, CType(g, IPoint), brush)
        ElseIf TypeOf g Is IGeometryCollection AndAlso Not TypeOf g Is IMultipoint AndAlso
               (CType(g, IGeometryCollection).GeometryCount > 1 OrElse Not TypeOf g Is IPointCollection) Then
            ' Several paths or rings (or a bag): each part on its own.
            Dim pParts As IGeometryCollection = CType(g, IGeometryCollection)
            For i As Integer = 0 To pParts.GeometryCount - 1
                DrawPart(gr, pParts.Geometry(i), TypeOf g Is IPolygon, pen, brush)
            Next
        ElseIf TypeOf g Is IPointCollection Then
            Dim pPoints As IPointCollection = CType(g, IPointCollection)
            Dim pts(pPoints.PointCount - 1) As PointF
            For i As Integer = 0 To pPoints.PointCount - 1
                pts(i) = ToScreen(pPoints.Point(i).X, pPoints.Point(i).Y)
            Next
            If TypeOf g Is IMultipoint Then
                For i As Integer = 0 To pPoints.PointCount - 1
                    Dot(gr, pPoints.Point(i), brush)
                Next
            ElseIf pts.Length >= 2 Then
                If TypeOf g Is IPolygon Then gr.DrawPolygon(pen, pts) Else gr.DrawLines(pen, pts)
            End If
        ElseIf TypeOf g Is IEnvelope Then
            Dim e As IEnvelope = CType(g, IEnvelope)
            Dim a As PointF = ToScreen(e.XMin, e.YMax), b As PointF = ToScreen(e.XMax, e.YMin)
            gr.DrawRectangle(pen, a.X, a.Y, b.X - a.X, b.Y - a.Y)
        End If
    End Sub

    Private Sub DrawPart(ByVal gr As Graphics, ByVal part As IGeometry, ByVal closed As Boolean, ByVal pen As Pen, ByVal brush As Brush)
        If TypeOf part Is IPointCollection AndAlso Not TypeOf part Is IGeometryCollection Then
            Dim pPoints As IPointCollection = CType(part, IPointCollection)
            Dim pts(pPoints.PointCount - 1) As PointF
            For i As Integer = 0 To pPoints.PointCount - 1
                pts(i) = ToScreen(pPoints.Point(i).X, pPoints.Point(i).Y)
            Next
            If pts.Length < 2 Then Return
            If closed Then gr.DrawPolygon(pen, pts) Else gr.DrawLines(pen, pts)
        Else
            DrawShape(gr, part, pen, brush)
        End If
    End Sub

    Private Sub Dot(ByVal gr As Graphics, ByVal p As IPoint, ByVal brush As Brush)
        Dim s As PointF = ToScreen(p.X, p.Y)
        gr.FillEllipse(brush, s.X - 3, s.Y - 3, 6, 6)
    End Sub

    ''' <summary>The current tool, when the current command item is a tool.</summary>
    Private Function CurrentTool() As ITool
        Dim pItem As ICommandItem = m_app.CurrentTool
        If pItem Is Nothing Then Return Nothing
        Return TryCast(pItem.Command, ITool)
    End Function

    ''' <summary>The host's button code: 1 left, 2 right, 4 middle.</summary>
    Private Shared Function ButtonCode(ByVal b As MouseButtons) As Integer
        Dim n As Integer = 0
        If (b And MouseButtons.Left) <> 0 Then n = n Or 1
        If (b And MouseButtons.Right) <> 0 Then n = n Or 2
        If (b And MouseButtons.Middle) <> 0 Then n = n Or 4
        Return n
    End Function

    ''' <summary>The host's shift code: 1 Shift, 2 Ctrl, 4 Alt.</summary>
    Private Shared Function ShiftCode() As Integer
        Dim n As Integer = 0
        If (Control.ModifierKeys And Keys.Shift) <> 0 Then n = n Or 1
        If (Control.ModifierKeys And Keys.Control) <> 0 Then n = n Or 2
        If (Control.ModifierKeys And Keys.Alt) <> 0 Then n = n Or 4
        Return n
    End Function

    ''' <summary>Runs a tool handler; a throw is reported, not left to end the program.</summary>
    Private Sub ToTool(ByVal handler As Action(Of ITool))
        Try
            Dim pTool As ITool = CurrentTool()
            If pTool IsNot Nothing Then handler(pTool)
        Catch ex As Exception
            RaiseEvent ToolFailed(ex)
        End Try
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        Me.Focus()
        Dim p As System.Drawing.Point = ToMap(e.X, e.Y)
        If e.Button = MouseButtons.Right Then
            ' The host offers the tool the context menu first; the mouse down follows if it declines.
            Dim bHandled As Boolean = False
            ToTool(Sub(t) bHandled = t.OnContextMenu(p.X, p.Y))
            If bHandled Then Return
        End If
        ToTool(Sub(t) t.OnMouseDown(ButtonCode(e.Button), ShiftCode(), p.X, p.Y))
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        Dim p As System.Drawing.Point = ToMap(e.X, e.Y)
        Try
            Dim pTool As ITool = CurrentTool()
            If pTool IsNot Nothing Then pTool.OnMouseMove(ButtonCode(e.Button), ShiftCode(), p.X, p.Y)
        Catch ex As Exception
            RaiseEvent ToolFailed(ex)
        End Try
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        Dim p As System.Drawing.Point = ToMap(e.X, e.Y)
        ToTool(Sub(t) t.OnMouseUp(ButtonCode(e.Button), ShiftCode(), p.X, p.Y))
    End Sub

    Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
        MyBase.OnDoubleClick(e)
        ToTool(Sub(t) t.OnDblClick())
    End Sub

    Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
        Return True
    End Function

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        ToTool(Sub(t) t.OnKeyDown(CInt(e.KeyCode), ShiftCode()))
    End Sub

    Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        ToTool(Sub(t) t.OnKeyUp(CInt(e.KeyCode), ShiftCode()))
    End Sub

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        Me.Invalidate()
    End Sub
End Class
