Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Geodatabase

''' <summary>
''' Creates or edits a HEMSourceCitation record for frmMetaCreateSess. Type "EDIT" edits EditRow;
''' otherwise a new record carries NewDuuID and MetaProcID.
''' </summary>
Public Class frmMetaSrcCite

    Private m_pCallingForm As frmMetaCreateSess
    Private m_pRow As IRow
    Private m_sType As String = ""
    Private m_pEditor As IEditor
    Private m_pSrcCiteTab As ITable
    Private m_lNewDuuID As Long
    Private m_sMetaProcID As String = ""

    Public Property CallingForm() As frmMetaCreateSess
        Get
            CallingForm = m_pCallingForm
        End Get
        Set(ByVal Value As frmMetaCreateSess)
            m_pCallingForm = Value
        End Set
    End Property

    Public Property EditRow() As IRow
        Get
            EditRow = m_pRow
        End Get
        Set(ByVal Value As IRow)
            m_pRow = Value
        End Set
    End Property

    Public Property Type() As String
        Get
            Type = m_sType
        End Get
        Set(ByVal Value As String)
            m_sType = Value
        End Set
    End Property

    Public Property Editor() As IEditor
        Get
            Editor = m_pEditor
        End Get
        Set(ByVal Value As IEditor)
            m_pEditor = Value
        End Set
    End Property

    Public Property SrcCiteTab() As ITable
        Get
            SrcCiteTab = m_pSrcCiteTab
        End Get
        Set(ByVal Value As ITable)
            m_pSrcCiteTab = Value
        End Set
    End Property

    Public Property NewDuuID() As Long
        Get
            NewDuuID = m_lNewDuuID
        End Get
        Set(ByVal Value As Long)
            m_lNewDuuID = Value
        End Set
    End Property

    Public Property MetaProcID() As String
        Get
            MetaProcID = m_sMetaProcID
        End Get
        Set(ByVal Value As String)
            m_sMetaProcID = Value
        End Set
    End Property

End Class
