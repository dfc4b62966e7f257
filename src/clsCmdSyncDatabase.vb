' Adds an ArcGIS command button that opens the batch event synchronisation form. The command
' registers in both the ArcCatalog (Gx) and ArcMap (Mx) command categories. OnCreate keeps the
' hosting application in m_pApp and in GetHEMApp, and enables the button only when the host is one
' of those two applications. OnClick depends on that stored reference: it passes the application
' to a new frmSyncDatabase and shows the form modelessly, owned by the application's main window.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.Reflection

Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase


''' <summary>
''' The three GUIDs here must stay identical to ClassId, InterfaceId and EventsId below, because COM
''' registration and the category registrar both key on them.
''' </summary>
<ComClass("9a12f55c-209b-4e67-8b1f-cf710c08c524", _
      "00d5505c-d62f-4802-bac0-57b384d7bd2f", _
      "dd810ed6-2aa6-40ce-9fb9-5715dea87fa4"), _
ProgId("DORDEZO.clsCmdSyncDatabase")> _
Public NotInheritable Class clsCmdSyncDatabase
    Inherits BaseCommand

    'guids are auto-generated for product release
    Public Const ClassId As String = "9a12f55c-209b-4e67-8b1f-cf710c08c524"
    Public Const InterfaceId As String = "00d5505c-d62f-4802-bac0-57b384d7bd2f"
    Public Const EventsId As String = "dd810ed6-2aa6-40ce-9fb9-5715dea87fa4"

    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support.
        ArcGISCategoryRegistration(registerType)
    End Sub

    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support.
        ArcGISCategoryUnregistration(registerType)
    End Sub

#Region "ArcGIS Component Category Registrar generated code"
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", _
            registerType.GUID)
        ' Registering in both category sets puts the button in ArcCatalog and in ArcMap, and the
        ' unregister routine must remove it from the same two sets.
        GxCommands.Register(regKey)
        MxCommands.Register(regKey)
    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", _
          registerType.GUID)
        GxCommands.Unregister(regKey)
        MxCommands.Unregister(regKey)
    End Sub
#End Region

    Public Sub New()
        MyBase.m_category = "HEM" 'localizable text
        MyBase.m_caption = "Batch Synchronize Events" 'localizable text
        MyBase.m_message = "Batch Synchronize Events" 'localizable text
        MyBase.m_toolTip = "Batch Synchronize Events" 'localizable text
        MyBase.m_name = "HEM_Sync_Database"                  'unique id, non-localizable (e.g. "MyCategory_MyCommand")

        Try
            ' The image is read from the assembly that holds clsToolEventTableManager, by its full
            ' resource name; if no such resource exists the stream is Nothing, the Bitmap
            ' constructor throws ArgumentException, and the button simply has no image.
            MyBase.m_bitmap = New Bitmap(GetType(clsToolEventTableManager).Assembly.GetManifestResourceStream("DORDEZO.imgHEMSyncEventsDB.bmp"))
        Catch illArg As ArgumentException
            MyBase.m_bitmap = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Set only in OnCreate; OnClick reads it for both the form and the owner window handle.
    ''' </summary>
    Private m_pApp As IApplication

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then
            m_pApp = hook
            GetHEMApp = m_pApp
            ' Both host types enable the command; any other host leaves it disabled.
            If TypeOf hook Is IGxApplication Then
                MyBase.m_enabled = True
            ElseIf TypeOf hook Is IMxApplication Then
                MyBase.m_enabled = True
            Else
                MyBase.m_enabled = False
            End If
        End If
    End Sub

    Public Overrides Sub OnClick()
        Try
            Dim frmSync As New frmSyncDatabase
            frmSync.Application = m_pApp

            ' Show with an owner keeps the form modeless while tying it to the application window
            ' built from m_pApp.hWnd.
            frmSync.Show(New clsModelessDialog(m_pApp.hWnd))

        Catch COMErr As COMException
            ' COMException is caught before Exception because it derives from it; both paths
            ' report through showErrorMessage.
            showErrorMessage(True, COMErr, "COM Error.")
        Catch exc As Exception
            showErrorMessage(True, exc, "HEM Error")
        Finally

        End Try

    End Sub

End Class
