' Stand-in for the ArcGIS host's ESRI.ArcGIS.DataSourcesGDB library (not the host's code).
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.DataSourcesGDB

    ''' <summary>Opens and creates personal geodatabases (.mdb).</summary>
    Public Class AccessWorkspaceFactory
        Implements IWorkspaceFactory

        Public Function Open(ByVal ConnectionProperties As IPropertySet, ByVal hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.Open
            Throw New NotImplementedException("AccessWorkspaceFactory.Open")
        End Function

        Public Function OpenFromFile(ByVal fileName As String, ByVal hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.OpenFromFile
            Throw New NotImplementedException("AccessWorkspaceFactory.OpenFromFile")
        End Function

        Public Function Create(ByVal parentDirectory As String, ByVal Name As String, ByVal ConnectionProperties As IPropertySet, ByVal hWnd As Integer) As IWorkspaceName Implements IWorkspaceFactory.Create
            Throw New NotImplementedException("AccessWorkspaceFactory.Create")
        End Function

        Public ReadOnly Property WorkspaceDescription(ByVal plural As Boolean) As String Implements IWorkspaceFactory.WorkspaceDescription
            Get
                Return If(plural, "Personal Geodatabases", "Personal Geodatabase")
            End Get
        End Property
    End Class

End Namespace
