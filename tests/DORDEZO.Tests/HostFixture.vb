Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase

''' <summary>
''' Builds the host the add-in runs in: a fresh workspace (through the stand-in's workspace factory)
''' and an ArcMap application whose focus map shows a layer for each feature class of it.
''' </summary>
Public Module HostFixture

    ''' <summary>A new empty personal geodatabase in a temporary folder.</summary>
    Public Function NewWorkspace() As IWorkspace
        Dim sDir As String = IO.Path.Combine(IO.Path.GetTempPath(), "DORDEZO.Tests", Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(sDir)
        Dim pFactory As IWorkspaceFactory = New ESRI.ArcGIS.DataSourcesGDB.AccessWorkspaceFactory
        pFactory.Create(sDir, "Test.mdb", Nothing, 0)
        Return pFactory.OpenFromFile(IO.Path.Combine(sDir, "Test.mdb"), 0)
    End Function

    ''' <summary>
    ''' A new ArcMap application whose focus map has one feature layer (named after the class) per
    ''' feature class of ws, in the order the workspace lists them; it becomes mdlShared.Application.
    ''' </summary>
    Public Function NewArcMap(Optional ByVal ws As IWorkspace = Nothing) As ESRI.ArcGIS.ArcMap.Application
        Dim pApp As New ESRI.ArcGIS.ArcMap.Application
        Dim pMap As IMap = CType(pApp.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).FocusMap
        If ws IsNot Nothing Then
            Dim pEnum As IEnumDataset = ws.Datasets(esriDatasetType.esriDTFeatureClass)
            pEnum.Reset()
            Dim pDataset As IDataset = pEnum.Next()
            Do Until pDataset Is Nothing
                Dim pLayer As New FeatureLayer
                pLayer.FeatureClass = CType(pDataset, IFeatureClass)
                pLayer.Name = pDataset.Name
                pMap.AddLayer(pLayer)
                pDataset = pEnum.Next()
            Loop
        End If
        DORDEZO.mdlShared.Application = pApp
        Return pApp
    End Function

End Module
