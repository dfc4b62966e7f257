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
    ''' A new task starts without a chosen event: the tools that need one (Enabled of the sketch
    ''' tool, the area and split routines) wait for the selection tool to set SelEventComplete and
    ''' m_CandidateEvtSelect again. The target list is reloaded with the layers the task writes to.
    ''' </summary>
    Private Sub cboEditTask_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboEditTask.SelectedIndexChanged
        Try
            If cboEditTask.SelectedIndex < 0 Then Exit Sub
            SelEventComplete = False
            m_CandidateEvtSelect = Nothing

            ' The target combo exists once the toolbar has built its control.
            If Not mUCEditTarget Is Nothing Then
                LoadEditTargets(TargetTypeOfTask(CStr(cboEditTask.SelectedItem)))
            End If
        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

End Class
