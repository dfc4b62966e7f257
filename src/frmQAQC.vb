Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.SystemUI

''' <summary>
''' The "Batch Synchronize QA/QC" review form, opened modeless by clsCmdSyncQAQC. It lists the
''' events of the map's event layers that Batch Synchronize marked SyncApproved = 0. An event is
''' approved here, or sent back to the sketch tool to be placed again; while this form is open
''' (m_frmSyncQC, SyncQCIsOn) the edit routines mark an edited event approved and report its
''' OIDs through NewOIDs and UpdateDataGrid.
''' </summary>
Public Class frmQAQC
    Inherits System.Windows.Forms.Form

    Private Const c_sMsgTitle As String = "HEM: Batch Synchronize QA/QC"
    ''' <summary>
    ''' Event classes of the map that carry SyncApproved, by browse name.
    ''' </summary>
    Private m_pEvtFCs As New Dictionary(Of String, IFeatureClass)(StringComparer.OrdinalIgnoreCase)

    Private m_pApp As IApplication

    Public Property Application() As IApplication
        Get
            Return m_pApp
        End Get
        Set(ByVal pVal As IApplication)
            m_pApp = pVal
        End Set
    End Property

    Private m_pNewOIDArray As IStringArray = New StrArrayClass

    ''' <summary>
    ''' OIDs that UpdateDataGrid reloads into the grid.
    ''' </summary>
    Public Property NewOIDs() As IStringArray
        Get
            Return m_pNewOIDArray
        End Get
        Set(ByVal pVal As IStringArray)
            m_pNewOIDArray = pVal
        End Set
    End Property

    ''' <summary>
    ''' Called from outside after NewOIDs has been filled: shows the rows of those OIDs. The OIDs are
    ''' those of the event in the selected row after its edit (or the events it was split into),
    ''' in the selected row's class. The selected row is replaced by the ones still unapproved, so
    ''' an event approved by its edit leaves the list.
    ''' </summary>
    Public Sub UpdateDataGrid()
        Dim lSelRow As Integer
        Dim sFCName As String
        Dim pFC As IFeatureClass
        Dim pFeat As IFeature
        Try
            If dgvReview.SelectedRows.Count = 0 Then Exit Sub
            lSelRow = dgvReview.SelectedRows(0).Index
            sFCName = CStr(dgvReview.Rows(lSelRow).Cells(1).Value)
            If Not m_pEvtFCs.ContainsKey(sFCName) Then Exit Sub
            pFC = m_pEvtFCs(sFCName)
            dgvReview.Rows.RemoveAt(lSelRow)
            For i As Integer = NewOIDs.Count - 1 To 0 Step -1
                pFeat = GetFeature(pFC, CLng(NewOIDs.Element(i)))
                If pFeat IsNot Nothing Then
                    If IsUnapproved(pFeat) Then dgvReview.Rows.Insert(lSelRow, GetGridRowArray(pFeat, sFCName))
                End If
            Next
            UpdateApprovedLabel()
        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

    ''' <summary>
    ''' While the form is open the edit tools work in sync QA/QC mode: edited events are marked
    ''' approved and reported back here.
    ''' </summary>
    Private Sub frmQAQC_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            m_frmSyncQC = Me
            SyncQCIsOn = True
            LoadDataGrid()
        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

    ''' <summary>
    ''' The module-level reference and flag are cleared when the form closes, unless a newer QA/QC
    ''' form has taken them over.
    ''' </summary>
    Private Sub frmQAQC_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If m_frmSyncQC Is Me Then
            m_frmSyncQC = Nothing
            SyncQCIsOn = False
        End If
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmdZoomTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdZoomTo.Click
        Dim pFeat As IFeature
        Try
            pFeat = GetSelectedFeature()
            If pFeat Is Nothing Then Exit Sub
            ClearSyncElement()
            ZoomToGeom(pFeat.ShapeCopy)
            OutLineCurrFeat(pFeat.ShapeCopy, "SYNCDB", -1)
        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

    ''' <summary>
    ''' Sets SyncApproved = 1 on the selected event in one edit operation and drops its row. The
    ''' flag is written through the editor, so an edit session is needed.
    ''' </summary>
    Private Sub cmdApprove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApprove.Click
        Dim pEditor As IEditor = Nothing
        Dim pFeat As IFeature
        Try
            pFeat = GetSelectedFeature()
            If pFeat Is Nothing Then Exit Sub
            pEditor = GetEditor()
            If pEditor.EditState <> esriEditState.esriStateEditing Then
                MsgBox("Must be editing to approve synchronized events.", MsgBoxStyle.Information, c_sMsgTitle)
                Exit Sub
            End If
            pEditor.StartOperation()
            pFeat.Value(pFeat.Fields.FindField("SyncApproved")) = 1
            pFeat.Store()
            pEditor.StopOperation("HEM: Set Approved")
            dgvReview.Rows.RemoveAt(dgvReview.SelectedRows(0).Index)
            UpdateApprovedLabel()
        Catch ex As COMException
            If pEditor IsNot Nothing Then pEditor.StopOperation("HEM: Set Approved")
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            If pEditor IsNot Nothing Then pEditor.StopOperation("HEM: Set Approved")
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

    ''' <summary>
    ''' Hands the selected event to the sketch tool with the Update task of its kind, as Edit
    ''' Points does on the Synchronize Events form. The row stays until the edit reports back
    ''' through UpdateDataGrid.
    ''' </summary>
    Private Sub cmdSendBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSendBack.Click
        Dim pFeat As IFeature
        Dim Candidate As clsCandidate
        Dim pSketchTool As ICommandItem
        Try
            pFeat = GetSelectedFeature()
            If pFeat Is Nothing Then Exit Sub
            If GetEditor().EditState <> esriEditState.esriStateEditing Then
                MsgBox("Must be editing to edit synchronized events.", MsgBoxStyle.Information, c_sMsgTitle)
                Exit Sub
            End If

            Candidate = New clsCandidate
            Candidate.Feature = pFeat
            m_CandidateEvtSelect = Candidate

            Select Case pFeat.Shape.GeometryType
                Case esriGeometryType.esriGeometryPoint
                    mUCEditTask.cboEditTask.SelectedItem = "Update Point Event"
                Case esriGeometryType.esriGeometryPolyline
                    mUCEditTask.cboEditTask.SelectedItem = "Update Line Event"
                Case esriGeometryType.esriGeometryPolygon
                    mUCEditTask.cboEditTask.SelectedItem = "Update Area Event"
                    mUCEditTarget.cboEditTarget.SelectedItem = CStr(dgvReview.SelectedRows(0).Cells(1).Value)
                    ' Area events need the ReachCode.
                    Candidate.Route = pFeat.Value(pFeat.Fields.FindField("ReachCode"))
                    UpdateAreaEvent()
                Case Else
                    Exit Sub
            End Select

            SelEventComplete = True

            pSketchTool = m_pApp.Document.CommandBars.Find("HEM_Event_Sketch_Tool_10", False, False)
            m_pApp.CurrentTool = pSketchTool

            ClearSyncElement()

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

    ''' <summary>
    ''' Reads the unapproved events (SyncApproved = 0) of every valid map layer whose class has
    ''' the SyncApproved field.
    ''' </summary>
    Private Sub LoadDataGrid()
        Dim pUID As New UIDClass
        Dim pEnumLyr As IEnumLayer
        Dim pLayer As ILayer
        Dim pFC As IFeatureClass
        Dim sName As String
        Dim pQF As IQueryFilter = New QueryFilter
        Dim pCursor As IFeatureCursor
        Dim pFeat As IFeature

        m_pEvtFCs.Clear()
        dgvReview.Rows.Clear()
        pUID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}"
        pEnumLyr = CType(m_pApp.Document, IMxDocument).FocusMap.Layers(pUID, True)
        pEnumLyr.Reset()
        pLayer = pEnumLyr.Next
        Do Until pLayer Is Nothing
            If pLayer.Valid Then
                pFC = CType(pLayer, IFeatureLayer).FeatureClass
                sName = CType(pFC, IDataset).BrowseName
                If pFC.FindField("SyncApproved") > -1 And Not m_pEvtFCs.ContainsKey(sName) Then
                    m_pEvtFCs.Add(sName, pFC)
                    pQF.WhereClause = "SyncApproved = 0"
                    pCursor = pFC.Search(pQF, False)
                    pFeat = pCursor.NextFeature
                    Do Until pFeat Is Nothing
                        dgvReview.Rows.Add(GetGridRowArray(pFeat, sName))
                        pFeat = pCursor.NextFeature
                    Loop
                End If
            End If
            pLayer = pEnumLyr.Next
        Loop
        UpdateApprovedLabel()
    End Sub

    Private Sub UpdateApprovedLabel()
        Dim lA As Long = 0
        Dim lU As Long = 0
        Dim pQF As IQueryFilter = New QueryFilter
        Try
            For Each pFC As IFeatureClass In m_pEvtFCs.Values
                pQF.WhereClause = "SyncApproved = 1"
                lA = lA + pFC.FeatureCount(pQF)
                pQF.WhereClause = "SyncApproved = 0"
                lU = lU + pFC.FeatureCount(pQF)
            Next
            lblApproved.Text = "Approved: " & CStr(lA) & "   Unapproved: " & CStr(lU)
        Catch ex As Exception
            lblApproved.Text = ""
        End Try
    End Sub

    ''' <summary>
    ''' Grid column order: OID, FeatureClass, Permanent_Identifier, ReachCode.
    ''' </summary>
    Private Function GetGridRowArray(ByVal pFeat As IFeature, ByVal sFCName As String) As Object()
        Dim sPID As String = ""
        Dim sReach As String = ""
        If pFeat.Fields.FindField("Permanent_Identifier") > -1 Then sPID = Convert.ToString(pFeat.Value(pFeat.Fields.FindField("Permanent_Identifier")))
        If pFeat.Fields.FindField("ReachCode") > -1 Then sReach = Convert.ToString(pFeat.Value(pFeat.Fields.FindField("ReachCode")))
        Return New Object() {pFeat.OID, sFCName, sPID, sReach}
    End Function

    Private Function IsUnapproved(ByVal pFeat As IFeature) As Boolean
        Dim v As Object = pFeat.Value(pFeat.Fields.FindField("SyncApproved"))
        If IsDBNull(v) Then Return False
        Return CInt(v) = 0
    End Function

    Private Function GetSelectedFeature() As IFeature
        If dgvReview.SelectedRows.Count = 0 Then
            MsgBox("No event is selected.", MsgBoxStyle.Information, c_sMsgTitle)
            Return Nothing
        End If
        Dim pRow As System.Windows.Forms.DataGridViewRow = dgvReview.SelectedRows(0)
        If Not m_pEvtFCs.ContainsKey(CStr(pRow.Cells(1).Value)) Then Return Nothing
        Return GetFeature(m_pEvtFCs(CStr(pRow.Cells(1).Value)), CLng(pRow.Cells(0).Value))
    End Function

    Private Function GetFeature(ByVal pFC As IFeatureClass, ByVal lOID As Long) As IFeature
        Dim pQF As IQueryFilter = New QueryFilter
        pQF.WhereClause = pFC.OIDFieldName & " = " & CStr(lOID)
        Return pFC.Search(pQF, False).NextFeature
    End Function

    Private Function GetEditor() As IEditor
        Dim pUID As New UIDClass
        pUID.Value = "{F8842F20-BB23-11D0-802B-0000F8037368}"
        Return m_pApp.FindExtensionByCLSID(pUID)
    End Function

End Class
