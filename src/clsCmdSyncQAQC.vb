Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Runtime.InteropServices
Imports System.Drawing

Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports System.Windows.Forms

''' <summary>
''' Toolbar command that opens the QA/QC dialog used with batch synchronization. It is available in
''' ArcMap only.
''' </summary>
<ComClass("6bc44cf7-4b41-481d-a946-1d0d327c4719", _
      "0eff0807-f1c0-4e53-bb43-eea73d5b37bc", _
      "5796a502-869f-4948-83b5-ad6dbce5044a"), _
ProgId("DORDEZO.clsCmdSyncQAQC")> _
Public NotInheritable Class clsCmdSyncQAQC
    Inherits BaseCommand

    'guids are auto-generated for product release
    Public Const ClassId As String = "6bc44cf7-4b41-481d-a946-1d0d327c4719"
    Public Const InterfaceId As String = "0eff0807-f1c0-4e53-bb43-eea73d5b37bc"
    Public Const EventsId As String = "5796a502-869f-4948-83b5-ad6dbce5044a"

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
        ' Only the Mx category is registered, so ArcCatalog never lists this command. Unregister
        ' mirrors this.
        MxCommands.Register(regKey)
    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", _
          registerType.GUID)
        MxCommands.Unregister(regKey)
    End Sub
#End Region

    Public Sub New()
        MyBase.m_category = "HEM" 'localizable text
        MyBase.m_caption = "Batch Synchronize QA/QC"  'localizable text
        MyBase.m_message = "QA/QC Routine for batch synchronize" 'localizable text
        MyBase.m_toolTip = "Batch Synchronize QA/QC" 'localizable text
        MyBase.m_name = "HEM_SYNCQAQC"   'unique id, non-localizable (e.g. "MyCategory_MyCommand")
        Try
            Dim s As String = "imgHEMSyncEventsQAQC.bmp"

            ' Bitmap(Type, String) looks for the resource in the type's namespace, so the file
            ' must be embedded under DORDEZO. A missing image is only traced, and the button shows
            ' no image.
            MyBase.m_bitmap = New Bitmap(Me.GetType, s)

        Catch ex As Exception
            Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    Private m_pApp As IApplication

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then
            m_pApp = hook


            ' Unlike the sync command, an ArcCatalog hook leaves this command disabled.
            If TypeOf hook Is IMxApplication Then
                MyBase.m_enabled = True
            Else
                MyBase.m_enabled = False
            End If
        End If
    End Sub


    Public Overrides Sub OnClick()
        Try

            Dim frmQAQC As New frmQAQC
            frmQAQC.Application = m_pApp

            ' Modeless: OnClick returns while the form stays open, owned by the application
            ' window.
            frmQAQC.Show(New clsModelessDialog(m_pApp.hWnd))

        Catch COMErr As COMException
            showErrorMessage(True, COMErr, "COM Error.")
        Catch exc As Exception
            showErrorMessage(True, exc, "HEM Error")
        Finally

        End Try
    End Sub

End Class
