' Stand-in for the ArcGIS host's ESRI.ArcGIS.DataSourcesFile library (not the host's code).
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.DataSourcesFile

    ''' <summary>Opens folders of shapefiles and dBASE tables: a folder is one workspace (its tables kept in workspace.xml there).</summary>
    Public Class ShapefileWorkspaceFactory
        Inherits FileWorkspaceFactory

        ''' <summary>A new folder parentDirectory\Name (to hold an empty workspace).</summary>
        Friend Overrides Function NewPath(ByVal sParent As String, ByVal Name As String) As String
            If String.IsNullOrEmpty(Name) Then Throw New ArgumentException("A folder needs a name.")
            Dim sPath As String = IO.Path.Combine(sParent, Name)
            IO.Directory.CreateDirectory(sPath)
            Return sPath
        End Function

        Public Overrides ReadOnly Property WorkspaceDescription(ByVal plural As Boolean) As String
            Get
                Return If(plural, "Shapefiles", "Shapefile")
            End Get
        End Property
    End Class

End Namespace
