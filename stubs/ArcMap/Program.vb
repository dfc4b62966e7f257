' The host stand-in program: its start. Loads and registers DORDEZO.dll, opens the workspace file
' named on the command line, and shows ArcMap (default) or ArcCatalog (--catalog).
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase

''' <summary>
''' Usage: ArcMap.exe [--catalog] workspace-file. The host's part and no more: registration,
''' the workspace, the layers, the Editor and the Utility Network Analyst, the add-in's toolbars
''' and menus, a map to click on.
''' </summary>
Public Module Program

    Public Function Main(ByVal args() As String) As Integer
        Dim bCatalog As Boolean = False
        Dim sPath As String = Nothing
        For Each a As String In args
            If String.Equals(a, "--catalog", StringComparison.OrdinalIgnoreCase) Then
                bCatalog = True
            Else
                sPath = a
            End If
        Next
        If sPath Is Nothing Then
            Console.Error.WriteLine("usage: ArcMap.exe [--catalog] workspace-file")
            Return 2
        End If
        sPath = System.IO.Path.GetFullPath(sPath)

        System.Windows.Forms.Application.EnableVisualStyles()
        AddHandler System.Windows.Forms.Application.ThreadException, Sub(s, e) Console.Error.WriteLine("Unhandled: " & e.Exception.ToString())

        Dim pRegistry As AddInRegistry = AddInRegistry.LoadAddIn()
        Dim pWorkspace As IWorkspace = OpenWorkspace(sPath)
        Dim pForm As MainForm
        If bCatalog Then
            pForm = StartCatalog(pRegistry, pWorkspace)
        Else
            pForm = StartArcMap(pRegistry, pWorkspace)
        End If
        System.Windows.Forms.Application.Run(pForm)
        Return 0
    End Function

    ''' <summary>Opens the workspace file through the personal geodatabase factory.</summary>
    Public Function OpenWorkspace(ByVal path As String) As IWorkspace
        Dim pFactory As IWorkspaceFactory = New ESRI.ArcGIS.DataSourcesGDB.AccessWorkspaceFactory
        Return pFactory.OpenFromFile(path, 0)
    End Function

    ''' <summary>ArcMap: a layer per feature class and the other tables in the focus map, the Editor
    ''' (which starts the editor extensions) and the Utility Network Analyst, then the window.</summary>
    Public Function StartArcMap(ByVal registry As AddInRegistry, ByVal workspace As IWorkspace) As MainForm
        Dim pApp As New ESRI.ArcGIS.ArcMap.Application
        AddLayers(pApp, workspace)
        Dim pEditor As New ESRI.ArcGIS.Editor.Editor(pApp)
        Dim pUNA As New ESRI.ArcGIS.EditorExt.UtilityNetworkAnalysisExt(pApp)
        Dim pBuilder As New CommandBarBuilder(pApp, registry)
        Dim pForm As New MainForm(pApp, pBuilder, False, workspace, pEditor)
        pApp.MainWindowHandle = pForm.Handle.ToInt32()
        Return pForm
    End Function

    ''' <summary>ArcCatalog: the workspace is the selected database; then the window.</summary>
    Public Function StartCatalog(ByVal registry As AddInRegistry, ByVal workspace As IWorkspace) As MainForm
        Dim pApp As New ESRI.ArcGIS.ArcCatalog.Application
        CType(pApp.Selection, ESRI.ArcGIS.Catalog.GxSelection).SetSelection(Nothing, New ESRI.ArcGIS.Catalog.GxDatabase(workspace))
        Dim pBuilder As New CommandBarBuilder(pApp, registry)
        Dim pForm As New MainForm(pApp, pBuilder, True, workspace, Nothing)
        pApp.MainWindowHandle = pForm.Handle.ToInt32()
        Return pForm
    End Function

    ''' <summary>A FeatureLayer for each feature class of the workspace (at its root, then in its
    ''' feature datasets), and each table as a stand-alone table, in the application's focus map.</summary>
    Public Sub AddLayers(ByVal app As ESRI.ArcGIS.ArcMap.Application, ByVal workspace As IWorkspace)
        Dim pMap As IMap = CType(app.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).FocusMap
        Dim pEnum As IEnumDataset = workspace.Datasets(esriDatasetType.esriDTFeatureClass)
        Dim pDataset As IDataset = pEnum.Next()
        Do While pDataset IsNot Nothing
            Dim pLayer As New FeatureLayer
            pLayer.FeatureClass = CType(pDataset, IFeatureClass)
            pLayer.Name = pDataset.Name
            pMap.AddLayer(pLayer)
            pDataset = pEnum.Next()
        Loop
        ' And the feature classes in feature datasets.
        Dim pNames As IEnumDatasetName = workspace.DatasetNames(esriDatasetType.esriDTFeatureDataset)
        Dim pName As IDatasetName = pNames.Next()
        Do While pName IsNot Nothing
            Dim pSubsets As IEnumDatasetName = pName.SubsetNames
            Dim pSubset As IDatasetName = pSubsets.Next()
            Do While pSubset IsNot Nothing
                Dim pClass As IFeatureClass = TryCast(CType(pSubset, IName).Open(), IFeatureClass)
                If pClass IsNot Nothing Then
                    Dim pLayer As New FeatureLayer
                    pLayer.FeatureClass = pClass
                    pLayer.Name = CType(pClass, IDataset).Name
                    pMap.AddLayer(pLayer)
                End If
                pSubset = pSubsets.Next()
            Loop
            pName = pNames.Next()
        Loop
        pEnum = workspace.Datasets(esriDatasetType.esriDTTable)
        pDataset = pEnum.Next()
        Do While pDataset IsNot Nothing
            Dim pTable As New StandaloneTable
            pTable.Table = CType(pDataset, ITable)
            pTable.Name = pDataset.Name
            CType(pMap, Map).AddStandaloneTable(pTable)
            pDataset = pEnum.Next()
        Loop
    End Sub

End Module
