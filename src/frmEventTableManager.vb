Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase

''' <summary>
''' ArcCatalog's Event Table Manager: lists the HEM_EVENT_TABLES entries of the connected
''' geodatabase in tvEFC and adds or deletes event feature classes. clsToolEventTableManager keeps
''' one instance in mfrmEVTManager.
''' </summary>
Public Class frmEventTableManager

    Private m_pApp As IApplication
    Public m_pGxDatabaseConnected As IGxDatabase
    Public m_pWorkspace As IWorkspace
    Public m_pTableHEM As ITable

    Public Sub New(ByVal pApp As IApplication, ByVal pWorkspace As IWorkspace)
        InitializeComponent()
        m_pApp = pApp
        m_pWorkspace = pWorkspace
    End Sub

    ''' <summary>
    ''' Fills tvEFC from the HEM_EVENT_TABLES table of m_pWorkspace.
    ''' </summary>
    Public Sub LoadEventTableTree()
        Throw New NotImplementedException("Job 21 event table manager: frmEventTableManager.LoadEventTableTree")
    End Sub

End Class
