' Adds a HEM-category command whose click runs ClearElements. The constructor loads the button
' image from an embedded bitmap resource, and OnCreate records the host application only when it
' is ArcMap. The command is enabled at all times, and any exception raised by ClearElements is
' caught in OnClick.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.Framework

<ComClass(clsClearElements.ClassId, clsClearElements.InterfaceId, clsClearElements.EventsId)> _
Public Class clsClearElements
    Inherits BaseCommand

#Region "COM GUIDs"
    Public Const ClassId As String = "1AC80F04-BCAA-4065-AEA9-66937A80DBC1"
    Public Const InterfaceId As String = "FA405B53-77F2-4a0d-B25B-6C0F34E7EEA7"
    Public Const EventsId As String = "8708F6FE-62C1-4859-A4F0-44674DC8725E"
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

    Public Sub New()
        m_category = "HEM"
        m_caption = "Clear HEM Elements"
        m_message = "Clears HEM flags and HEM line elements from map."
        m_toolTip = "Clear HEM Elements"
        m_name = "HEM_Clear_Elements"

        Try
            ' GetManifestResourceStream returns Nothing when the resource name does not match, and
            ' the Bitmap stream constructor then throws ArgumentException.
            m_bitmap = New System.Drawing.Bitmap(GetType(clsClearElements).Assembly.GetManifestResourceStream("DORDEZO.imgX.bmp"))

        Catch ex As ArgumentException
            ' The TargetSite test limits the fallback to failures inside that constructor; the
            ' command is then created without an image, and an ArgumentException from elsewhere is
            ' still swallowed.
            If ex.TargetSite.ToString = "Void .ctor(System.IO.Stream)" Then
                m_bitmap = Nothing
            End If
        End Try

    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook Is Nothing Then
            Exit Sub
        End If

        ' Set the hook
        If TypeOf hook Is ESRI.ArcGIS.ArcMapUI.IMxApplication Then
            ' A hook from ArcCatalog or any other host leaves Application unchanged.
            Application = CType(hook, ESRI.ArcGIS.Framework.IApplication)
        End If

    End Sub


    Public Overrides Sub OnClick()
        Try

            Call ClearElements()
        Catch ex As Exception
        End Try
    End Sub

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
