' Provides the HEM Options command for ArcMap. Registration files it under the ArcMap commands
' category, and the constructor sets its texts and name but no image. OnCreate keeps the hook and
' enables the command only in ArcMap. OnClick opens the options form modally.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports System.Windows.Forms
Imports System.Drawing

<ComClass(clsOptionsTab.ClassId, clsOptionsTab.InterfaceId, clsOptionsTab.EventsId), ProgId("DORDEZO.clsOptionsTab")> Public NotInheritable Class clsOptionsTab
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand

#Region "COM GUIDs"
    Public Const ClassId As String = "4fad87fb-0d81-4189-b138-be848133caeb"
    Public Const InterfaceId As String = "8e324ea1-23f8-4c77-8a5d-7bd8cb74f953"
    Public Const EventsId As String = "ddffde22-2983-466e-b709-3c2ae594f9df"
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
        ' Uses the same key pattern as the other commands: the class GUID wrapped in braces under
        ' HKEY_CLASSES_ROOT\CLSID.
        MxCommands.Register(regKey)

    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)
    End Sub

#End Region
#End Region
#Region "Class Members"
    Private m_application As IApplication
#End Region

    Public Sub New()
        MyBase.New()
        MyBase.m_category = "" 'localizable text
        MyBase.m_caption = "Options" 'localizable text 
        MyBase.m_message = "HEM Options" 'localizable text
        MyBase.m_toolTip = "HEM Options" 'localizable text 
        MyBase.m_name = "HEM_Options"   'unique id, non-localizable (e.g. "MyCategory_MyCommand")

        Try
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)

        ' A Nothing hook leaves m_application unset and m_enabled at the base class default.
        If Not hook Is Nothing Then
            ' With Option Strict Off, the Object hook converts to IApplication implicitly. A hook
            ' that does not implement that interface throws here.
            m_application = hook
            'Disable if it is not ArcMap
            If TypeOf hook Is IMxApplication Then
                MyBase.m_enabled = True
            Else
                MyBase.m_enabled = False
            End If
        End If
    End Sub

    Public Overrides Sub OnClick()
        ' ShowDialog blocks until the form closes, and no owner window is passed. Using then
        ' disposes the form, so each click works on a new instance.
        Using frm As New frmOptionsTab
            frm.ShowDialog()
        End Using
    End Sub

End Class
