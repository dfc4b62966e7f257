Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework

''' <summary>
''' The "Batch Synchronize QA/QC" review form, opened modeless by clsCmdSyncQAQC.
''' </summary>
Public Class frmQAQC
    Inherits System.Windows.Forms.Form

    Private m_pApp As IApplication

    Public Property Application() As IApplication
        Get
            Return m_pApp
        End Get
        Set(ByVal pVal As IApplication)
            m_pApp = pVal
        End Set
    End Property

    Private m_pNewOIDArray As IStringArray = New StrArrayClass

    ''' <summary>
    ''' OIDs that UpdateDataGrid reloads into the grid.
    ''' </summary>
    Public Property NewOIDs() As IStringArray
        Get
            Return m_pNewOIDArray
        End Get
        Set(ByVal pVal As IStringArray)
            m_pNewOIDArray = pVal
        End Set
    End Property

    ''' <summary>
    ''' Called from outside after NewOIDs has been filled: shows the rows of those OIDs.
    ''' </summary>
    Public Sub UpdateDataGrid()
        Throw New NotImplementedException("Job 11 sync QA/QC: frmQAQC.UpdateDataGrid")
    End Sub

End Class
