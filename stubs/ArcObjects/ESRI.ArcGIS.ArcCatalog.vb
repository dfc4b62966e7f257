' Stand-in for the ArcGIS host's ESRI.ArcGIS.ArcCatalog library (not the host's code).
Namespace ESRI.ArcGIS.ArcCatalog

    ''' <summary>The ArcCatalog application: a host application that is also a catalog application. Its
    ''' selected object is the first object of its selection.</summary>
    Public Class Application
        Inherits ESRI.ArcGIS.Framework.HostApplication
        Implements ESRI.ArcGIS.CatalogUI.IGxApplication

        Private ReadOnly m_document As GxDocument
        Private ReadOnly m_selection As New ESRI.ArcGIS.Catalog.GxSelection

        Public Sub New()
            m_document = New GxDocument(Me)
        End Sub

        Public Overrides ReadOnly Property Document() As ESRI.ArcGIS.Framework.IDocument
            Get
                Return m_document
            End Get
        End Property

        ''' <summary>The first selected catalog object; Nothing when nothing is selected.</summary>
        Public ReadOnly Property SelectedObject() As ESRI.ArcGIS.Catalog.IGxObject Implements ESRI.ArcGIS.CatalogUI.IGxApplication.SelectedObject
            Get
                Dim lSelected As List(Of ESRI.ArcGIS.Catalog.IGxObject) = m_selection.SelectedObjects
                If lSelected.Count = 0 Then Return Nothing
                Return lSelected(0)
            End Get
        End Property

        ''' <summary>The catalog's selection (a GxSelection: SetSelection changes it and raises OnSelectionChanged).</summary>
        Public ReadOnly Property Selection() As ESRI.ArcGIS.Catalog.IGxSelection Implements ESRI.ArcGIS.CatalogUI.IGxApplication.Selection
            Get
                Return m_selection
            End Get
        End Property
    End Class

    ''' <summary>The ArcCatalog document: it holds the command bars (commands and bars registered in
    ''' GxCommands and GxCommandBars).</summary>
    Public Class GxDocument
        Implements ESRI.ArcGIS.Framework.IDocument

        Private ReadOnly m_commandBars As ESRI.ArcGIS.Framework.CommandBars

        Public Sub New(ByVal app As ESRI.ArcGIS.Framework.IApplication)
            m_commandBars = New ESRI.ArcGIS.Framework.CommandBars(app, "GxCommands", "GxCommandBars")
        End Sub

        Public ReadOnly Property CommandBars() As ESRI.ArcGIS.Framework.ICommandBars Implements ESRI.ArcGIS.Framework.IDocument.CommandBars
            Get
                Return m_commandBars
            End Get
        End Property
    End Class

End Namespace
