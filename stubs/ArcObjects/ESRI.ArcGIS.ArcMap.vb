' Stand-in for the ArcGIS host's ArcMap application object (not the host's code).
Namespace ESRI.ArcGIS.ArcMap

    ''' <summary>The ArcMap application: its document (with the focus map), status bar, current tool and
    ''' the extensions registered with AddExtension.</summary>
    Public Class Application
        Inherits ESRI.ArcGIS.Framework.HostApplication
        Implements ESRI.ArcGIS.ArcMapUI.IMxApplication

        Private ReadOnly m_document As ESRI.ArcGIS.ArcMapUI.MxDocument

        ''' <summary>Creates the application with a new document holding an empty focus map.</summary>
        Public Sub New()
            m_document = New ESRI.ArcGIS.ArcMapUI.MxDocument(Me)
        End Sub

        Public Overrides ReadOnly Property Document() As ESRI.ArcGIS.Framework.IDocument
            Get
                Return m_document
            End Get
        End Property
    End Class

End Namespace
