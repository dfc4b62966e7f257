' Stand-in for the ArcGIS host's ESRI.ArcGIS.ArcMapUI library (not the host's code).
Imports ESRI.ArcGIS.Carto

Namespace ESRI.ArcGIS.ArcMapUI

    Public Interface IMxDocument
        ReadOnly Property FocusMap() As IMap
        ReadOnly Property ActiveView() As IActiveView
        ReadOnly Property SelectedLayer() As ILayer
        ReadOnly Property SelectedItem() As Object
        ReadOnly Property SearchTolerance() As Double
        ReadOnly Property SearchTolerancePixels() As Integer
        Sub UpdateContents()
    End Interface

    Public Interface IMxApplication
    End Interface

    Public Interface IDocumentDefaultSymbols
    End Interface

    ''' <summary>The ArcMap document: its focus map (also the active view), the layer selected in the
    ''' table of contents, the command bars and the search tolerance.</summary>
    Public Class MxDocument
        Implements IMxDocument, ESRI.ArcGIS.Framework.IDocument, IDocumentDefaultSymbols

        Private ReadOnly m_map As New Map
        Private ReadOnly m_commandBars As ESRI.ArcGIS.Framework.CommandBars

        ''' <summary>app is the application the document's commands are created for.</summary>
        Public Sub New(ByVal app As ESRI.ArcGIS.Framework.IApplication)
            m_commandBars = New ESRI.ArcGIS.Framework.CommandBars(app, "MxCommands", "MxCommandBars")
        End Sub

        Public ReadOnly Property FocusMap() As IMap Implements IMxDocument.FocusMap
            Get
                Return m_map
            End Get
        End Property

        ''' <summary>The data view: the focus map.</summary>
        Public ReadOnly Property ActiveView() As IActiveView Implements IMxDocument.ActiveView
            Get
                Return m_map
            End Get
        End Property

        Public ReadOnly Property CommandBars() As ESRI.ArcGIS.Framework.ICommandBars Implements ESRI.ArcGIS.Framework.IDocument.CommandBars
            Get
                Return m_commandBars
            End Get
        End Property

        ''' <summary>The item selected in the table of contents (a layer, or Nothing).</summary>
        Public Property SelectedItem() As Object Implements IMxDocument.SelectedItem

        ''' <summary>The layer selected in the table of contents; setting it selects the layer.</summary>
        Public Property SelectedLayer() As ILayer Implements IMxDocument.SelectedLayer
            Get
                Return TryCast(SelectedItem, ILayer)
            End Get
            Set(ByVal value As ILayer)
                SelectedItem = value
            End Set
        End Property

        ''' <summary>The search tolerance in pixels (the stand-in's setting, 3), which the map's
        ''' selection by a point also uses.</summary>
        Public ReadOnly Property SearchTolerancePixels() As Integer Implements IMxDocument.SearchTolerancePixels
            Get
                Return m_map.SearchTolerancePixels
            End Get
        End Property

        ''' <summary>The search tolerance in map units, through the view's display transformation.</summary>
        Public ReadOnly Property SearchTolerance() As Double Implements IMxDocument.SearchTolerance
            Get
                Return m_map.ScreenDisplay.DisplayTransformation.FromPoints(SearchTolerancePixels)
            End Get
        End Property

        ''' <summary>Nothing to redraw: the start program fills its layer list once.</summary>
        Public Sub UpdateContents() Implements IMxDocument.UpdateContents
        End Sub
    End Class

End Namespace
