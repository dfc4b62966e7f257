' Stand-in for the ArcGIS host's ESRI.ArcGIS.DataSourcesGDB library (not the host's code).
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.DataSourcesGDB

    ''' <summary>Opens and creates personal geodatabases: each is one workspace file.</summary>
    Public Class AccessWorkspaceFactory
        Implements IWorkspaceFactory

        ''' <summary>Opens the file named by the DATABASE property.</summary>
        Public Function Open(ByVal ConnectionProperties As IPropertySet, ByVal hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.Open
            If ConnectionProperties Is Nothing Then Throw New ArgumentNullException("ConnectionProperties")
            Return OpenFromFile(CStr(ConnectionProperties.GetProperty("DATABASE")), hWnd)
        End Function

        ''' <summary>The workspace of the file: the same object every time.</summary>
        Public Function OpenFromFile(ByVal fileName As String, ByVal hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.OpenFromFile
            Dim pWS As Workspace = Workspace.OpenFile(fileName)
            If pWS.Factory Is Nothing Then pWS.Factory = Me
            Return pWS
        End Function

        ''' <summary>A new empty geodatabase file parentDirectory\Name (.mdb added when Name has no extension).</summary>
        Public Function Create(ByVal parentDirectory As String, ByVal Name As String, ByVal ConnectionProperties As IPropertySet, ByVal hWnd As Integer) As IWorkspaceName Implements IWorkspaceFactory.Create
            If String.IsNullOrEmpty(Name) Then Throw New ArgumentException("A geodatabase needs a name.")
            Dim sFile As String = If(IO.Path.HasExtension(Name), Name, Name & ".mdb")
            Dim sPath As String = IO.Path.Combine(If(parentDirectory, "").Replace("\"c, IO.Path.DirectorySeparatorChar), sFile)
            Dim pWS As Workspace = Workspace.CreateFile(sPath)
            pWS.Factory = Me
            Return New WorkspaceName(pWS.PathName, Me)
        End Function

        Public ReadOnly Property WorkspaceDescription(ByVal plural As Boolean) As String Implements IWorkspaceFactory.WorkspaceDescription
            Get
                Return If(plural, "Personal Geodatabases", "Personal Geodatabase")
            End Get
        End Property
    End Class

End Namespace
