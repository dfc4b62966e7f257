' Acts as an ArcMap toggle button for the SourceFeatureID behaviour, driven by the shared flags
' CalcSrcFeatID and SrcFeatIdIsSet. The constructor clears CalcSrcFeatID; OnClick either turns
' both flags off or opens frmGetSrcFeatIDTab, which may turn the behaviour on, and m_bChecked
' copies CalcSrcFeatID after each click so that Checked can show the button state. Registration
' adds the class to ArcMap's command category under its CLSID key, and Enabled allows clicks only
' during an edit session.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.ArcMapUI
Imports System.Windows.Forms

''' <summary>
''' The ProgId and the ClassId, which ComClass makes the CLSID, must agree.
''' </summary>
<ComClass(clsCmdSetSrcFeatID.ClassId, clsCmdSetSrcFeatID.InterfaceId, clsCmdSetSrcFeatID.EventsId)> _
<ProgId("DORDEZO.clsCmdSetSrcFeatID")> _
Public NotInheritable Class clsCmdSetSrcFeatID
    Inherits BaseCommand
#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Runs during COM registration of the assembly; ComVisible(False) keeps this helper itself out
    ''' of the COM interface.
    ''' </summary>
    <ComRegisterFunction()> _
    <ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)
    End Sub

    <ComUnregisterFunction()> _
    <ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)
    End Sub

#Region "ArcGIS Component Category Registrar generated code"
    ''' <summary>
    ''' Required method for ArcGIS Component Category registration -
    ''' Do not modify the contents of this method with the code editor.
    ''' </summary>
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The doubled braces are escapes, so a GUID g yields the key HKEY_CLASSES_ROOT\CLSID\{g},
        ' under which MxCommands records the category.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)
    End Sub

    ''' <summary>
    ''' Required method for ArcGIS Component Category unregistration -
    ''' Do not modify the contents of this method with the code editor.
    ''' </summary>
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        ' Builds the same key as registration, so the category entry is removed from the same
        ' CLSID.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)
    End Sub
#End Region
#End Region


    Private m_pEditor As IEditor
    ''' <summary>
    ''' Only OnClick updates this, so Checked shows the state as of the last click rather than a
    ''' live read of CalcSrcFeatID.
    ''' </summary>
    Private m_bChecked As Boolean
    Public Const ClassId As String = "9ff4ef1a-17f4-41bc-b5fb-a4b1aeff92c0"
    Public Const InterfaceId As String = "4bf82fa8-3376-419a-af47-8b3610fc46d7"
    Public Const EventsId As String = "77aaec87-4d95-495a-97e0-593b854e8ff1"


    ''' <summary>
    ''' Holds the hook given to OnCreate; Enabled reads Application instead.
    ''' </summary>
    Private m_application As ESRI.ArcGIS.Framework.IApplication

    Public Sub New()
        MyBase.New()
        m_category = ""
        m_caption = "Toggle SourceFeatureID"
        m_message = "Toggle SourceFeatureID"
        m_toolTip = "SourceFeatureID"
        m_name = "SetSrcFeatID"
        ' Each new command instance starts with the SourceFeatureID behaviour switched off.
        CalcSrcFeatID = False
        Try
            'enable  Bitmap
            Dim s As System.IO.Stream
            ' The image resource is looked up by its full embedded name in the assembly that holds
            ' clsClearElements.
            s = GetType(clsClearElements).Assembly.GetManifestResourceStream("DORDEZO.imgsrcfeatid.bmp")
            m_bitmap = New Bitmap(s)
        Catch e As ArgumentException
            ' Only the failure raised by Bitmap's stream constructor clears the image; the command
            ' still loads, just without a bitmap.
            If e.TargetSite.ToString = "Void .ctor(System.IO.Stream)" Then

                m_bitmap = Nothing
            End If

        End Try
    End Sub
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then

            m_application = hook

            'Disable if it is not ArcMap
            If TypeOf hook Is IMxApplication Then
                MyBase.m_enabled = True
                ' Enabled reads the shared Application, which ArcMap commands set.
                Application = CType(hook, IApplication)
            Else
                MyBase.m_enabled = False
            End If
        End If
    End Sub
    Public Overrides ReadOnly Property Checked() As Boolean
        Get
            Return m_bChecked
        End Get
    End Property
    Public Overrides Sub OnClick()
        Try
            ' When the behaviour is on, one click turns both flags off. When it is off, the dialog
            ' opens only if SrcFeatIdIsSet is False, so with CalcSrcFeatID False but
            ' SrcFeatIdIsSet True a click does nothing.
            If CalcSrcFeatID Then
                CalcSrcFeatID = False
                SrcFeatIdIsSet = False
                m_bChecked = CalcSrcFeatID
                MsgBox("Turning off SourceFeatureID interface.")
            Else
                If Not SrcFeatIdIsSet Then
                    Using frmGetSrcFeatID As New frmGetSrcFeatIDTab

                        ' ShowDialog blocks until the form closes, so m_bChecked picks up whatever
                        ' CalcSrcFeatID the form left behind, and Using disposes the form
                        ' afterwards.
                        frmGetSrcFeatID.ShowDialog()
                        m_bChecked = CalcSrcFeatID
                    End Using
                End If
            End If


        Catch eCom As System.Runtime.InteropServices.COMException
            showErrorMessage(True, eCom, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally

        End Try
    End Sub

    Public Overrides ReadOnly Property [Enabled]() As Boolean
        Get
            ' Any exception, for example Application still being Nothing after a non-ArcMap hook,
            ' falls through the empty handlers and returns False.
            Try

                Dim pEditorUID As ESRI.ArcGIS.esriSystem.UID
                pEditorUID = New ESRI.ArcGIS.esriSystem.UID
                pEditorUID.Value = "{F8842F20-BB23-11D0-802B-0000F8037368}"
                m_pEditor = Application.FindExtensionByCLSID(pEditorUID)
                If m_pEditor.EditState = esriEditState.esriStateNotEditing Then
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
