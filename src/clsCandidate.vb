' Holds one candidate as plain data: an identifier, a point geometry, a description, a geodatabase
' feature, a route and a flag for whether its edit succeeded. Each property only reads or writes
' its backing field, except Route, which never stores an empty string.
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Public Class clsCandidate

    Private m_ID As String
    Private m_Point As IPoint
    Private m_Desc As String
    Private m_Feat As IFeature
    Private m_Route As String
    Private m_SuccessfulEdit As Boolean
    Public Property ID() As String
        Get
            Return m_ID
        End Get
        Set(ByVal Value As String)
            m_ID = Value
        End Set
    End Property
    Public Property SuccessfulEdit() As Boolean
        Get
            Return m_SuccessfulEdit
        End Get
        Set(ByVal Value As Boolean)
            m_SuccessfulEdit = Value
        End Set
    End Property
    Public Property Route() As String
        Get
            Return m_Route
        End Get
        Set(ByVal Value As String)
            ' Len treats Nothing as length 0, so both Nothing and "" become a single space; before
            ' any set, Route still returns Nothing.
            If Len(Value) = 0 Then
                Value = " "
            End If
            m_Route = Value
        End Set
    End Property
    Public Property Feature() As ESRI.ArcGIS.Geodatabase.IFeature
        Get
            Return m_Feat
        End Get
        Set(ByVal Value As ESRI.ArcGIS.Geodatabase.IFeature)
            m_Feat = Value
        End Set
    End Property
    Public Property Point() As ESRI.ArcGIS.Geometry.IPoint
        Get
            Return m_Point
        End Get
        Set(ByVal Value As ESRI.ArcGIS.Geometry.IPoint)
            m_Point = Value
        End Set
    End Property
    Public Property Desc() As String
        Get
            Return m_Desc
        End Get
        Set(ByVal Value As String)
            m_Desc = Value
        End Set
    End Property
    ''' <summary>
    ''' Point and Feature start as Nothing, so callers must check them before use.
    ''' </summary>
    Public Sub New()
        m_Feat = Nothing
        m_Point = Nothing
    End Sub
End Class
