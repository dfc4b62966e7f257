' Stand-in for the ArcGIS host's ESRI.ArcGIS.ArcCatalog library (not the host's code).
Namespace ESRI.ArcGIS.ArcCatalog

    ''' <summary>The ArcCatalog application: a host application that is also a catalog application.</summary>
    Public Class Application
        Implements ESRI.ArcGIS.Framework.IApplication, ESRI.ArcGIS.CatalogUI.IGxApplication

        Public ReadOnly Property Document() As ESRI.ArcGIS.Framework.IDocument Implements ESRI.ArcGIS.Framework.IApplication.Document
            Get
                Throw New NotImplementedException("Application.Document")
            End Get
        End Property
        Public ReadOnly Property StatusBar() As ESRI.ArcGIS.Framework.IStatusBar Implements ESRI.ArcGIS.Framework.IApplication.StatusBar
            Get
                Throw New NotImplementedException("Application.StatusBar")
            End Get
        End Property
        Public Property CurrentTool() As ESRI.ArcGIS.Framework.ICommandItem Implements ESRI.ArcGIS.Framework.IApplication.CurrentTool
            Get
                Throw New NotImplementedException("Application.CurrentTool")
            End Get
            Set(ByVal value As ESRI.ArcGIS.Framework.ICommandItem)
                Throw New NotImplementedException("Application.CurrentTool")
            End Set
        End Property
        Public ReadOnly Property hWnd() As Integer Implements ESRI.ArcGIS.Framework.IApplication.hWnd
            Get
                Throw New NotImplementedException("Application.hWnd")
            End Get
        End Property
        Public Function FindExtensionByCLSID(ByVal extensionCLSID As ESRI.ArcGIS.esriSystem.IUID) As ESRI.ArcGIS.esriSystem.IExtension Implements ESRI.ArcGIS.Framework.IApplication.FindExtensionByCLSID
            Throw New NotImplementedException("Application.FindExtensionByCLSID")
        End Function
        Public Function FindExtensionByName(ByVal extensionName As String) As ESRI.ArcGIS.esriSystem.IExtension Implements ESRI.ArcGIS.Framework.IApplication.FindExtensionByName
            Throw New NotImplementedException("Application.FindExtensionByName")
        End Function
        Public ReadOnly Property SelectedObject() As ESRI.ArcGIS.Catalog.IGxObject Implements ESRI.ArcGIS.CatalogUI.IGxApplication.SelectedObject
            Get
                Throw New NotImplementedException("Application.SelectedObject")
            End Get
        End Property
        Public ReadOnly Property Selection() As ESRI.ArcGIS.Catalog.IGxSelection Implements ESRI.ArcGIS.CatalogUI.IGxApplication.Selection
            Get
                Throw New NotImplementedException("Application.Selection")
            End Get
        End Property
    End Class

End Namespace
