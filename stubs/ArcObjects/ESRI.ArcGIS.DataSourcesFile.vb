' Stand-in for the ArcGIS host's ESRI.ArcGIS.DataSourcesFile library (not the host's code).
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.DataSourcesFile

    ''' <summary>Opens folders of shapefiles and dBASE tables.</summary>
    Public Class ShapefileWorkspaceFactory
        Implements IWorkspaceFactory

        Public Function Open(ByVal ConnectionProperties As IPropertySet, ByVal hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.Open
            Throw New NotImplementedException("ShapefileWorkspaceFactory.Open")
        End Function

        Public Function OpenFromFile(ByVal fileName As String, ByVal hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.OpenFromFile
            Throw New NotImplementedException("ShapefileWorkspaceFactory.OpenFromFile")
        End Function

        Public Function Create(ByVal parentDirectory As String, ByVal Name As String, ByVal ConnectionProperties As IPropertySet, ByVal hWnd As Integer) As IWorkspaceName Implements IWorkspaceFactory.Create
            Throw New NotImplementedException("ShapefileWorkspaceFactory.Create")
        End Function

        Public ReadOnly Property WorkspaceDescription(ByVal plural As Boolean) As String Implements IWorkspaceFactory.WorkspaceDescription
            Get
                Return If(plural, "Shapefiles", "Shapefile")
            End Get
        End Property
    End Class

End Namespace
