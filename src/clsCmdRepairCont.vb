Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.EditorExt
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.GeoDatabaseUI

''' <summary>
''' ComClass makes the ClassId below the class's CLSID, by which ArcMap locates this
''' command.
''' </summary>
<ComClass(clsCmdRepairCont.ClassId, clsCmdRepairCont.InterfaceId, clsCmdRepairCont.EventsId), _
ProgId("DORDEZO.clsCmdRepairCont")> _
Public NotInheritable Class clsCmdRepairCont
    Inherits BaseCommand
#Region "COM Registration Function(s)"
    <ComRegisterFunction(), ComVisibleAttribute(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)

        'Add any COM registration code after the ArcGISCategoryRegistration() call
    End Sub

    <ComUnregisterFunction(), ComVisibleAttribute(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)

        'Add any COM unregistration code after the ArcGISCategoryUnregistration() call

    End Sub

#Region "ArcGIS Component Category Registrar generated code"
    ''' <summary>
    ''' Required method for ArcGIS Component Category registration -
    ''' Do not modify the contents of this method with the code editor.
    ''' </summary>
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The doubled braces are literal braces in String.Format, so the key reads
        ' HKEY_CLASSES_ROOT\CLSID\{1ff9c7b8-0560-4709-9238-d0f450918d5a}.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ' Registers the class in the ArcMap commands component category, so it can be added from
        ' the Customize dialog.
        MxCommands.Register(regKey)

    End Sub
    ''' <summary>
    ''' Required method for ArcGIS Component Category unregistration -
    ''' Do not modify the contents of this method with the code editor.
    ''' </summary>
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)

    End Sub

#End Region
#End Region

    ''' <summary>
    ''' The class's CLSID, through ComClass.
    ''' </summary>
    Public Const ClassId As String = "1ff9c7b8-0560-4709-9238-d0f450918d5a"
    Public Const InterfaceId As String = "adeb11a7-137a-457a-b9bb-087190f28b8d"
    Public Const EventsId As String = "2098f8b8-2908-4262-8011-c3e3718bac2f"


    Private m_pApp As ESRI.ArcGIS.Framework.IApplication

    Public Sub New()
        MyBase.New()
        m_category = ""  'localizable text
        m_caption = "Repair Continuous Events"  'localizable text
        m_message = "Repair Continuous Events"  'localizable text
        m_toolTip = "Repair Continuous Events"  'localizable text
        m_name = "Repair_Continuous_Events"
        Try
            'enable  Bitmap
            Dim bitmapResourceName As String = "imgRepairCont.bmp"
            ' The image is read from an embedded resource. If that fails, the error is only
            ' traced, the command has no image and construction still succeeds.
            m_bitmap = New Bitmap(Me.GetType(), bitmapResourceName)

        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try

    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then

            m_pApp = hook

            'Disable if it is not ArcMap
            If TypeOf (hook) Is IMxApplication Then
                MyBase.m_enabled = True
            Else
                MyBase.m_enabled = False
            End If
        End If
    End Sub

    Public Overrides Sub OnClick()
        Try
            ' Only one repair form is kept. An open one is closed before the new form replaces it
            ' in m_frmRepairCont.
            If Not m_frmRepairCont Is Nothing Then
                m_frmRepairCont.Close()
            End If
            Dim mfrmRepairCont As New frmRepairCont
            mfrmRepairCont.Application = m_pApp
            m_frmRepairCont = mfrmRepairCont
            ' Shown modeless so ArcMap stays usable while the form is open; its owner is built
            ' from the application window handle.
            mfrmRepairCont.Show(New clsModelessDialog(m_pApp.hWnd))
        Catch eCom As System.Runtime.InteropServices.COMException
            showErrorMessage(True, eCom, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally

        End Try
    End Sub

    Public Overrides ReadOnly Property [Enabled]() As Boolean
        Get
            Try
                Dim pEditorUID As ESRI.ArcGIS.esriSystem.UID
                pEditorUID = New ESRI.ArcGIS.esriSystem.UIDClass
                pEditorUID.Value = "{F8842F20-BB23-11D0-802B-0000F8037368}"
                Dim pEditor As IEditor
                ' The CLSID lookup must return an extension that implements IEditor, or the
                ' assignment throws.
                pEditor = m_pApp.FindExtensionByCLSID(pEditorUID)

                ' Enabled only while an edit session is open. If the lookup or cast throws, the
                ' empty Catch leaves the Get without a Return, so the property yields False and
                ' the command stays disabled.
                If pEditor.EditState = esriEditState.esriStateNotEditing Then
                    Return False
                Else
                    Return True
                End If
            Catch COMex As COMException

            Catch ex As Exception

            Finally

            End Try
        End Get
    End Property
End Class
