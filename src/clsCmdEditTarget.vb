' An ArcMap toolbar control that hosts the edit-target combo box and keeps it usable only while an
' edit session is open. OnCreate stores the application in mdlShared.Application, which Enabled
' then uses to find the editor on each query. The framework gets the control's window through hWnd
' from GetEditTargetHandle, and OnFocus passes the completion notifier on to the mUCEditTarget
' user control.
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework

<ComClass(clsCmdEditTarget.ClassId, clsCmdEditTarget.InterfaceId, clsCmdEditTarget.EventsId)> _
Public Class clsCmdEditTarget
    Inherits BaseCommand
    Implements ESRI.ArcGIS.SystemUI.IToolControl

    ''' <summary>
    ''' Looked up again on every Enabled query, so it always holds the editor found at the most
    ''' recent check.
    ''' </summary>
    Private m_pEditor As IEditor

#Region "Class Constants"
    Public Const ClassId As String = "674EFC4E-4E11-4E9F-AC1A-4E5D337D2F23"
    Public Const InterfaceId As String = "16018AA1-A86B-4491-AD3A-207B49CF0899"
    Public Const EventsId As String = "E031AA8C-FD2B-4B94-87E5-37E2CB8F397B"
#End Region

    Public Sub New()
        MyBase.New()
        m_category = "HEM"
        m_caption = "Edit Target"
        m_message = "Edit Target"
        m_toolTip = "Edit Target"
        m_name = "Edit_Target"
    End Sub

    Public Overrides Sub OnClick()
        'if sub in not needed then set the 
        ' default of OnClick to ReadOnly and ignore this method
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then
            If TypeOf hook Is IMxApplication Then
                ' The shared application is set only for an ArcMap hook; Enabled depends on it
                ' already being set.
                mdlShared.Application = CType(hook, IApplication)
            End If
        End If
    End Sub

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Dim pID As UID = New UIDClass
            ' The extension found under this CLSID is cast to IEditor so that its edit state can
            ' be read.
            pID.Value = "{F8842F20-BB23-11D0-802B-0000F8037368}"
            m_pEditor = CType(mdlShared.Application.FindExtensionByCLSID(pID), IEditor)

            ' Enabled is polled by the framework, so the combo box is enabled or disabled here to
            ' follow each start and stop of editing.
            If m_pEditor.EditState = esriEditState.esriStateNotEditing Then
                mUCEditTarget.cboEditTarget.Enabled = False
                Return False
            Else
                mUCEditTarget.cboEditTarget.Enabled = True
                Return True
            End If
        End Get
    End Property

    ' Returns the Delegate handle of the User Control.
    Public ReadOnly Property hWnd() As Integer Implements ESRI.ArcGIS.SystemUI.IToolControl.hWnd
        Get
            Return GetEditTargetHandle()
        End Get
    End Property

    ''' <summary>
    ''' Returning True lets the control be dropped on any kind of command bar.
    ''' </summary>
    Public Function OnDrop(ByVal barType As ESRI.ArcGIS.SystemUI.esriCmdBarType) As Boolean Implements ESRI.ArcGIS.SystemUI.IToolControl.OnDrop
        Return True
    End Function

    Public Sub OnFocus(ByVal complete As ESRI.ArcGIS.SystemUI.ICompletionNotify) Implements ESRI.ArcGIS.SystemUI.IToolControl.OnFocus
        ' The user control keeps the notifier so that it can report to the framework when the user
        ' finishes with the combo box.
        mUCEditTarget.CompletionNotify = complete
    End Sub

End Class
