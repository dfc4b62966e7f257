' Supplies the four entries of the HEM metadata menu as one command class with subtypes. ArcGIS
' calls SetSubType with 1 to 4, the range that GetCount announces, and each overridden property
' then picks its caption, name, tooltip, message, image and enabled state from m_SubType. Subtype
' 1 starts and stops a metadata session and flips the shared MetadataSessionON flag that enables
' subtypes 2 and 3. Subtype 2 opens the session picker form, 3 assigns the session to selected
' features, and 4 displays their metadata. The picker form is kept in the shared m_frmMetaSelSess
' variable, so starting a session and selecting one reuse a single window.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.SystemUI

<ComClass(clsMetadataCmds.ClassId, clsMetadataCmds.InterfaceId, clsMetadataCmds.EventsId), ProgId("DORDEZO.clsMetadataCmds")> _
Public NotInheritable Class clsMetadataCmds
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand
    Implements ESRI.ArcGIS.SystemUI.ICommandSubType

#Region "Class GUIDs"
    Public Const ClassId As String = "cb194dd4-f6d4-4f6e-a904-e647115b7935"
    Public Const InterfaceId As String = "0cfe6f87-9899-493a-a752-2e1db3aa8261"
    Public Const EventsId As String = "ca3969e0-207d-4d95-a356-84284eed8323"
#End Region

