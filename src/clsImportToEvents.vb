' Provides an ArcMap command that opens the import-to-events form. COM registration files the
' class under the ArcMap commands category. The constructor sets its caption, tooltip and image.
' OnCreate keeps the application hook and enables the command only inside ArcMap. OnClick builds a
' new form on each click, hands it the application, and shows it modeless over the ArcMap window.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcCatalog
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.CartoUI

<ComClass(clsImportToEvents.ClassId, clsImportToEvents.InterfaceId, clsImportToEvents.EventsId), ProgId("DORDEZO.clsImportToEvents")> Public NotInheritable Class clsImportToEvents
    Inherits BaseCommand

#Region "COM GUIDs"
    Public Const ClassId As String = "9e36c04a-a31f-45a3-bccd-b8e66c92d64a"
    Public Const InterfaceId As String = "42f6f6b3-094b-4f01-b3ea-df9873c929ef"
    Public Const EventsId As String = "8a19a618-27d8-43c2-b901-dca43f5d7d3d"
#End Region


#Region "Class Members"
    Private m_application As IApplication
    ''' <summary>
    ''' Holds whatever extension OnCreate finds by its class ID. It stays Nothing when the hook is
    ''' not an ArcMap application.
    ''' </summary>
    Private m_pEditor As IEditor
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
        ' The doubled braces are escapes in String.Format, so a type GUID g yields
        ' HKEY_CLASSES_ROOT\CLSID\{g}, the key handed to MxCommands.Register.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)
    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)
    End Sub

#End Region
#End Region

    Public Sub New()
        MyBase.New()
        MyBase.m_category = "" 'localizable text
        MyBase.m_caption = "Import to Events " 'localizable text 
        MyBase.m_message = "Import features to HEM Events." 'localizable text
        MyBase.m_toolTip = "Import features to HEM Events." 'localizable text 
        MyBase.m_name = "HEM_Import_To_Events"   'unique id, non-localizable (e.g. "MyCategory_MyCommand")

        Try
            Dim bitmapResourceName As String = "imgHEMImportToEvents.bmp"
            ' The bitmap is read from a resource embedded in this assembly. If the resource is
            ' missing, the exception is only traced, so the command still loads, just without an
            ' image.
            MyBase.m_bitmap = New Bitmap(Me.GetType(), bitmapResourceName)
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)

        ' A Nothing hook leaves both fields unset and m_enabled at its base class default.
        If Not hook Is Nothing Then
            ' Option Strict Off lets the Object hook be assigned to IApplication without a cast. A
            ' hook that does not implement that interface fails here at run time.
            m_application = hook
            'Disable if it is not ArcMap
            If TypeOf hook Is IMxApplication Then
                MyBase.m_enabled = True
                Dim uid As New UIDClass
                uid.Value = "{F8842F20-BB23-11D0-802B-0000F8037368}"

                m_pEditor = m_application.FindExtensionByCLSID(uid)

            Else
                MyBase.m_enabled = False
            End If
        End If
    End Sub

    Public Overrides Sub OnClick()
        Try
            ' A fresh form is created on every click, so several import windows can be open at
            ' once.
            Dim frmIE As New frmImportToEvents
            frmIE.Application = m_application
            ' The clsModelessDialog wrapper turns ArcMap's window handle into an IWin32Window
            ' owner, which keeps the form above ArcMap without blocking it.
            frmIE.Show(New clsModelessDialog(m_application.hWnd))

        Catch eXX As System.Runtime.InteropServices.COMException

            ' COMException is caught before Exception because it derives from it. Swapping the two
            ' Catch blocks would make this one unreachable.
            Call showErrorMessage(True, eXX, "COM Error.")

        Catch eX As Exception

            Call showErrorMessage(True, eX, "HEM Error")
        Finally

        End Try


    End Sub

End Class
