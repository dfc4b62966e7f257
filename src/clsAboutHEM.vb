' Adds a Help command to the HEM category that, when clicked, opens an About form showing the
' running assembly's version. OnCreate must run before OnClick, because it stores the host
' application whose window handle OnClick uses as the form's owner. The command reports itself
' enabled at all times.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
<ComClass(clsAboutHEM.ClassId, clsAboutHEM.InterfaceId, clsAboutHEM.EventsId)> _
Public Class clsAboutHEM
    Inherits BaseCommand

#Region "COM GUIDs"
    Public Const ClassId As String = "15B5222F-D184-4629-AC7C-33421E77D97A"
    Public Const InterfaceId As String = "1849C7E1-8328-4E73-BDBE-E4FDA70C9DCF"
    Public Const EventsId As String = "DBA47D54-9F2A-4E25-8476-B3D29756AB0E"
#End Region

#Region "COM Registration Function(s)"
    <ComRegisterFunction(), ComVisibleAttribute(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
    End Sub
    <ComUnregisterFunction(), ComVisibleAttribute(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
    End Sub

#End Region

    Private m_pApp As ESRI.ArcGIS.Framework.IApplication

    Public Sub New()
        m_category = "HEM"
        m_caption = "Help"
        m_message = "About HEM"
        m_toolTip = "Help for HEM " & (System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Major.ToString & "." & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Minor.ToString & "." & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Build.ToString)
        m_name = "About HEM"

    End Sub

    ''' <summary>
    ''' Returns early on a null hook, which leaves m_pApp unset.
    ''' </summary>
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook Is Nothing Then
            Exit Sub
        End If

        ' The shared Application is set only for an ArcMap hook.
        If TypeOf hook Is ESRI.ArcGIS.ArcMapUI.IMxApplication Then
            Application = CType(hook, ESRI.ArcGIS.Framework.IApplication)
        End If
        ' Kept for either host (ArcMap or ArcCatalog): OnClick owns the form to its window.
        m_pApp = TryCast(hook, ESRI.ArcGIS.Framework.IApplication)
    End Sub

    Public Overrides Sub OnClick()
        Try

            Dim frmAbout As New frmAboutHEM
            ' Builds the same Major.Minor.Build text as the tooltip, computed again on each click.
            frmAbout.lblVersion.Text = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Major.ToString & "." & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Minor.ToString & "." & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Build.ToString
            ' Show with an owner keeps the form modeless but tied to the host window. The wrapper
            ' is given m_pApp.hWnd, so if OnCreate stored nothing this line throws and the catch
            ' below ends the click without a form.
            frmAbout.Show(New clsModelessDialog(m_pApp.hWnd))
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Always returns True, so the command is never disabled.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get

            Try
                Return True
            Catch comExc As System.Runtime.InteropServices.COMException
            Catch exc As Exception
            Finally

            End Try
        End Get
    End Property

End Class
