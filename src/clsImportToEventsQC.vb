' Provides an ArcMap command that opens the import-to-events QA/QC form. COM registration files it
' under the ArcMap commands category, and the constructor sets its texts and embedded image.
' OnCreate keeps the application and enables the command only in ArcMap. OnClick shows a new form
' modeless, owned by the ArcMap window.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.CatalogUI
<ComClass(clsImportToEventsQC.ClassId, clsImportToEventsQC.InterfaceId, clsImportToEventsQC.EventsId), ProgId("DORDEZO.clsImportToEventsQC")> Public NotInheritable Class clsImportToEventsQC
    Inherits BaseCommand
#Region "COM GUIDs"
    Public Const ClassId As String = "3071e0db-fe43-4b34-adad-e598bba6e4ff"
    Public Const InterfaceId As String = "c9193938-a17a-4939-8830-da52864a00ea"
    Public Const EventsId As String = "effd5971-e2ac-439b-8924-a9da526765a0"
#End Region

    ''' <summary>
    ''' Set by OnCreate and read by OnClick, both for the form's Application and for the owner
    ''' window handle. It stays Nothing if OnCreate received a Nothing hook.
    ''' </summary>
    Private m_application As IApplication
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
        MyBase.m_caption = "Import to Events QA/QC" 'localizable text 
        MyBase.m_message = "Import to events QA/QC" 'localizable text
        MyBase.m_toolTip = "Import to events QA/QC" 'localizable text 
        MyBase.m_name = "HEM_Import_QC"   'unique id, non-localizable (e.g. "MyCategory_MyCommand")

        Try
            Dim bitmapResourceName As String = "imgHEMImportToEventsQC.bmp"
            ' A missing bitmap resource is traced rather than rethrown, so the command is still
            ' created, only without an image.
            MyBase.m_bitmap = New Bitmap(Me.GetType(), bitmapResourceName)
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)

        If Not hook Is Nothing Then
            ' CType throws if the hook does not implement IApplication, and it does so before the
            ' ArcMap check below runs.
            m_application = CType(hook, IApplication)
            'Disable if it is not ArcMap
            If TypeOf hook Is IMxApplication Then
                MyBase.m_enabled = True
            Else
                MyBase.m_enabled = False
            End If
        End If
    End Sub

    Public Overrides Sub OnClick()
        Try
            ' Each click builds a new form, so repeated clicks open separate QA/QC windows.
            Dim frmIE As New frmImportToEventsQC
            frmIE.Application = m_application
            frmIE.Show(New clsModelessDialog(m_application.hWnd))
        Catch ex As Exception
            ' Every failure, COM errors included, goes to showErrorMessage under one caption,
            ' whereas the import command gives COM errors their own caption.
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

End Class