#Region "Class Members"
    ''' <summary>
    ''' Set once in OnCreate. The OnClick branches that open the picker form pass it on and use its
    ''' window handle as the owner.
    ''' </summary>
    Private m_pApp As IApplication

    ''' <summary>
    ''' Holds the subtype id given by SetSubType. Values other than 1 to 4 match no Case, so the
    ''' properties then return the base class values unchanged.
    ''' </summary>
    Dim m_SubType As Integer
    ''' <summary>
    ''' Caption text for subtype 1. OnClick swaps it between start and stop wording so the menu
    ''' entry names the next action.
    ''' </summary>
    Dim m_sCapt As String

    ''' <summary>
    ''' Found by ProgID in OnCreate. Enabled for subtype 1 and the OnClick branches for subtypes 1
    ''' to 3 read it, so they depend on OnCreate having run with an ArcMap hook.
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

        m_sCapt = "Start Session"
        ' Default name, used until the Name property overwrites it for a known subtype.
        m_name = "HEM_MetadataCmds"
    End Sub

    Public Overrides ReadOnly Property Category() As String
        Get
            Select Case (m_SubType)
                Case 1
                    m_category = ""
                Case 2
                    m_category = ""
                Case 3
                    m_category = ""
                Case 4
                    m_category = ""
            End Select
            Return MyBase.Category
        End Get
    End Property

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Select Case (m_SubType)
                Case 1
                    ' Subtype 1 is usable only while the editor is editing, both to start and to
                    ' stop a session, because OnClick passes on the editor's edit workspace.
                    If (m_pEditor.EditState = esriEditState.esriStateEditing) Then
                        m_enabled = True
                    Else
                        m_enabled = False
                    End If
                Case 2
                    ' Selecting and assigning follow the shared session flag, so both stay greyed
                    ' out until subtype 1 has turned a session on.
                    m_enabled = MetadataSessionON

                Case 3
                    m_enabled = MetadataSessionON
                Case 4
                    m_enabled = True
            End Select
            Return MyBase.Enabled
        End Get
    End Property

    Public Overrides ReadOnly Property Bitmap() As Integer
        Get

            Select Case (m_SubType)
                Case 1
                    Dim bitmapResourceName As String = "imgHEMMetaSessON.bmp"
                    ' Each read loads a fresh bitmap from the embedded resource named for the
                    ' subtype. Nothing here catches a missing resource.
                    m_bitmap = New Bitmap(Me.GetType(), bitmapResourceName)
                Case 2
                    Dim bitmapResourceName As String = "imgHEMMetaSelSess.bmp"
                    m_bitmap = New Bitmap(Me.GetType(), bitmapResourceName)
                Case 3
                    Dim bitmapResourceName As String = "imgHEMAssignMetadata.bmp"
                    m_bitmap = New Bitmap(Me.GetType(), bitmapResourceName)
                Case 4
                    Dim bitmapResourceName As String = "imgHEMDisplayMetadata.bmp"
                    m_bitmap = New Bitmap(Me.GetType(), bitmapResourceName)

            End Select
            Return MyBase.Bitmap
        End Get
    End Property

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then
            m_pApp = CType(hook, IApplication)

            'Disable if it is not ArcMap
            If TypeOf hook Is IMxApplication Then
                m_enabled = True
                Dim uid As New UIDClass
                ' UID.Value accepts a ProgID as well as a GUID string, so the editor extension is
                ' looked up by name here.
                uid.Value = "esriEditor.Editor"
                m_pEditor = CType(m_pApp.FindExtensionByCLSID(uid), IEditor)
            Else
                m_enabled = False
            End If
        End If
    End Sub

    Public Overrides ReadOnly Property Name() As String
        Get
            Select Case (m_SubType)
                Case 1
                    m_name = "HEM_StartMetadata"
                Case 2
                    m_name = "HEM_SelectMetadata"
                Case 3
                    m_name = "HEM_AssignMetadataToSelected"
                Case 4
                    m_name = "HEM_DisplayMetadata"
            End Select
            Return MyBase.Name
        End Get
    End Property

    Public Overrides ReadOnly Property Tooltip() As String
        Get
            Select Case (m_SubType)

                Case 1
                    m_toolTip = "Turn Metadata Session ON/OFF"
                Case 2
                    m_toolTip = "Select Metadata Session"
                Case 3
                    m_toolTip = "Assign Metadata session to selected HEM event features."
                Case 4
                    m_toolTip = "Display Metadata for selected HEM event features."
            End Select
            Return MyBase.Tooltip
        End Get
    End Property
    Public Overrides ReadOnly Property Message() As String
        Get
            Select Case (m_SubType)
                Case 1
                    m_message = "Turn Metadata Session ON/OFF"
                Case 2
                    m_message = "Select Metadata Session"
                Case 3
                    m_message = "Assign Metadata session to selected HEM event features."
                Case 4
                    m_message = "Display Metadata for selected HEM event features."
            End Select
            Return MyBase.Message
        End Get
    End Property

    Public Overrides ReadOnly Property Checked() As Boolean
        Get
            Return MyBase.Checked
        End Get
    End Property

    Public Overrides ReadOnly Property Caption() As String
        Get
            Select Case (m_SubType)
                Case 1
                    m_caption = m_sCapt
                Case 2
                    m_caption = "Select Session"
                Case 3
                    m_caption = "Assign Metadata to selected"
                Case 4
                    m_caption = "Display Metadata for selected"
            End Select
            Return MyBase.Caption
        End Get
    End Property

    Public Overrides Sub OnClick()
        Dim sBmp As String
        Select Case (m_SubType)
            Case 1
                ' Checked is inverted first and then decides the branch: the first click starts a
                ' session and the next one stops it. Checked returns this flag to the framework.
                m_checked = Not m_checked
                If m_checked = True Then
                    ' While a session runs, the button shows the image for turning it off, and the
                    ' caption likewise names the stop action.
                    sBmp = "imgHEMMetaSessOFF.bmp"
                    m_sCapt = "Stop Session"
                    MetadataSessionON = True
                    ' The wait cursor covers fetching the edit workspace and building the form.
                    ' Both branches reset it before showing or activating the form.
                    Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                    Dim pWk As IWorkspace
                    pWk = m_pEditor.EditWorkspace
                    ' An existing picker form is reused and brought forward rather than opened a
                    ' second time. Either way it is refreshed with the current application and
                    ' workspace.
                    If m_frmMetaSelSess Is Nothing Then
                        m_frmMetaSelSess = New frmMetaSelSess
                        m_frmMetaSelSess.Application = m_pApp
                        m_frmMetaSelSess.EditWorkspace = pWk
                        Cursor.Current = System.Windows.Forms.Cursors.Default
                        m_frmMetaSelSess.Show(New clsModelessDialog(m_pApp.hWnd))
                    Else
                        m_frmMetaSelSess.Application = m_pApp
                        m_frmMetaSelSess.EditWorkspace = pWk
                        Cursor.Current = System.Windows.Forms.Cursors.Default
                        m_frmMetaSelSess.Activate()
                    End If

                Else
                    ' Stopping a session drops the shared table references, the session row and
                    ' both ID lists, and clears the form reference. The next start therefore
                    ' begins from an empty state and creates a new form.
                    Feat2MetaTab = Nothing
                    MetadataTab = Nothing
                    SrcCiteTab = Nothing

                    sBmp = "imgHEMMetaSessON.bmp"
                    m_sCapt = "Start Session"
                    MetadataSessionON = False
                    MetadataSessRow = Nothing
                    CurrentDuuIDList.Clear()
                    CurrentMetaProcIDList.Clear()
                    m_frmMetaSelSess = Nothing
                End If
                ' The image swap comes after both branches so it reflects the new state. sBmp is
                ' set on every path through this Case.
                MyBase.UpdateBitmap(New Bitmap(Me.GetType(), sBmp))
            Case 2
                Dim pWk As IWorkspace
                ' Uses the same show-or-reuse logic as subtype 1, but changes neither the session
                ' flag nor the Checked state.
                pWk = m_pEditor.EditWorkspace
                If m_frmMetaSelSess Is Nothing Then
                    m_frmMetaSelSess = New frmMetaSelSess
                    m_frmMetaSelSess.Application = m_pApp
                    m_frmMetaSelSess.EditWorkspace = pWk
                    Cursor.Current = System.Windows.Forms.Cursors.Default
                    m_frmMetaSelSess.Show(New clsModelessDialog(m_pApp.hWnd))
                Else
                    m_frmMetaSelSess.Application = m_pApp
                    m_frmMetaSelSess.EditWorkspace = pWk
                    Cursor.Current = System.Windows.Forms.Cursors.Default
                    m_frmMetaSelSess.Activate()
                End If
            Case 3
                ' The ID table must be loaded before AssignMetadata draws IDs from it.
                If GetMetadataIDTable(m_pEditor.EditWorkspace) Is Nothing Then Exit Sub
                AssignMetadata(m_pEditor)
            Case 4
                ' Called with no arguments. Enabled keeps subtype 4 available whether or not a
                ' session or an edit is active.
                DisplayMetadata()
        End Select

    End Sub

    ' Required for ArcGIS Sub Command Support
    ' Return the number of sub commands

    Public Function GetCount() As Integer Implements ESRI.ArcGIS.SystemUI.ICommandSubType.GetCount

        ' Required for ArcGIS Sub Command Support
        Return 4
    End Function

    ' *************** ICommandSubType Interface Implementation *****************************
    ' Description: Implementing the ICommandSubType is a must if we are to create user
    ' defined subcommands.  The SetSubType method is used by ArcGIS to set the subtype
    ' selected.

    ' When a subtype is set, the m_SubType member variable holds the subtype id.
    ' (we use it in the Click, Enabled, Caption, Checked, etc. implementations)

    ' Input: SubType as an integer (The subtype id)

    ' Output: NONE

    Public Sub SetSubType(ByVal SubType As Integer) Implements ESRI.ArcGIS.SystemUI.ICommandSubType.SetSubType
        ' Stored without a range check. GetCount's 4 bounds the ids the framework passes, and this
        ' matches the four AddItem calls in the metadata menu.
        m_SubType = SubType
    End Sub


End Class
