' Wraps a network edge flag display so that a flag draws itself along with a text label of its
' point's measure value. The constructor creates one EdgeFlagDisplayClass object and holds it
' through three interface fields. The flag, edge and draw members below forward to that object, so
' callers see ordinary flag behaviour. Draw reads the flag geometry as a point and stores its M
' value in GetPointMeas. Only when DrawHEMElements is True does it draw the inner flag and then
' the measure text with the text symbol. Geometry must be set to a point before Draw runs.
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.NetworkAnalysis
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geodatabase

Public Class clsEMFlag
    Implements ESRI.ArcGIS.NetworkAnalysis.IFlagDisplay
    Implements ESRI.ArcGIS.NetworkAnalysis.IEdgeFlagDisplay
    Implements ESRI.ArcGIS.Geodatabase.IFeatureDraw

  ''' <summary>
  ''' Holds the measure captured by the last Draw, or whatever a caller last set through
  ''' GetPointMeas; zero before either happens.
  ''' </summary>
  Private m_pPtMeas As Double
  Private m_FlagDisplay As IFlagDisplay
  Private m_EdgeFlag As IEdgeFlagDisplay
  Private m_FeatureDraw As IFeatureDraw
  ''' <summary>
  ''' Symbol for the measure label; the constructor builds it and callers can replace it through
  ''' TextSymbol.
  ''' </summary>
  Private m_TextSymbol As ISimpleTextSymbol
  Private m_SMDate As Date
  Private m_Route As String

  Property ReachSMDate() As Date
    Get
      Return Me.m_SMDate
    End Get
    Set(ByVal value As Date)
      Me.m_SMDate = value
    End Set
  End Property

  Property Route() As String
    Get
      Return Me.m_Route
    End Get
    Set(ByVal value As String)
      Me.m_Route = value
    End Set
  End Property
  Public Property TextSymbol() As ISimpleTextSymbol
    Get
      Return Me.m_TextSymbol
    End Get
    Set(ByVal Value As ISimpleTextSymbol)
      Me.m_TextSymbol = Value
    End Set
  End Property
  Public Sub New()
    ' The three fields refer to the same object seen through different interfaces, so a geometry
    ' or symbol set through one is what the others read.
    Me.m_EdgeFlag = New EdgeFlagDisplayClass
    Me.m_FlagDisplay = Me.m_EdgeFlag
    Me.m_FeatureDraw = Me.m_EdgeFlag

    Dim pFont As stdole.IFontDisp
    pFont = New stdole.StdFont
    pFont.Name = "Arial"
    pFont.Size = 9

    ' The offsets place the label 2 right and 4 up from the flag point, and left alignment makes
    ' the text start at that spot.
    Me.m_TextSymbol = New TextSymbol
    Me.m_TextSymbol.YOffset = 4
    Me.m_TextSymbol.XOffset = 2
    Me.m_TextSymbol.Font = pFont
    Me.m_TextSymbol.Angle = 0
    Me.m_TextSymbol.Color = MakeColor(RGB(51, 51, 254))
    Me.m_TextSymbol.HorizontalAlignment = esriTextHorizontalAlignment.esriTHALeft
    Me.TextSymbol = Me.m_TextSymbol
  End Sub

  Property GetPointMeas() As Double
    Get
      Return Me.m_pPtMeas
    End Get
    Set(ByVal Value As Double)
      Me.m_pPtMeas = Value
    End Set
  End Property
  ''' <summary>
  ''' The symbol and Geometry arguments are not used; drawing takes the wrapped flag's own symbol
  ''' and geometry instead.
  ''' </summary>
  Public Sub Draw(ByVal drawPhase As ESRI.ArcGIS.esriSystem.esriDrawPhase, ByVal Display As ESRI.ArcGIS.Display.IDisplay, ByVal symbol As ESRI.ArcGIS.Display.ISymbol, ByVal symbolInstalled As Boolean, ByVal Geometry As ESRI.ArcGIS.Geometry.IGeometry, ByVal drawStyle As ESRI.ArcGIS.Geodatabase.esriDrawStyle) Implements ESRI.ArcGIS.Geodatabase.IFeatureDraw.Draw

    'this code captures the current point and measure    
    Dim pFGPoint As IPoint = CType(Me.m_FlagDisplay.Geometry, IPoint)
    Me.GetPointMeas = pFGPoint.M

    If DrawHEMElements = True Then
      ' The flag marker is drawn first and the display symbol is then switched to the text symbol,
      ' so the label is painted over the marker.
      Me.m_FeatureDraw.Draw(drawPhase, Display, Me.m_FlagDisplay.Symbol, symbolInstalled, Me.m_FlagDisplay.Geometry, drawStyle)
      Display.SetSymbol(TryCast(m_TextSymbol, ESRI.ArcGIS.Display.ISymbol))
      ' Format rounds to five decimals, so an M of 12.3456789 is shown as 12.34568, anchored at
      ' the flag point plus the symbol offsets.
      Display.DrawText(Me.m_FlagDisplay.Geometry, Format(pFGPoint.M, "0.00000"))
    End If

  End Sub

