' A dialog that asks whether the start or the end of two given points should be updated. The
' caller passes both points to the constructor and may set DefaultStartEndPoint before showing the
' form. On load the matching radio button is checked. Each change of selection flashes the chosen
' point on the map. OK or Cancel hides the form and leaves the answer in UpdatePoint for the
' caller to read.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geometry

Public Class frmUpdateSelectEndpoint

    Dim m_PointEnd As IPoint
    Dim m_PointStart As IPoint

    Private m_bDefaultStart As Boolean
    Public Property DefaultStartEndPoint() As Boolean
        Get
            Return m_bDefaultStart
        End Get
        Set(ByVal Value As Boolean)
            m_bDefaultStart = Value
        End Set
    End Property

    ''' <summary>
    ''' Empty means no choice. OK sets it to "start" or "end", and Cancel resets it to empty.
    ''' </summary>
    Friend UpdatePoint As String = ""

    Sub New(ByVal PointStart As IPoint, ByVal PointEnd As IPoint)
        InitializeComponent()
        m_PointStart = PointStart
        m_PointEnd = PointEnd
    End Sub
    Sub New()
        InitializeComponent()
    End Sub

    Private Sub rdoCheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoStart.CheckedChanged, rdoEnd.CheckedChanged

        Try
            Dim av As IActiveView
            Dim Geo As IGeometry, projGeom As IGeometry
            Dim m_Map As IMap
            Dim Symbol As ISymbol


            Symbol = MakeMarkerSym(6)
            ' With NotXOrPen, drawing the same marker again erases it. So the three passes below
            ' draw, erase and draw again, which flashes the point and leaves it visible.
            Symbol.ROP2 = esriRasterOpCode.esriROPNotXOrPen

            av = GetAV()
            m_Map = av

            If rdoStart.Checked = True Then Geo = m_PointStart Else Geo = m_PointEnd
            ' The chosen point is projected into the map's spatial reference so it draws at the
            ' right screen position.
            projGeom = Clone(Geo)
            projGeom.Project(m_Map.SpatialReference)

            For i As Long = 1 To 3
                Call System.Threading.Thread.Sleep(100)
                With GetAV.ScreenDisplay
                    .StartDrawing(.hDC, esriScreenCache.esriNoScreenCache)
                    .SetSymbol(Symbol)
                    .DrawPoint(projGeom)
                    Call .FinishDrawing()
                End With
            Next

            ' The refresh redraws the view, which clears the marker left by the third XOR pass.
            av.Refresh()
        Catch COMExc As System.Runtime.InteropServices.COMException
            Call showErrorMessage(True, COMExc, "COM Error.")
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            If rdoStart.Checked = True Then
                UpdatePoint = "start"
            ElseIf rdoEnd.Checked = True Then
                UpdatePoint = "end"
            Else
                UpdatePoint = ""
            End If

            ' The form is hidden, not closed, so the caller can still read UpdatePoint afterwards.
            Me.Hide()

        Catch COMExc As System.Runtime.InteropServices.COMException
            Call showErrorMessage(True, COMExc, "COM Error.")

        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")

        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        UpdatePoint = ""
        Me.Hide()
    End Sub

    Private Sub frmUpdateSelectEndpoint_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Checking either radio button fires rdoCheckedChanged, so the default point flashes as
        ' the form opens. When DefaultStartEndPoint is False, the end point is selected.
        If DefaultStartEndPoint = True Then
            rdoStart.Checked = True
        Else
            rdoEnd.Checked = True
        End If
        cmdOK.Focus()
    End Sub

End Class
