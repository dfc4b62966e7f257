' Describes geodatabase objects (name, qualified name, workspace, object type, an event/NHD tag,
' and the open table or feature class) and holds them in a string-keyed collection built on
' DictionaryBase. clsHEMObjectsDict only adds typed access to the inner hashtable: values go in
' and come out as clsHEMObjects. Its override hooks add no checks, so any key string is accepted.
' clsHEMObjects is a plain property bag, and none of its setters validate or open anything.
Option Explicit On

Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports ESRI.ArcGIS.Geodatabase

Public Class clsHEMObjectsDict
    Inherits DictionaryBase

    ' Generic Default Get/Set
    Default Property item(ByVal key As String) As clsHEMObjects
        Get
            Return (CType(Dictionary.Item(key), clsHEMObjects))
        End Get
        Set(ByVal Value As clsHEMObjects)
            Dictionary.Item(key) = Value
        End Set
    End Property

    ' Generic Key access
    ReadOnly Property Keys() As ICollection
        Get
            ' Live, unordered views of the hashtable; changing the dictionary while looping over
            ' them throws.
            Keys = Dictionary.Keys
        End Get
    End Property

    ' Generic Values access
    ReadOnly Property Values() As ICollection
        Get
            Values = Dictionary.Values
        End Get
    End Property

    ' Generic Public Methods ----------

    ' Add method
    Public Sub Add(ByVal key As String, ByVal value As clsHEMObjects)
        Dictionary.Add(key, value)
    End Sub

    ' Contains method
    Public Function Contains(ByVal key As String) As Boolean
        Return Dictionary.Contains(key)
    End Function

    ' Remove method
    Public Sub Remove(ByVal key As String)
        ' Removing a key that is not present does nothing.
        Dictionary.Remove(key)
    End Sub

    Public Sub RemoveAll()
        Dictionary.Clear()
    End Sub

    ' Generic Protected Methods ----------
    Protected Overrides Sub OnInsert(ByVal key As Object, ByVal value As Object)
        Try
            If Not (TypeOf key Is String) Then

            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Protected Overrides Sub OnRemove(ByVal key As Object, ByVal value As Object)
    End Sub
    Protected Overrides Sub OnSet(ByVal key As Object, ByVal oldValue As Object, ByVal newValue As Object)
    End Sub
    Protected Overrides Sub OnValidate(ByVal key As Object, ByVal value As Object)
    End Sub
End Class
''' <summary>
''' Each property stores exactly what it is given. Table and Featureclass are separate fields, so
''' setting one does not fill the other.
''' </summary>
Public Class clsHEMObjects
    Private m_Name As String
    Private m_QualifiedName As String
    Private m_Workspace As IWorkspace
    Private m_ObjectType As String
    Private m_EventOrNHD As String
    Private m_Table As ITable
    Private m_Featureclass As IFeatureClass

    Public Property Name() As String
        Get
            Name = m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property
    Public Property QualifiedName() As String
        Get
            QualifiedName = m_QualifiedName
        End Get
        Set(ByVal Value As String)
            m_QualifiedName = Value
        End Set
    End Property
    Public Property Workspace() As IWorkspace
        Get
            Workspace = m_Workspace
        End Get
        Set(ByVal Value As IWorkspace)
            m_Workspace = Value
        End Set
    End Property
    Public Property ObjectType() As String
        Get
            ObjectType = m_ObjectType
        End Get
        Set(ByVal Value As String)
            m_ObjectType = Value
        End Set
    End Property
    Public Property EventOrNHD() As String
        Get
            EventOrNHD = m_EventOrNHD
        End Get
        Set(ByVal Value As String)
            m_EventOrNHD = Value
        End Set
    End Property
    Public Property Table() As ITable
        Get
            Table = m_Table
        End Get
        Set(ByVal Value As ITable)
            m_Table = Value
        End Set
    End Property
    Public Property Featureclass() As IFeatureClass
        Get
            Featureclass = m_Featureclass
        End Get
        Set(ByVal Value As IFeatureClass)
            m_Featureclass = Value
        End Set
    End Property
End Class
