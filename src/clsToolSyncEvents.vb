' Registers an ArcMap command that opens a modeless event-synchronization form and is enabled only
' during an edit session. OnCreate keeps the ArcMap application, and OnClick hands it to a new
' frmSyncEvents. The form is shown only when its DetectHydroChange returns True. Any earlier form
' held in m_frmEvtSync is closed first, so a second click replaces the window rather than stacking
' another.
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.SystemUI
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.esriSystem
Imports System.Windows.Forms
Imports System.IO

''' <summary>
''' ClassId is the COM identity (ComClass) and must stay unchanged to keep the COM registration
''' valid.
''' </summary>
<ComClass(clsToolSyncEvents.ClassId, clsToolSyncEvents.InterfaceId, clsToolSyncEvents.EventsId)> _
Public Class clsToolSyncEvents
    Inherits BaseCommand

    'Class Constants
    Public Const ClassId As String = "D355B08A-D80E-4A3C-B5AC-4EF4E3A47849"
    Public Const InterfaceId As String = "7DD37985-66E5-4BEF-9F4C-F4F28A96CFCF"
    Public Const EventsId As String = "A0AE58E6-43D8-46C0-BEAE-D5F1EA4D343A"

    'Class member variables
    Private m_pApp As IApplication

    'Base Class sub new
    Public Sub New()

        MyBase.New()
        m_category = "HEM"
        m_caption = "Interactive Synchronize Events"
        m_message = "Interactive Synchronize Events"
        m_toolTip = "Interactive Synchronize Events"
        m_name = "HEM_Interactive_Sync_Events"
        Try
            m_bitmap = New System.Drawing.Bitmap(GetType(clsToolSyncEvents).Assembly.GetManifestResourceStream("DORDEZO.imgHEMSyncEvents.bmp"))
        Catch ex As ArgumentException
            ' A failed Bitmap(Stream) load is reported to the user before the bitmap is cleared;
            ' other ArgumentExceptions are swallowed.
            If ex.TargetSite.ToString = "Void .ctor(System.IO.Stream)" Then
                MsgBox(ex.Message)
                m_bitmap = Nothing
            End If
        End Try
    End Sub

    'Overridden Class Methods
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook Is Nothing Then Return
        ' m_pApp is kept only for ArcMap hooks; OnClick passes it to the form and uses its window
        ' handle as the owner.
        If TypeOf hook Is IMxApplication Then
            m_pApp = hook
        End If
    End Sub

    Public Overrides Sub OnClick()
        Try
            ' Closing the previous form first keeps at most one form from this command open at a
            ' time.
            If m_frmEvtSync IsNot Nothing Then m_frmEvtSync.Close()
            m_frmEvtSync = New frmSyncEvents
            m_frmEvtSync.Application = m_pApp
            ' DetectHydroChange runs before Show; when it returns False the method exits and the
            ' new form is never displayed.
            Dim okToLoad As Boolean = m_frmEvtSync.DetectHydroChange
            If Not okToLoad Then Exit Sub
            ' The owner argument wraps ArcMap's window handle, so the modeless form is owned by
            ' the application window.
            Call m_frmEvtSync.Show(New clsModelessDialog(m_pApp.hWnd))
        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally

        End Try
    End Sub
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            'retrieve reference to Editor via the FindExtension
            'interface
            Try
                Dim pEditor As IEditor
                Dim pid As New UIDClass
                pid.Value = "{F8842F20-BB23-11D0-802B-0000F8037368}"
                pEditor = Application.FindExtensionByCLSID(pid)
                ' The command is disabled outside an edit session. If the lookup or the cast to
                ' IEditor throws, the empty handlers let the getter end without a Return, which
                ' gives False.
                If pEditor.EditState = ESRI.ArcGIS.Editor.esriEditState.esriStateNotEditing Then
                    Return False
                Else
                    Return True
                End If
            Catch ex As COMException
            Catch ex As Exception
            Finally
            End Try
        End Get
    End Property
End Class
