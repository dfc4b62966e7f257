' Stand-in for the ArcGIS host's ESRI.ArcGIS.DataSourcesGDB library (not the host's code).
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.DataSourcesGDB

    ''' <summary>Opens and creates personal geodatabases: each is one workspace file.</summary>
    Public Class AccessWorkspaceFactory
        Inherits FileWorkspaceFactory

        ''' <summary>A new geodatabase file parentDirectory\Name (.mdb added when Name has no extension).</summary>
        Friend Overrides Function NewPath(ByVal sParent As String, ByVal Name As String) As String
            If String.IsNullOrEmpty(Name) Then Throw New ArgumentException("A geodatabase needs a name.")
            Return IO.Path.Combine(sParent, If(IO.Path.HasExtension(Name), Name, Name & ".mdb"))
        End Function

        Public Overrides ReadOnly Property WorkspaceDescription(ByVal plural As Boolean) As String
            Get
                Return If(plural, "Personal Geodatabases", "Personal Geodatabase")
            End Get
        End Property
    End Class

End Namespace
