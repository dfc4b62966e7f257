' Holds the network identifiers, end valences, geometry, reach code and route measures of one
' linear feature as a plain record with no logic of its own. Each value lives in a Public field
' and is also exposed through a property that reads and writes that same field. Code can therefore
' use either route and see identical data.
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Runtime.InteropServices.Marshal
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog

Public Class clsLink

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Long in VB.NET is 64-bit, so any 32-bit element or object ID fits here without overflow.
    ''' </summary>
    Public m_FromJunction As Long
    Public m_EdgeEID As Long
    Public m_ToJunction As Long

    Public m_ClassID As Long
    Public m_OID As Long
    Public m_SubID As Long
    Public m_FromValence As Long
    Public m_ToValence As Long
    ''' <summary>
    ''' Held by reference: the Feature and Polyline setters store the object they are given, not a
    ''' copy.
    ''' </summary>
    Public m_Feature As IFeature
    Public m_Polyline As IPolyline
    Public m_ReachCode As String

    ''' <summary>
    ''' Stored as given. Nothing in this class sets or reads it apart from the GeometryFudged
    ''' property.
    ''' </summary>
    Public m_bGeometryFudged As Boolean

    ''' <summary>
    ''' The measure pair is stored unchecked, with no ordering or range enforced. A from of 5.0 and
    ''' a to of 2.0 are kept as they are.
    ''' </summary>
    Public m_FMeasure As Double
    Public m_TMeasure As Double


    ''' <summary>
    ''' The property and the Public field share storage, so setting TMeasure to 3.5 makes m_TMeasure
    ''' read 3.5 at once.
    ''' </summary>
    Public Property TMeasure() As Double
        Get
            TMeasure = m_TMeasure
        End Get
        Set(ByVal value As Double)
            m_TMeasure = value
        End Set
    End Property

    Public Property FMeasure() As Double
        Get
            FMeasure = m_FMeasure
        End Get
        Set(ByVal value As Double)
            m_FMeasure = value
        End Set
    End Property

    Public Property ReachCode() As String
        Get
            ReachCode = m_ReachCode
        End Get
        Set(ByVal value As String)
            m_ReachCode = value
        End Set
    End Property

    Public Property Feature() As IFeature
        Get
            Feature = m_Feature
        End Get
        Set(ByVal value As IFeature)
            m_Feature = value
        End Set
    End Property

    Public Property Polyline() As IPolyline
        Get
            Polyline = m_Polyline
        End Get
        Set(ByVal value As IPolyline)
            m_Polyline = value
        End Set
    End Property

    Public Property GeometryFudged() As Boolean

        Get
            GeometryFudged = m_bGeometryFudged
        End Get
        Set(ByVal value As Boolean)
            m_bGeometryFudged = value
        End Set
    End Property

    Public Property SubID() As Long
        Get
            SubID = m_SubID
        End Get
        Set(ByVal value As Long)
            m_SubID = value
        End Set
    End Property

    Public Property OID() As Long
        Get
            OID = m_OID
        End Get
        Set(ByVal value As Long)
            m_OID = value
        End Set
    End Property

    Public Property ClassID() As Long
        Get
            ClassID = m_ClassID
        End Get
        Set(ByVal value As Long)
            m_ClassID = value
        End Set
    End Property

    Public Property FromValence() As Long
        Get
            FromValence = m_FromValence
        End Get
        Set(ByVal value As Long)
            m_FromValence = value
        End Set
    End Property
    Public Property ToValence() As Long
        Get
            ToValence = m_ToValence
        End Get
        Set(ByVal value As Long)
            m_ToValence = value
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

    Public Property FromJunction() As Long
        Get
            FromJunction = m_FromJunction
        End Get
        Set(ByVal value As Long)
            m_FromJunction = value
        End Set
    End Property


    Public Property EdgeEID() As Long
        Get
            EdgeEID = m_EdgeEID
        End Get
        Set(ByVal value As Long)
            m_EdgeEID = value
        End Set
    End Property

End Class