#Region "stuff I don't need to know"


#Region "IEdgeFlagDisplay implementation"

  ''' <summary>
  ''' From here on, the members only forward to the wrapped EdgeFlagDisplayClass, which holds all
  ''' the flag state.
  ''' </summary>
  Property InvalidArea() As ESRI.ArcGIS.Geodatabase.IInvalidArea Implements ESRI.ArcGIS.Geodatabase.IFeatureDraw.InvalidArea
    Get
      Return Me.m_FeatureDraw.InvalidArea
    End Get
    Set(ByVal Value As ESRI.ArcGIS.Geodatabase.IInvalidArea)
      Me.m_FeatureDraw.InvalidArea = Value
    End Set
  End Property
  ' Percentage
  Property Percentage() As Double Implements ESRI.ArcGIS.NetworkAnalysis.IEdgeFlagDisplay.Percentage
    Get
      Return Me.m_EdgeFlag.Percentage
    End Get
    Set(ByVal Value As Double)
      Me.m_EdgeFlag.Percentage = Value
    End Set
  End Property
#End Region

#Region "IFlagDisplay Implementation"
  ' ClientClassID
  Property ClientClassID() As Integer Implements ESRI.ArcGIS.NetworkAnalysis.IFlagDisplay.ClientClassID
    Get
      Return Me.m_FlagDisplay.ClientClassID
    End Get
    Set(ByVal Value As Integer)
      Me.m_FlagDisplay.ClientClassID = Value
    End Set
  End Property

  ' ClientFID
  Property ClientFID() As Integer Implements ESRI.ArcGIS.NetworkAnalysis.IFlagDisplay.ClientFID
    Get
      Return Me.m_FlagDisplay.ClientFID
    End Get
    Set(ByVal Value As Integer)
      Me.m_FlagDisplay.ClientFID = Value
    End Set
  End Property

  ' FeatureClassID
  Property FeatureClassID() As Integer Implements ESRI.ArcGIS.NetworkAnalysis.IFlagDisplay.FeatureClassID
    Get
      Return Me.m_FlagDisplay.FeatureClassID
    End Get
    Set(ByVal Value As Integer)
      Me.m_FlagDisplay.FeatureClassID = Value
    End Set
  End Property

  ' FID
  Property FID() As Integer Implements ESRI.ArcGIS.NetworkAnalysis.IFlagDisplay.FID
    Get
      Return Me.m_FlagDisplay.FID
    End Get
    Set(ByVal Value As Integer)
      Me.m_FlagDisplay.FID = Value
    End Set
  End Property

  ' Geometry
  Property Geometry() As ESRI.ArcGIS.Geometry.IGeometry Implements ESRI.ArcGIS.NetworkAnalysis.IFlagDisplay.Geometry
    Get
      Return Me.m_FlagDisplay.Geometry
    End Get
    Set(ByVal Value As ESRI.ArcGIS.Geometry.IGeometry)
      Me.m_FlagDisplay.Geometry = Value
    End Set
  End Property

  ' SubID
  Property SubID() As Integer Implements ESRI.ArcGIS.NetworkAnalysis.IFlagDisplay.SubID
    Get
      Return Me.m_FlagDisplay.SubID
    End Get
    Set(ByVal Value As Integer)
      Me.m_FlagDisplay.SubID = Value
    End Set
  End Property

  ' Symbol
  Property Symbol() As ESRI.ArcGIS.Display.ISymbol Implements ESRI.ArcGIS.NetworkAnalysis.IFlagDisplay.Symbol
    Get
      Return Me.m_FlagDisplay.Symbol
    End Get
    Set(ByVal Value As ESRI.ArcGIS.Display.ISymbol)
      Me.m_FlagDisplay.Symbol = Value
    End Set
  End Property
#End Region
#End Region

End Class
