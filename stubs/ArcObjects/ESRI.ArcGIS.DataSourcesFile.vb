' Stand-in for the ArcGIS host's ESRI.ArcGIS.DataSourcesFile library (not the host's code).
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.DataSourcesFile

    ''' <summary>Opens folders of shapefiles and dBASE tables: a folder is one workspace (its tables kept in workspace.xml there).</summary>
    Public Class ShapefileWorkspaceFactory
        Implements IWorkspaceFactory

        ''' <summary>Opens the folder named by the DATABASE property.</summary>
        Public Function Open(ByVal ConnectionProperties As IPropertySet, ByVal hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.Open
            If ConnectionProperties Is Nothing Then Throw New ArgumentNullException("ConnectionProperties")
            Return OpenFromFile(CStr(ConnectionProperties.GetProperty("DATABASE")), hWnd)
        End Function

        Public Function OpenFromFile(ByVal fileName As String, ByVal hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.OpenFromFile
            Dim pWS As Workspace = Workspace.OpenFile(fileName)
            If pWS.Factory Is Nothing Then pWS.Factory = Me
            Return pWS
        End Function

        ''' <summary>A new folder parentDirectory\Name holding an empty workspace.</summary>
        Public Function Create(ByVal parentDirectory As String, ByVal Name As String, ByVal ConnectionProperties As IPropertySet, ByVal hWnd As Integer) As IWorkspaceName Implements IWorkspaceFactory.Create
            If String.IsNullOrEmpty(Name) Then Throw New ArgumentException("A folder needs a name.")
            Dim sPath As String = IO.Path.Combine(If(parentDirectory, "").Replace("\"c, IO.Path.DirectorySeparatorChar), Name)
            IO.Directory.CreateDirectory(sPath)
            Dim pWS As Workspace = Workspace.CreateFile(sPath)
            pWS.Factory = Me
            Return New WorkspaceName(pWS.PathName, Me)
        End Function

        Public ReadOnly Property WorkspaceDescription(ByVal plural As Boolean) As String Implements IWorkspaceFactory.WorkspaceDescription
            Get
                Return If(plural, "Shapefiles", "Shapefile")
            End Get
        End Property
    End Class

End Namespace
