Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI

''' <summary>
''' The edit-task combo that the toolbar embeds through clsCmdEditTask (IToolControl.hWnd).
''' LoadEditTasks fills it; every tool reads the chosen task from cboEditTask.
''' </summary>
Public Class ucEditTask

    Private m_pCompletionNotify As ICompletionNotify

    ''' <summary>
    ''' Handed over by the toolbar in IToolControl.OnFocus, to tell it when the user is done.
    ''' </summary>
    Public Property CompletionNotify() As ICompletionNotify
        Get
            Return m_pCompletionNotify
        End Get
        Set(ByVal value As ICompletionNotify)
            m_pCompletionNotify = value
        End Set
    End Property

    ''' <summary>
    ''' The kind of target layer a task writes to, as LoadEditTargets takes it: point tasks list
    ''' point layers, line tasks (and the line event a measurement may become) line layers, area
    ''' tasks polygon layers, Split and Merge line or area layers; any other task (Copy, Delete,
    ''' Go X Distance) lists every event layer.
    ''' </summary>
    Public Shared Function TargetTypeOfTask(ByVal sTask As String) As String
        Select Case UCase(sTask)
            Case "CREATE POINT EVENT", "UPDATE POINT EVENT"
                Return "POINT"
            Case "CREATE LINE EVENT", "UPDATE LINE EVENT", "CREATE MULTIPLE EVENTS UPSTREAM", _
                 "CREATE MULTIPLE EVENTS DOWNSTREAM", "MEASURE LINEAR DISTANCE"
                Return "LINE"
            Case "CREATE AREA EVENT - ENTIRE WATERBODY", "CREATE AREA EVENT - PARTIAL WATERBODY", "UPDATE AREA EVENT"
                Return "AREA"
            Case "SPLIT EVENT", "MERGE EVENTS"
                Return "LINE/AREA"
            Case Else
                Return "ALL"
        End Select
    End Function

    ''' <summary>
    ''' A new task starts with its event not yet chosen: the sketch tool's Enabled waits until a
    ''' selection for this task sets SelEventComplete again. m_CandidateEvtSelect is left alone,
    ''' since the sync form sets it before it switches the task. The target list is reloaded with
    ''' the layers the task writes to.
    ''' </summary>
    Private Sub cboEditTask_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboEditTask.SelectedIndexChanged
        Try
            If cboEditTask.SelectedIndex < 0 Then Exit Sub
            SelEventComplete = False

            ' The target combo exists once the toolbar has built its control.
            If Not mUCEditTarget Is Nothing Then
                LoadEditTargets(TargetTypeOfTask(CStr(cboEditTask.SelectedItem)))
            End If
            ' The choice is made: the host takes the focus back.
            If Not m_pCompletionNotify Is Nothing Then m_pCompletionNotify.SetComplete()
        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

End Class
