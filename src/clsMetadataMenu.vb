' Defines the HEM Metadata menu for ArcMap. Registration files it under the ArcMap command bars
' category rather than the commands one. The constructor fills it with the four subtypes of the
' metadata command class, which ArcGIS resolves by ProgID when it builds the menu. The menu's
' caption and unique name are fixed strings.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Display

<ComClass(clsMetadataMenu.ClassId, clsMetadataMenu.InterfaceId, clsMetadataMenu.EventsId)> _
<ProgId("DORDEZO.clsMetadataMenu")> _
Public NotInheritable Class clsMetadataMenu
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseMenu

#Region "Class GUIDs"
    Public Const ClassId As String = "c5389754-8b9a-4dbc-b7ea-31d3fda59b73"
    Public Const InterfaceId As String = "a8ff506b-6be5-43a2-a188-2144067a2b11"
    Public Const EventsId As String = "240fd76f-0091-4de8-b143-176906d1a25b"
#End Region

#Region "COM Registration Function(s)"
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)
    End Sub

    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)
    End Sub

#Region "ArcGIS Component Category Registrar generated code"
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ' MxCommandBars, not MxCommands, is the category registered here, so this class is offered
        ' as a menu rather than as a single command.
        MxCommandBars.Register(regKey)
    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommandBars.Unregister(regKey)
    End Sub

#End Region
#End Region
 
    Public Sub New()
        MyBase.New()

        ' The hook is not yet valid at this point.
        Me.AddItem("DORDEZO.clsMetadataCmds", 1)
        ' Subtypes 2 to 4 follow subtype 1 in menu order. Each number reaches
        ' clsMetadataCmds.SetSubType and must stay within the 4 that its GetCount reports.
        Me.AddItem("DORDEZO.clsMetadataCmds", 2)
        Me.AddItem("DORDEZO.clsMetadataCmds", 3)
        Me.AddItem("DORDEZO.clsMetadataCmds", 4)


    End Sub

    Public Overrides ReadOnly Property Caption() As String
        Get
            Return "Metadata"
        End Get
    End Property

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "HEM_MetadataMenu"
        End Get
    End Property

End Class
