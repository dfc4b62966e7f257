' An ArcMap toolbar control for the edit-task combo box, which is usable only during an edit
' session. OnCreate saves the ArcMap application to mdlShared.Application. Enabled reads the
' editor's state through that application and enables or disables the combo box in mUCEditTask to
' match. GetEditTaskHandle supplies the window handle, and OnFocus gives the completion notifier
' to the user control.
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework

<ComClass(clsCmdEditTask.ClassId, clsCmdEditTask.InterfaceId, clsCmdEditTask.EventsId)> _
Public Class clsCmdEditTask
    Inherits BaseCommand
    Implements ESRI.ArcGIS.SystemUI.IToolControl

#Region "Class Constants"
    Public Const ClassId As String = "8204F3FD-09A8-4BB9-80BB-FF312D8711A0"
    Public Const InterfaceId As String = "F0E08BA3-C1C9-4562-8AB3-9354DC032129"
    Public Const EventsId As String = "0AB8A668-6B9D-4188-A69B-8B123EEA6AAB"
#End Region


    ''' <summary>
    ''' Replaced on each Enabled query by the editor found through the shared application.
    ''' </summary>
    Private m_pEditor As IEditor

    Public Sub New()
        MyBase.New()
        m_category = "HEM"
        m_caption = "Edit Task"
        m_message = "Edit Task"
        m_toolTip = "Edit Task"
        m_name = "Edit_Task"
    End Sub

    Public Overrides Sub OnClick()
        'if sub in not needed then set the 
        ' default of OnClick to ReadOnly and ignore this method
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then
            If TypeOf hook Is IMxApplication Then
                ' Only an ArcMap hook sets the shared application, and Enabled needs it to be set
                ' before it is queried.
                mdlShared.Application = CType(hook, IApplication)
            End If
        End If
    End Sub

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Dim pID As UID = New UIDClass
            pID.Value = "{F8842F20-BB23-11D0-802B-0000F8037368}"
            ' The CLSID selects an extension that is cast to IEditor so that its edit state can be
            ' checked.
            m_pEditor = CType(mdlShared.Application.FindExtensionByCLSID(pID), IEditor)

            ' Because Enabled is queried again and again, the combo box's enabled state is updated
            ' here every time editing starts or stops.
            If m_pEditor.EditState = esriEditState.esriStateNotEditing Then
                mUCEditTask.cboEditTask.Enabled = False
                Return False
            Else
                mUCEditTask.cboEditTask.Enabled = True
                Return True
            End If
        End Get
    End Property

    ' Returns the Delegate handle of the User Control.
    Public ReadOnly Property hWnd() As Integer Implements ESRI.ArcGIS.SystemUI.IToolControl.hWnd
        Get
            Return GetEditTaskHandle()
        End Get
    End Property

    ''' <summary>
    ''' The control accepts being dropped onto every command bar type.
    ''' </summary>
    Public Function OnDrop(ByVal barType As ESRI.ArcGIS.SystemUI.esriCmdBarType) As Boolean Implements ESRI.ArcGIS.SystemUI.IToolControl.OnDrop
        Return True
    End Function

    Public Sub OnFocus(ByVal complete As ESRI.ArcGIS.SystemUI.ICompletionNotify) Implements ESRI.ArcGIS.SystemUI.IToolControl.OnFocus
        ' The notifier is stored in the user control, which uses it to tell the framework when
        ' editing in the combo box is finished.
        mUCEditTask.CompletionNotify = complete
    End Sub

End Class
