' Registers an ArcCatalog command that opens a modeless frmUpdateToGUID form for updating event
' feature classes. The shared COM register and unregister functions add or remove this class's
' CLSID key in the GxCommands component category, so the command is offered in ArcCatalog only
' after COM registration. OnCreate keeps the hook and enables the command only when that hook is
' an IGxApplication. OnClick builds a new form on each click and hands it the application.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Location
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.EditorExt
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ArcCatalog
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
<ProgId("DORDEZO.clsUpdateToGUID")> _
<ComClass(clsUpdateToGUID.ClassId, clsUpdateToGUID.InterfaceId, clsUpdateToGUID.EventsId)> _
Public NotInheritable Class clsUpdateToGUID
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand


    'Class ID of the command
    Public Const ClassId As String = "c9694f46-33bc-4a20-9990-0a9bc122183c"
    Public Const InterfaceId As String = "dcee4efc-1745-449d-9ffc-98642080cc73"
    Public Const EventsId As String = "765a52a1-866b-4fd2-9f40-61ab3bbd4451"
    Private m_pApp As IApplication

    Private m_sStr As String
    Private m_sHeader As String
    Private m_sSumm As String
    Private m_pCount As Integer
    Private m_pReportColl As Collection
    Private m_pGxApp As IGxApplication


#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Runs when the assembly is registered for COM, with registerType set to this class.
    ''' </summary>
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        'registerType is your class type

        'Call ArcGIS admin category registration
        ArcGISCategoryRegistration(registerType)
    End Sub

    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        'registerType is your class type

        'Call ArcGIS admin category unregistration
        ArcGISCategoryUnregistration(registerType)
    End Sub

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The doubled braces escape to literal braces around the GUID. For example,
        ' c9694f46-33bc-4a20-9990-0a9bc122183c yields
        ' HKEY_CLASSES_ROOT\CLSID\{c9694f46-33bc-4a20-9990-0a9bc122183c}.
        Dim sKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ESRI.ArcGIS.ADF.CATIDs.GxCommands.Register(sKey)
    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        ' Builds exactly the key used at registration, so the category entry added there is the
        ' one removed.
        Dim sKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ESRI.ArcGIS.ADF.CATIDs.GxCommands.Unregister(sKey)
    End Sub
#End Region


    Public Sub New()
        MyBase.New()
        m_category = "HEM"
        m_caption = "Update Event featureclasses to the latest format."
        m_message = "Update Event featureclasses to the latest format."
        m_toolTip = "Update Event featureclasses to the latest format."
        m_name = "HEM_UpdateIDField"

        Try
            Dim sBitmapResource As String = "imgUpdateID.bmp"
            ' This Bitmap overload looks the resource name up within the namespace of the given
            ' type.
            m_bitmap = New System.Drawing.Bitmap(Me.GetType(), sBitmapResource)
        Catch ex As Exception
            ' A missing or unreadable bitmap is only traced, so the command still loads, just
            ' without an image.
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook Is Nothing Then
            Return
        Else
            ' The hook is kept whatever its type, but the command is enabled only when hosted by
            ' ArcCatalog.
            m_pApp = hook
            If TypeOf hook Is IGxApplication Then
                m_enabled = True
            Else
                m_enabled = False
            End If
        End If

    End Sub


    Public Overrides Sub OnClick()
        Try
            ' Each click creates an independent form; earlier forms are neither closed nor
            ' tracked.
            Dim frm As New frmUpdateToGUID
            frm.Application = m_pApp
            ' The modeless form is owned through a wrapper around the application's window handle.
            Call frm.Show(New clsModelessDialog(m_pApp.hWnd))
        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally

        End Try
    End Sub
End Class
