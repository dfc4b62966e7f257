' Holds one network element as a plain record: its element ID, a free-text type, the junctions at
' its two ends and a valence. Each value sits in a private field behind a read-write property with
' no checks, so any value, including zero or negative IDs, is stored as given.
Imports VB = Microsoft.VisualBasic
Imports System
Public Class clsNetFeat

    Private m_EID As Long
    Private m_Type As String
    Private m_FromJunction As Long
    Private m_ToJunction As Long
    Private m_Valence As Long

    Public Property EID() As Long
        Get
            EID = m_EID
        End Get
        Set(ByVal value As Long)
            m_EID = value
        End Set
    End Property

    Public Property FromJunction() As Long
        Get
            FromJunction = m_FromJunction
        End Get
        Set(ByVal value As Long)
            m_FromJunction = value
        End Set
    End Property

    Public Property ToJunction() As Long
        Get
            ToJunction = m_ToJunction
        End Get
        Set(ByVal value As Long)
            m_ToJunction = value
        End Set
    End Property

    Public Property Valence() As Long
        Get
            Valence = m_Valence
        End Get
        Set(ByVal value As Long)
            m_Valence = value
        End Set
    End Property

    ''' <summary>
    ''' Type is an unrestricted string; nothing here limits it to known element kinds.
    ''' </summary>
    Public Property Type() As String
        Get
            Type = m_Type
        End Get
        Set(ByVal value As String)
            m_Type = value
        End Set
    End Property

End Class
