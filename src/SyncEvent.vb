' Pairs one geodatabase feature with one row from a DBF-backed data table under a string ID, along
' with an event table name, a reach code and a preview-success flag. All state lives in private
' fields behind plain get/set properties. The three-argument constructor links the ID, feature and
' row in one step. The empty constructor leaves everything unset for the caller to fill in. Main
' only builds a local instance and routes any failure to showErrorMessage.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Geodatabase

Public Class SyncEvent
    ''' <summary>
    ''' Starts as False and stays False until SuccessfulPreview is assigned.
    ''' </summary>
    Private m_SuccessfulPreview As Boolean
    Private m_GeoDBFeature As IFeature
    Private m_DataRow As DataRow
    Private m_ID As String
    Private m_sEvtFCName As String
    Private m_sRch As String
    '****************************************************************************'
    '*** Class Module:  clsSyncEvent                             ***'
    '*** Purpose:       This class module is used to associate a GeoDB feature  ***'
    '***                and a datatable row from DBF table                      ***'
    '****************************************************************************'

    Public Property EventTabName() As String
        Get
            EventTabName = m_sEvtFCName
        End Get
        Set(ByVal value As String)
            m_sEvtFCName = value
        End Set
    End Property


    Public Property ReachCode() As String
        Get
            ReachCode = m_sRch
        End Get
        Set(ByVal value As String)
            m_sRch = value
        End Set
    End Property

    ''' <summary>
    ''' References are stored as given without checks, so a Nothing feature or row is accepted and
    ''' later returned unchanged by GeoDBFeature and DataRow.
    ''' </summary>
    Public Sub New(ByVal sID As String, ByVal GeoDBFeature As IFeature, ByVal drDataRow As DataRow)
        m_ID = sID
        m_GeoDBFeature = GeoDBFeature
        m_DataRow = drDataRow
    End Sub

    ''' <summary>
    ''' Leaves ID, feature, row, table name and reach code as Nothing and the preview flag False.
    ''' </summary>
    Public Sub New()
        'Do nothing.
    End Sub

    Public Property SuccessfulPreview() As Boolean
        Get
            SuccessfulPreview = m_SuccessfulPreview
        End Get
        Set(ByVal value As Boolean)
            m_SuccessfulPreview = value
        End Set
    End Property

    Public Sub Main()
        Try

            Dim newEvent As New SyncEvent

            Exit Sub
        Catch comExc As COMException
            showErrorMessage(True, comExc, "COM Error.")
            Exit Sub
        Catch exc As Exception
            showErrorMessage(True, exc, "HEM Error")
            Exit Sub
        Finally
            'None
        End Try
    End Sub

    Public Property ID() As String
        Get
            Return m_ID
        End Get
        Set(ByVal Value As String)
            m_ID = Value
        End Set
    End Property

    Public Property GeoDBFeature() As IFeature
        Get
            Return m_GeoDBFeature
        End Get
        Set(ByVal Value As IFeature)
            m_GeoDBFeature = Value
        End Set
    End Property

    Public Property DataRow() As DataRow
        Get
            Return m_DataRow
        End Get
        Set(ByVal Value As DataRow)
            m_DataRow = Value
        End Set
    End Property

End Class
