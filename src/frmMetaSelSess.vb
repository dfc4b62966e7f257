Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase

''' <summary>
''' Lists the HEMMetadata records of the edit workspace in dgMetaSess for choosing the session's
''' metadata; opened modeless by clsMetadataCmds, kept in m_frmMetaSelSess.
''' </summary>
Public Class frmMetaSelSess

    Private m_pApp As IApplication
    Private m_pEditWorkspace As IWorkspace

    Public Property Application() As IApplication
        Get
            Application = m_pApp
        End Get
        Set(ByVal Value As IApplication)
            m_pApp = Value
        End Set
    End Property

    Public Property EditWorkspace() As IWorkspace
        Get
            EditWorkspace = m_pEditWorkspace
        End Get
        Set(ByVal Value As IWorkspace)
            m_pEditWorkspace = Value
        End Set
    End Property

End Class
