Imports ESRI.ArcGIS.Framework

''' <summary>
''' The "Import features to HEM Events." dialog, opened modeless by clsImportToEvents.
''' </summary>
Public Class frmImportToEvents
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
