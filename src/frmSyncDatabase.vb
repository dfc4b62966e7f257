Imports ESRI.ArcGIS.Framework

''' <summary>
''' The "Batch Synchronize Events" dialog, opened modeless by clsCmdSyncDatabase in ArcMap and
''' ArcCatalog.
''' </summary>
Public Class frmSyncDatabase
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

End Class
