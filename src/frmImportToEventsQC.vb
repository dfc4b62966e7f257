' Runs a three-tab wizard that checks imported events held in a chosen QC feature class and then
' copies the approved ones into the target event feature class picked on the HEM toolbar. On the
' first tab the user picks the QC class, which sets the threshold boxes and the multi-route flag.
' Next starts or reuses an edit session, and CalcApproved then marks each feature approved or
' unapproved in its HEMImpApproved field. On the review tab dgvReview lists the features and lets
' the user toggle approval, zoom to or flash each one, with m_bMoveRow stopping zooms while the
' grid is being filled. Apply needs a separate edit session on another workspace; it copies each
' approved feature through ApplyImports, UpdateImportAtts and, for multi-route data,
' ApplyMultiTabImports, and it gathers a text report through UpdateReport. Tabs change only
' through the buttons, because the Selecting handler lets a change through only when
' m_bNextClicked is set.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Display
Imports System.Windows.Forms.DataGridView
Imports System.Math
Imports ESRI.ArcGIS.SystemUI
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports ESRI.ArcGIS.Framework
''' <summary>
''' The module-level m_frmImportQC and ImportQCIsOn are set to this form and True when the user
''' enters the review step. They are cleared on cancel, on close, on a failed edit start and when
''' leaving review for the apply step.
''' </summary>
Public Class frmImportToEventsQC
    Private Const c_sMsgTitle As String = "HEM: Import QA/QC"
    ''' <summary>
    ''' Set only in cmdQCDB_Click, and only for a polyline QC class that IsMultiEvent accepts. It
    ''' chooses between FReachCode/TReachCode and ReachCode in ApplyImports and decides whether
    ''' multi-table rows are copied.
    ''' </summary>
    Private m_bMulti As Boolean = False
    ''' <summary>
    ''' Multi table of the target class, looked up in cmdApply_Click only when both classes are
    ''' multi-route; ApplyMultiTabImports creates rows in it.
    ''' </summary>
    Private m_pTargetMTab As ITable
    Private m_pApp As IApplication
    ''' <summary>
    ''' Editor extension found in Load. Edit-state checks in steps one and two and the edit
    ''' operations in CalcApproved and CalcApprovedByOID use it, while cmdApply_Click looks up its
    ''' own editor reference.
    ''' </summary>
    Private m_pEditor As IEditor3
    ''' <summary>
    ''' The QC workspace and m_pEvtFC below are set together from the picked dataset and cleared
    ''' together when the pick is cancelled or is not a dataset.
    ''' </summary>
    Private m_pQCWS As IWorkspace
    Private m_pEvtFC As IFeatureClass
    ''' <summary>
    ''' QC-side multi table read by ApplyMultiTabImports; cmdApply_Click sets it only when both
    ''' classes are multi-route.
    ''' </summary>
    Private m_pMTab As ITable
    ''' <summary>
    ''' One-shot pass for tabctrlImportQC_Selecting. Buttons set it just before SelectTab, and the
    ''' handler resets it after every selection attempt.
    ''' </summary>
    Private m_bNextClicked As Boolean = False
    ''' <summary>
    ''' When True, a change of grid selection zooms to the row's feature. It is held False while
    ''' rows are added or inserted so that filling the grid does not zoom the map.
    ''' </summary>
    Private m_bMoveRow As Boolean = False
    Private m_sRpt As String = ""
    ''' <summary>
    ''' Report text built by UpdateReport during one apply run. It is cleared at the start of each
    ''' run and shown in frmTextReport at the end.
    ''' </summary>
    Private m_sReport As String = ""
    ''' <summary>
    ''' Target field chosen in frmLinkField during apply. While it is empty or blank,
    ''' UpdateImportAtts copies no link value.
    ''' </summary>
    Private m_sTargetLinkFName As String = ""
    ''' <summary>
    ''' OIDs of QC features that UpdateDataGrid puts in place of the selected grid row; each element
    ''' is read as a Long.
    ''' </summary>
    Private m_pNewOIDArray As IStringArray = New StrArrayClass

    ''' <summary>
    ''' Must be set before the form loads, since Load reads it to find the editor extension, and
    ''' cmdAddDataToMap_Click uses it for the map document.
    ''' </summary>
    Public Property Application() As IApplication
        Get
            Return m_pApp
        End Get
        Set(ByVal pVal As IApplication)
            m_pApp = pVal
        End Set
    End Property

    ''' <summary>
    ''' Filled from outside the form with QC feature OIDs before UpdateDataGrid is called.
    ''' </summary>
    Public Property NewOIDs() As IStringArray
        Get
            Return m_pNewOIDArray
        End Get
        Set(ByVal pVal As IStringArray)
            m_pNewOIDArray = pVal
        End Set
    End Property

#Region "QC Input Controls"
    ''' <summary>
    ''' Adds a new feature layer for the QC class to the focus map under the dataset's browse name.
    ''' Next's own message points users here when an edit session cannot be started on the QC
    ''' workspace.
    ''' </summary>
    Private Sub cmdAddDataToMap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddDataToMap.Click
        Try
            If m_pEvtFC Is Nothing Then
                MsgBox("Input QC featureclass is not set.", MsgBoxStyle.Information, c_sMsgTitle)
                Exit Sub
            End If
            Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
            Dim pMap As ESRI.ArcGIS.Carto.IMap
            pMxDoc = m_pApp.Document
            pMap = pMxDoc.FocusMap
            Dim pDS As IDataset = m_pEvtFC
            Dim pFLayer As IFeatureLayer = New FeatureLayer

            pFLayer.FeatureClass = m_pEvtFC
            pFLayer.Name = pDS.BrowseName
            pMap.AddLayer(pFLayer)
            ' Refreshes the table of contents so the new layer appears without further action.
            pMxDoc.UpdateContents()
            pDS = Nothing
            pFLayer = Nothing
            pMap = Nothing
            pMxDoc = Nothing
            Exit Sub
        Catch ex As System.Runtime.InteropServices.COMException
            Call showErrorMessage(True, ex, "COM Error.")
            Exit Sub
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Shared by the four threshold boxes. Digits pass straight through; '.', Enter and Backspace
    ''' reach empty branches and are accepted unchanged. Tab is swallowed and resent as a Tab
    ''' keystroke to move focus, and any other key, such as '-', is refused with a message, so
    ''' negative thresholds cannot be typed.
    ''' </summary>
    Private Sub txtDistance_KeyPress(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.KeyPressEventArgs) _
        Handles txtARea.KeyPress, txtCAC.KeyPress, txtDistance.KeyPress, _
        txtLength.KeyPress

        Try
            ' A single character is numeric only when it is a digit, so this branch accepts
            ' exactly 0 to 9.
            If IsNumeric(e.KeyChar) Then
                Exit Sub
            ElseIf e.KeyChar = "."c Then
            ElseIf e.KeyChar = ControlChars.Cr Then
            ElseIf e.KeyChar = ControlChars.Tab Then
                e.Handled = True
                System.Windows.Forms.SendKeys.SendWait("{Tab}")
            ElseIf e.KeyChar = ControlChars.Back Then
            Else
                MsgBox("Input must be a number.", MsgBoxStyle.Information, c_sMsgTitle)
                e.Handled = True
            End If
        Catch ex As System.Runtime.InteropServices.COMException
            Call showErrorMessage(True, ex, "COM Error.")
            Exit Sub
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Opens a catalog dialog limited to feature classes, with a single selection. A cancelled
    ''' dialog or a non-dataset pick clears the QC class and workspace. A valid pick stores both,
    ''' sets m_bMulti and enables only the threshold boxes that CalcApproved's filter uses for that
    ''' geometry type.
    ''' </summary>
    Private Sub cmdQCDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdQCDB.Click
        Try
            Dim pEnumGxObj As IEnumGxObject
            Dim pGxObjFilter As IGxObjectFilter = New GxFilterFeatureClasses
            Dim pGxDlg As IGxDialog = New GxDialog
            With pGxDlg
                .AllowMultiSelect = False
                .ButtonCaption = "Select"
                .ObjectFilter = pGxObjFilter
                .RememberLocation = True
                .Title = "Select Featureclass for QA/QC"
            End With

            ' The form is hidden, and pending messages are processed, so it is off screen while
            ' the modal catalog dialog is open; both outcomes show it again.
            Me.Hide()
            System.Windows.Forms.Application.DoEvents()
            ' A parent handle of 0 opens the dialog without an owner window; pEnumGxObj is filled
            ' only when it returns True.
            If pGxDlg.DoModalOpen(0, pEnumGxObj) = False Then
                Me.Show()
                txtQCWS.Text = ""
                m_pEvtFC = Nothing
                m_pQCWS = Nothing
                Exit Sub
            End If
            Me.Show()
            pEnumGxObj.Reset()
            Dim pGxObj As IGxObject = pEnumGxObj.Next
            Dim pGxDs As IGxDataset
            Dim pDS As IDataset
            ' Only a dataset object yields a feature class and workspace. Any other pick is
            ' treated like a cancel, leaving both members Nothing so Next and Apply refuse to run.
            If TypeOf pGxObj Is IGxDataset Then
                pGxDs = pGxObj
                m_pEvtFC = pGxDs.Dataset
                pDS = m_pEvtFC
                m_pQCWS = pDS.Workspace
            Else
                txtQCWS.Text = ""
                m_pQCWS = Nothing
                m_pEvtFC = Nothing
                Exit Sub
            End If
            ' Reset on every pick so that a multi-route flag from an earlier class does not carry
            ' over; only polylines are tested.
            m_bMulti = False
            If m_pEvtFC.ShapeType = esriGeometryType.esriGeometryPolyline Then
                If IsMultiEvent(m_pEvtFC) Then m_bMulti = True
            End If
            txtQCWS.Text = pDS.BrowseName()
            lblQCWksp.Text = "Workspace: " & m_pQCWS.PathName
            lblCurrWS2.Text = "QC Workspace: " & m_pQCWS.PathName
            lblCurrFC.Text = "QC Featureclass: " & pDS.BrowseName
            ' Points use distance only, polylines use distance and length change, and polygons use
            ' CAC and area change. Any other geometry type leaves the boxes as they were.
            If m_pEvtFC.ShapeType = esriGeometryType.esriGeometryPoint Then
                txtARea.Enabled = False
                txtDistance.Enabled = True
                txtCAC.Enabled = False
                txtLength.Enabled = False
            ElseIf m_pEvtFC.ShapeType = esriGeometryType.esriGeometryPolyline Then
                txtARea.Enabled = False
                txtDistance.Enabled = True
                txtCAC.Enabled = False
                txtLength.Enabled = True
            ElseIf m_pEvtFC.ShapeType = esriGeometryType.esriGeometryPolygon Then
                txtARea.Enabled = True
                txtDistance.Enabled = False
                txtCAC.Enabled = True
                txtLength.Enabled = False
            End If
            Me.Show()
            System.Windows.Forms.Application.DoEvents()
            Exit Sub
        Catch ex As System.Runtime.InteropServices.COMException
            Call showErrorMessage(True, ex, "COM Error.")
            Exit Sub
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the editor extension by its class ID into m_pEditor, then enables all four
    ''' threshold boxes and sets each to 0. Any error here is caught and not reported.
    ''' </summary>
    Private Sub frmImportToEventsQC_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim pUID As UID = New UIDClass
            pUID.Value = "{F8842F20-BB23-11D0-802B-0000F8037368}"
            m_pEditor = m_pApp.FindExtensionByCLSID(pUID)
            txtARea.Enabled = True
            txtDistance.Enabled = True
            txtCAC.Enabled = True
            txtLength.Enabled = True
            txtARea.Text = 0
            txtCAC.Text = 0
            txtDistance.Text = 0
            txtLength.Text = 0
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Clears the module-level form reference and flag, then hides and disposes the form; any
    ''' running edit session is left as it is.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Try
            m_frmImportQC = Nothing
            ImportQCIsOn = False
            Me.Hide()
            Me.Dispose()
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Tab Control"
    ''' <summary>
    ''' Cancels any tab change that the buttons did not request, so a click on a tab header shows a
    ''' message instead. Because the flag is reset after each attempt, one button press allows
    ''' exactly one change.
    ''' </summary>
    Private Sub tabctrlImportQC_Selecting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles tabctrlImportQC.Selecting
        If m_bNextClicked = False Then
            MsgBox("Use 'Next' or 'Previous' buttons to navigate between tabs.", MsgBoxStyle.Information, c_sMsgTitle)
            e.Cancel = True
        End If
        m_bNextClicked = False
    End Sub
#End Region

#Region "Step 1 (Inputs): Add QC WS and Threshold Controls"
    ''' <summary>
    ''' Step one to step two: it checks that the QC class and workspace are set and makes sure an
    ''' edit session is running. After the user confirms, it recomputes approvals and shows the
    ''' review tab. Each early exit or error clears the module-level form reference and flag.
    ''' </summary>
    Private Sub cmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNext.Click
        Try
            If m_pEvtFC Is Nothing Then
                MsgBox("QC featureclass has not been selected.", MsgBoxStyle.Information, "HEM: Import QC")
                Exit Sub
            End If

            If m_pQCWS Is Nothing Then
                MsgBox("QC Workspace is not set.", MsgBoxStyle.Information, c_sMsgTitle)
                Exit Sub
            End If

            Dim iRes1 As Integer = -1
            ' An edit session that is already running is used as it stands; only when none is
            ' running is the user offered to start one on the QC workspace.
            If (Not m_pEditor.EditState() = esriEditState.esriStateEditing) Then
                iRes1 = MsgBox("Must have an edit session started to QC imported events. Edit workspace should be set to the QC workspace." _
                    & vbNewLine & vbNewLine & "Start Edit Session now?", MsgBoxStyle.YesNo, "HEM: Import QC")
                If iRes1 = MsgBoxResult.No Then Exit Sub
                Try
                    ' The module-level reference and flag are set before the session starts, and
                    ' cleared again if StartEditing throws.
                    m_frmImportQC = Me
                    ImportQCIsOn = True
                    m_pEditor.StartEditing(m_pQCWS)
                Catch ex As Exception
                    MsgBox("Error starting edit session on workspace: " & m_pQCWS.PathName _
                        & vbNewLine & "Has the QC featureclass been added to the map? If not click the 'Add to Map' button above.", _
                        MsgBoxStyle.Information, c_sMsgTitle)
                    m_frmImportQC = Nothing
                    ImportQCIsOn = False
                    Exit Sub
                End Try
            End If

            ' Cancel clears the flags but leaves any edit session running; OK runs CalcApproved,
            ' which replaces every earlier approval value.
            Dim iRes As Integer = MsgBox("Imported events that fall within the input QC thresholds will be" _
                & vbCr & "set to 'Approved' and by default will not be listed in the 'Review QA/QC' tab." _
                & vbCr & "Events outside of the thresholds will be listed for review and edit.", MsgBoxStyle.OkCancel, c_sMsgTitle)
            If iRes = MsgBoxResult.Cancel Then
                m_frmImportQC = Nothing
                ImportQCIsOn = False
                Exit Sub
            End If
            CalcApproved()
            m_bNextClicked = True
            m_frmImportQC = Me
            ImportQCIsOn = True
            tabctrlImportQC.SelectTab(1)
            Exit Sub
        Catch ex As COMException
            m_frmImportQC = Nothing
            ImportQCIsOn = False
            Call showErrorMessage(True, ex, "COM Error.")
            Exit Sub
        Catch ex As Exception
            m_frmImportQC = Nothing
            ImportQCIsOn = False
            Call showErrorMessage(True, ex, "HEM Error")
            Exit Sub
        End Try
    End Sub
#End Region

#Region "Step 2 (Review): View and Update Imported Events"
    ''' <summary>
    ''' Returns to the inputs tab and clears ImportQCIsOn; m_frmImportQC and the edit session are
    ''' left unchanged.
    ''' </summary>
    Private Sub cmdPrev_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles cmdPrev.Click
        Try
            m_bNextClicked = True
            tabctrlImportQC.SelectTab(0)
            ImportQCIsOn = False
            Exit Sub
        Catch comErr As System.Runtime.InteropServices.COMException
            Call showErrorMessage(True, comErr, "COM Error.")
            Exit Sub
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Leaving review asks to save and stop the running edit session, which commits the approval
    ''' values. Answering No keeps the user on the review tab. Apply then needs a new session on the
    ''' target workspace, which cmdApply_Click checks.
    ''' </summary>
    Private Sub cmdNext2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNext2.Click
        Try
            Dim iRes As Long = -1
            If m_pEditor.EditState() = esriEditState.esriStateEditing Then
                iRes = MsgBox("Save edits and stop editing?", MsgBoxStyle.YesNo, c_sMsgTitle)
                If iRes = vbYes Then
                    m_pEditor.StopEditing(True)
                Else
                    Exit Sub
                End If
            End If
            m_bNextClicked = True
            tabctrlImportQC.SelectTab(2)
            ImportQCIsOn = False
            m_frmImportQC = Nothing
            Exit Sub
        Catch ex As System.Runtime.InteropServices.COMException
            Call showErrorMessage(True, ex, "COM Error.")
            Exit Sub
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Returns to review and sets ImportQCIsOn, but does not restart editing; toggling approval
    ''' there then asks for an edit session.
    ''' </summary>
    Private Sub cmdPrev2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrev2.Click
        m_bNextClicked = True
        tabctrlImportQC.SelectTab(1)
        ImportQCIsOn = True
    End Sub

    ''' <summary>
    ''' Column 6 holds the approved text placed last by GetGridRowArray; clicks in other columns do
    ''' nothing. With approved rows hidden, every listed row is unapproved, so a click approves the
    ''' row and removes it from the grid. With them shown, the cell toggles between Yes and No. The
    ''' new value is then written to the feature and the counts label is refreshed.
    ''' </summary>
    Private Sub dgvReview_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvReview.CellContentClick
        Dim lOID As Long
        Dim iAppStatus As Integer
        Try
            If e.ColumnIndex = 6 Then
                ' Header clicks report row index -1 and are ignored before the edit-state check.
                If e.RowIndex = -1 Then Exit Sub
                If (Not m_pEditor.EditState() = esriEditState.esriStateEditing) Then
                    MsgBox("Must have an edit session started to QC imported events. Edit workspace should" _
                        & "be set to the QC workspace.", MsgBoxStyle.Information, c_sMsgTitle)
                    Exit Sub
                End If
                iAppStatus = 0
                If dgvReview.RowCount < 1 Then Exit Sub
                If e.RowIndex < 0 Then Exit Sub
                ' The OID is read from column 0 before the row can be removed below.
                lOID = dgvReview.Rows(e.RowIndex).Cells(0).Value
                If chkShowApproved.Checked = False Then
                    dgvReview.Rows.Remove(dgvReview.Rows(e.RowIndex))
                    iAppStatus = 1
                ElseIf dgvReview.Rows(e.RowIndex).Cells(6).Value = "Yes" Then
                    dgvReview.Rows(e.RowIndex).Cells(6).Value = "No"
                    iAppStatus = 0
                Else
                    dgvReview.Rows(e.RowIndex).Cells(6).Value = "Yes"
                    iAppStatus = 1
                End If
                CalcApprovedByOID(lOID, iAppStatus)
                UpdateApprovedLabel()
                dgvReview.Update()
            End If
            Exit Sub
        Catch ex As System.Runtime.InteropServices.COMException
            Call showErrorMessage(True, ex, "COM Error.")
            Exit Sub
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' With no selection the search starts at Rows.Count, so the last row is chosen; with 5 rows
    ''' that gives index 4. With row 0 selected, 0 - 1 &lt; 0, and the message is shown.
    ''' </summary>
    Private Sub cmdPrevEvt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrevEvt.Click
        Dim lIdx As Long
        Try
            If dgvReview.SelectedRows.Count = 0 Then
                lIdx = dgvReview.Rows.Count
            Else
                lIdx = dgvReview.SelectedRows(0).Index
            End If
            If lIdx - 1 < 0 Then
                MsgBox("No previous row found.", MsgBoxStyle.Information, c_sMsgTitle)
                Exit Sub
            End If
            Call MoveToNextRow(lIdx - 1)
            Exit Sub
        Catch ex As System.Runtime.InteropServices.COMException
            Call showErrorMessage(True, ex, "COM Error.")
            Exit Sub
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' With no selection the search starts at -1, so row 0 is chosen. On an empty grid -1 + 1 &gt;=
    ''' 0 shows the message, as does the last row.
    ''' </summary>
    Private Sub cmdNextEvt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNextEvt.Click
        Dim lIdx As Long
        Try
            If dgvReview.SelectedRows.Count = 0 Then
                lIdx = -1
            Else
                lIdx = dgvReview.SelectedRows(0).Index
            End If
            If lIdx + 1 >= dgvReview.Rows.Count Then
                MsgBox("No next row found.", MsgBoxStyle.Information, c_sMsgTitle)
                Exit Sub
            End If
            Call MoveToNextRow(lIdx + 1)
            Exit Sub
        Catch ex As System.Runtime.InteropServices.COMException
            Call showErrorMessage(True, ex, "COM Error.")
            Exit Sub
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' FlashFeat reads SelectedRows(0), so nothing happens without a selected row.
    ''' </summary>
    Private Sub cmdFlash_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFlash.Click
        Try
            If dgvReview.SelectedRows.Count = 0 Then Exit Sub
            Call FlashFeat()
            Exit Sub
        Catch ex As System.Runtime.InteropServices.COMException
            Call showErrorMessage(True, ex, "COM Error.")
            Exit Sub
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
            Exit Sub
        End Try
    End Sub

    Private Sub cmdZoomTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdZoomTo.Click
        Dim lIdx As Long
        Try
            If dgvReview.SelectedRows.Count = 0 Then Exit Sub
            lIdx = dgvReview.SelectedRows(0).Index
            Call ZoomToFeat(lIdx)
            Exit Sub
        Catch ex As System.Runtime.InteropServices.COMException
            Call showErrorMessage(True, ex, "COM Error.")
            Exit Sub
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Zooms only when a row is selected, rows are not being added (m_bMoveRow) and the review tab
    ''' (index 1) is showing.
    ''' </summary>
    Private Sub dgvReview_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvReview.SelectionChanged
        Try
            If dgvReview.SelectedRows.Count > 0 And m_bMoveRow And tabctrlImportQC.SelectedIndex = 1 Then
                Call ZoomToFeat(dgvReview.SelectedRows(0).Index)
            End If
            Exit Sub
        Catch ex As COMException
            Call showErrorMessage(True, ex, "COM Error.")
            Exit Sub
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
            Exit Sub
        End Try
    End Sub


#End Region

#Region "Step 3 (Apply Imports): Apply imported events to HEM database"
    ''' <summary>
    ''' Step three copies approved QC features into the target event class. It needs an editor
    ''' session whose edit workspace is not the QC workspace, a metadata ID table there, and a
    ''' target from the toolbar combo that matches the QC class in shape type and in multi- or
    ''' single-route form. It then writes a report header and may ask for a source feature ID and a
    ''' link field. Each approved feature is applied in its own edit operation.
    ''' </summary>
    Private Sub cmdApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApply.Click
        Dim pEditor As IEditor = Nothing
        Try
            If m_pQCWS Is Nothing Then
                MsgBox("QC Workspace is not set. Cannot apply updates." _
                    & vbNewLine & "Use the 'QA/QC Options' tab to set workspace.", _
                    MsgBoxStyle.Information, c_sMsgTitle)
                Exit Sub
            End If
            If m_pEvtFC Is Nothing Then
                MsgBox("QC featureclass is not set. Cannot apply updates." _
                    & vbNewLine & "Use the 'Inputs' tab to set workspace.", _
                    MsgBoxStyle.Information, c_sMsgTitle)
                Exit Sub
            End If
            Dim sLyr As String = ""
            Dim sCurrLyr As String = ""
            Dim pUID As UID = New UIDClass
            Dim pQF As IQueryFilter = New QueryFilterClass
            Dim pDS As IDataset
            Dim lFailedUpdates As Long = 0
            Dim lSuccUpdates As Long = 0
            Dim lCount As Long = 1
            Dim lSuccess As Long = 0
            Dim lFail As Long = 0
            pUID.Value = "esriEditor.Editor"
            ' The editor is looked up here by ProgID into a local, separately from m_pEditor.
            pEditor = Application.FindExtensionByCLSID(pUID)
            If (Not pEditor.EditState() = esriEditState.esriStateEditing) Then
                MsgBox("Must have editing started and the edit workspace set to the target event workspace.", _
                    MsgBoxStyle.Information, c_sMsgTitle)
                Exit Sub
            End If
            ' Compares object references to refuse applying into the QC workspace itself.
            If pEditor.EditWorkspace Is m_pQCWS Then
                MsgBox("You are attempting to apply updates to the QC workspace. Set edit target to the " _
                    & "original source workspace." & vbNewLine & "Current workspace:  " & m_pQCWS.PathName, _
                    MsgBoxStyle.Information, c_sMsgTitle)
                Exit Sub
            End If
            ' Without a metadata ID table in the edit workspace the session is stopped with
            ' StopEditing(False), which discards its unsaved edits.
            If GetMetadataIDTable(EditWorkspace) Is Nothing Then
                MsgBox("No metadata ID table found. Stopping edit session.", MsgBoxStyle.Information, c_sMsgTitle)
                pEditor.StopEditing(False)
                Exit Sub
            End If
            Dim pFCOut As IFeatureClass
            Dim sTarget As String = ""
            Dim bMultiEvent As Boolean = False
            sTarget = mUCEditTarget.cboEditTarget.SelectedItem
            pFCOut = GetFCFromTOC("EVENT", sTarget, Nothing)
            If pFCOut Is Nothing Then
                MsgBox("No target event featureclass found in map document.", _
                    MsgBoxStyle.Information, "HEM Error")
                Exit Sub
            End If
            ' The shape types must be equal, since ApplyImports copies each QC shape into the
            ' target unchanged.
            If Not pFCOut.ShapeType = m_pEvtFC.ShapeType Then
                MsgBox("QC and Target shape types need to be the same. Set HEM toolbar target to " _
                    & "appropriate featureclass." _
                    & vbNewLine & vbNewLine & "QC Shape Type: " & m_pEvtFC.ShapeType().ToString() _
                    & vbNewLine & "Target Shape Type: " & pFCOut.ShapeType().ToString(), _
                    MsgBoxStyle.Information, c_sMsgTitle)
                Exit Sub
            End If
            ' The multi-route test runs only for polylines. For other shapes bMultiEvent stays
            ' False and m_bMulti is False as well, so no multi tables are looked up.
            If m_pEvtFC.ShapeType = esriGeometryType.esriGeometryPolyline Then
                bMultiEvent = IsMultiEvent(pFCOut)
                If m_bMulti And Not bMultiEvent Then
                    MsgBox("QC featureclass is a type multi-route. You can only apply imported events " _
                        & "to another multi-route featureclass.", MsgBoxStyle.Information, c_sMsgTitle)
                    Exit Sub
                End If
                If Not m_bMulti And bMultiEvent Then
                    MsgBox("QC featureclass is a type single-route. You can only apply imported events " _
                        & "to another single-route featureclass.", MsgBoxStyle.Information, c_sMsgTitle)
                    Exit Sub
                End If
            End If
            ' Both multi tables must exist before any feature is applied, because
            ' ApplyMultiTabImports reads m_pMTab and writes m_pTargetMTab for every multi-route
            ' feature.
            If bMultiEvent And m_bMulti Then
                m_pMTab = GetMTabForEvtFC(m_pEvtFC, False)
                If m_pMTab Is Nothing Then
                    MsgBox("Could not find multi table (tablename_m) for QC featureclass.", _
                        MsgBoxStyle.Information, c_sMsgTitle)
                    Exit Sub
                End If
                m_pTargetMTab = GetMTabForEvtFC(pFCOut, False)
                If m_pTargetMTab Is Nothing Then
                    MsgBox("Could not find multi table (tablename_m) for target featureclass.", _
                        MsgBoxStyle.Information, c_sMsgTitle)
                    Exit Sub
                End If
            End If
            pDS = m_pEvtFC
            sLyr = pDS.BrowseName
            m_sReport = ""
            ' Format "F" writes the full date and time; the per-class lines below use "T" for the
            ' long time only.
            UpdateReport("Apply Imported Features to HEM Base Tables" _
                & vbNewLine & Strings.Format(Now, "F") _
                & vbNewLine & "QC Workspace: " & m_pQCWS.PathName _
                & vbNewLine & "QC Class:  " & pDS.BrowseName _
                & vbNewLine & "Target Workspace: " & EditWorkspace.PathName _
                & vbNewLine & "Target Class:  " & sTarget _
                & vbNewLine & vbNewLine)
            UpdateReport("Thresholds:" _
                & vbNewLine & "   Max Distance: " & txtDistance.Text _
                & vbNewLine & "   Length % Change: " & txtLength.Text _
                & vbNewLine & "   Area % Change: " & txtARea.Text _
                & vbNewLine & "   CAC: " & txtCAC.Text _
                & vbNewLine & vbNewLine)
            ' The source feature ID dialog is shown only when the CalcSrcFeatID option is on and
            ' the target has a Source_FeatureID field. UpdateImportAtts later writes SrcFeatID
            ' into that field under the same option.
            If CalcSrcFeatID And pFCOut.Fields.FindField("Source_FeatureID") > -1 Then
                Dim frmSrcID As frmSrcFeatID = New frmSrcFeatID
                frmSrcID.ShowDialog()
                System.Windows.Forms.Application.DoEvents()
            End If
            ' The QC link field is found by its alias HEMLinkField. frmLinkField receives the
            ' target class and that field's type, and the name it returns becomes
            ' m_sTargetLinkFName, so an empty name turns off link copying for this run.
            If m_pEvtFC.Fields.FindFieldByAliasName("HEMLinkField") > -1 Then
                Dim frmL As frmLinkField = New frmLinkField
                frmL.TargetFC = pFCOut
                frmL.LinkFieldType = m_pEvtFC.Fields.Field(m_pEvtFC.Fields.FindFieldByAliasName("HEMLinkField")).Type
                Me.Hide()
                System.Windows.Forms.Application.DoEvents()
                frmL.ShowDialog()
                If Not frmL.LinkField = "" Then
                    m_sTargetLinkFName = frmL.LinkField
                Else
                    m_sTargetLinkFName = ""
                End If
                frmL.Hide()
                Me.Show()
                System.Windows.Forms.Application.DoEvents()
            End If
            Dim pFCursor As IFeatureCursor
            Dim pFeat As IFeature
            If Not m_pEvtFC Is Nothing Then
                If Not pFCOut Is Nothing Then
                    lSuccess = 0
                    lFail = 0
                    Dim lTotal As Long = 0
                    Dim lTotalApp As Long = 0
                    ' Only features approved in steps one and two are applied; the rest are only
                    ' counted in the report.
                    pQF.WhereClause = "HEMImpApproved = 1"
                    lTotal = m_pEvtFC.FeatureCount(Nothing)
                    lTotalApp = m_pEvtFC.FeatureCount(pQF)
                    UpdateReport("   Start Processing: " & sLyr & "  " & _
                        Strings.Format(Now, "T") & vbNewLine)
                    UpdateReport("     Total Records: " & CStr(lTotal) & vbNewLine)
                    UpdateReport("     Approved Records: " & CStr(lTotalApp) & vbNewLine)
                    ' The progress bar runs from 0 to the approved count, one step per feature;
                    ' with 40 approved features it takes 40 steps.
                    prgApply.Step = 1
                    prgApply.Minimum = 0
                    prgApply.Maximum = lTotalApp
                    prgApply.Value = 0
                    prgApply.Refresh()
                    Cursor.Current = Cursors.WaitCursor
                    lblApplyStatus.Text = "Table: " & sLyr & "   Record " & CStr(lCount) & " of " & lTotalApp
                    System.Threading.Thread.Sleep(250)
                    ' A non-recycling cursor gives a separate feature object per row while new
                    ' features are being created in the target class.
                    pFCursor = m_pEvtFC.Search(pQF, False)
                    pFeat = pFCursor.NextFeature
                    lCount = 1
                    Do Until pFeat Is Nothing
                        lblApplyStatus.Text = "Table: " & sLyr & "   Record " & CStr(lCount) & " of " & lTotalApp
                        ' Each feature gets its own edit operation. ApplyImports catches its own
                        ' errors and returns False, so a failed feature's operation is aborted,
                        ' keeping no half-built feature, and the loop goes on.
                        pEditor.StartOperation()
                        If ApplyImports(pFeat, pFCOut) = True Then
                            lSuccess = lSuccess + 1
                            pEditor.StopOperation("Apply Import Events")
                        Else
                            lFail = lFail + 1
                            pEditor.AbortOperation()
                        End If
                        ' A 75 ms pause per feature paces the progress display; 40 features add at
                        ' least 3 seconds.
                        System.Threading.Thread.Sleep(75)
                        prgApply.PerformStep()
                        lblApplyStatus.Refresh()
                        prgApply.Refresh()
                        lCount = lCount + 1
                        pFeat = pFCursor.NextFeature
                    Loop
                    UpdateReport("        Successfully applied: " & CStr(lSuccess) & vbNewLine)
                    UpdateReport("        Unsucessfully applied: " & CStr(lFail) & vbNewLine)
                    ' The subtraction binds before the string join, so 50 total and 40 approved
                    ' gives "Unapproved Records: 10".
                    UpdateReport("     Unapproved Records: " & lTotal - lTotalApp & vbNewLine)
                    pFCursor = Nothing
                    pFeat = Nothing
                    UpdateReport("   Finish Processing: " & sLyr & "  " & _
                        Strings.Format(Now, "T") & vbNewLine & vbNewLine)
                Else
                    UpdateReport("   HEM Event table not found: " & sLyr & vbNewLine)
                End If
            Else
                UpdateReport("   QC Event table not found: " & sLyr & vbNewLine)
            End If
            System.Threading.Thread.Sleep(250)
            prgApply.Value = 0
            lblApplyStatus.Text = "Apply Imported Events Complete"
            System.Threading.Thread.Sleep(250)
            ' The finished report is shown modally; m_sReport keeps its text until the next run
            ' clears it.
            Dim frmTextRpt As frmTextReport = New frmTextReport
            frmTextRpt.Application = m_pApp
            frmTextRpt.txtTextReport.Text = m_sReport
            frmTextRpt.Text = "HEM: Import Events"
            frmTextRpt.ShowDialog()
            frmTextRpt = Nothing
            System.Windows.Forms.Application.DoEvents()
            Exit Sub
        Catch ex As System.Runtime.InteropServices.COMException
            Call showErrorMessage(True, ex, "COM Error.")
            ' On an unexpected error, any edit operation still open in the edit workspace is
            ' aborted so that the partial feature is not kept.
            If IsInEditOp(pEditor.EditWorkspace) Then pEditor.AbortOperation()
            Exit Sub
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
            If IsInEditOp(pEditor.EditWorkspace) Then pEditor.AbortOperation()
            Exit Sub
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Switching between all features and unapproved features reloads the grid from the QC class.
    ''' </summary>
    Private Sub chkShowApproved_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowApproved.CheckedChanged
        Try
            LoadDataGrid()
        Catch ex As COMException
            Call showErrorMessage(True, ex, "COM Error.")
            Exit Sub
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Builds one target feature from a QC feature. It copies the shape, the permanent ID (a new
    ''' GUID when the value is blank), the reach code or codes, ReachSMDate when present and the
    ''' measures, and it sets EventDate to the current time and ID values when COMID exists.
    ''' UpdateImportAtts then copies the remaining attributes. The feature is stored, and
    ''' multi-table rows are copied for multi-route data. True means every step here completed.
    ''' </summary>
    Private Function ApplyImports(ByVal pQCFeat As IFeature, ByVal pTargetFC As IFeatureClass) As Boolean
        Dim StartM As Double
        Dim EndM As Double
        Try
            Dim bNeedToRemove As Boolean = False
            Dim pQF As IQueryFilter = New QueryFilterClass
            Dim pFCursor As IFeatureCursor
            Dim pNewFeat As IFeature
            Dim sRC As String = ""
            Dim sFromRC As String = ""
            Dim sToRC As String = ""
            Dim sSMDate As String = ""
            Dim sPermID As String = ""
            sPermID = CStr(pQCFeat.Value(pQCFeat.Fields.FindField("Permanent_Identifier")))
            ' A blank or whitespace-only ID gets a new GUID, so each created feature carries a
            ' non-blank Permanent_Identifier.
            If sPermID.Trim = "" Then
                sPermID = GetNewGuid()
            End If
            ' Multi-route events carry a from and a to reach code; single-route events carry one
            ' ReachCode. The same split applies when writing below.
            If m_bMulti Then
                sFromRC = CStr(pQCFeat.Value(pQCFeat.Fields.FindField("FReachCode")))
                sToRC = CStr(pQCFeat.Value(pQCFeat.Fields.FindField("TReachCode")))
            Else
                sRC = CStr(pQCFeat.Value(pQCFeat.Fields.FindField("ReachCode")))
            End If
            ' ReachSMDate is optional on the QC side; when it is missing, sSMDate stays empty and
            ' that value is written if the target has the field.
            If pQCFeat.Fields.FindField("ReachSMDate") > -1 Then
                sSMDate = CStr(pQCFeat.Value(pQCFeat.Fields.FindField("ReachSMDate")))
            End If
            ' Points carry one Measure; polylines carry FMeasure and TMeasure. Polygons read
            ' neither, and their StartM and EndM are never written.
            If pQCFeat.Shape.GeometryType = esriGeometryType.esriGeometryPoint Then
                StartM = pQCFeat.Value(pQCFeat.Fields.FindField("Measure"))
            ElseIf pQCFeat.ShapeCopy.GeometryType() = esriGeometryType.esriGeometryPolyline Then
                StartM = pQCFeat.Value(pQCFeat.Fields.FindField("FMeasure"))
                EndM = pQCFeat.Value(pQCFeat.Fields.FindField("TMeasure"))
            End If
            ' The feature is created inside the edit operation that cmdApply_Click opened, so an
            ' abort there removes it.
            pNewFeat = pTargetFC.CreateFeature
            pNewFeat.Shape = pQCFeat.ShapeCopy
            pNewFeat.Value(pNewFeat.Fields.FindField("Permanent_Identifier")) = sPermID
            If m_bMulti Then
                pNewFeat.Value(pNewFeat.Fields.FindField("FReachCode")) = sFromRC
                pNewFeat.Value(pNewFeat.Fields.FindField("TReachCode")) = sToRC
            Else
                pNewFeat.Value(pNewFeat.Fields.FindField("ReachCode")) = sRC
            End If
            ' EventDate records the time of the apply rather than the QC value; UpdateImportAtts
            ' skips EventDate so this value is kept.
            pNewFeat.Value(pNewFeat.Fields.FindField("EventDate")) = Now
            If pNewFeat.Fields.FindField("ReachSMDate") > -1 Then
                pNewFeat.Value(pNewFeat.Fields.FindField("ReachSMDate")) = sSMDate
            End If
            ' ID values are computed only for targets with a COMID field, keyed on the permanent
            ' ID written above.
            If pNewFeat.Fields.FindField("COMID") > -1 Then
                CalcIDValues(pNewFeat, sPermID, False)
            End If
            If pQCFeat.Shape.GeometryType = esriGeometryType.esriGeometryPoint Then
                pNewFeat.Value(pNewFeat.Fields.FindField("Measure")) = StartM
            ElseIf pQCFeat.ShapeCopy.GeometryType() = esriGeometryType.esriGeometryPolyline Then
                pNewFeat.Value(pNewFeat.Fields.FindField("FMeasure")) = StartM
                pNewFeat.Value(pNewFeat.Fields.FindField("TMeasure")) = EndM
            End If
            ' Runs after the explicit fields are set; its exclusion list keeps it from overwriting
            ' them.
            Call UpdateImportAtts(pQCFeat, pNewFeat)
            pNewFeat.Store()
            If m_bMulti Then
                ' Multi-table rows are looked up by the QC feature's own Permanent_Identifier
                ' value, as read inside ApplyMultiTabImports.
                Call ApplyMultiTabImports(pQCFeat)
            End If
            pNewFeat = Nothing
            pFCursor = Nothing
            pQF = Nothing
            System.GC.Collect()
            Return True
        Catch ex As System.Runtime.InteropServices.COMException
            Call showErrorMessage(True, ex, "COM Error.")
            Return False
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
            Return False
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Copies every row of m_pMTab whose Permanent_Identifier equals the QC feature's value into
    ''' m_pTargetMTab. Fields are matched by name, and OID, non-editable and target-missing fields
    ''' are skipped. Both tables must already be set by cmdApply_Click. Errors are reported here and
    ''' the method returns normally.
    ''' </summary>
    Public Sub ApplyMultiTabImports(ByVal pQCFeat As IFeature)
        Dim j As Integer
        Dim pCurs As ICursor
        Dim pField As IField
        Dim pFields As IFields
        Dim pNewTRw As IRow
        Dim pQF As IQueryFilter = New QueryFilterClass
        Dim pRowBuffer As IRow
        Dim sPermID As String = ""
        Dim sFN As String = ""
        Try
            sPermID = CStr(pQCFeat.Value(pQCFeat.Fields.FindField("Permanent_Identifier")))
            ' For an ID of ABC the filter reads: Permanent_Identifier = 'ABC'.
            pQF.WhereClause = "Permanent_Identifier = '" & sPermID & "'"
            pCurs = m_pMTab.Search(pQF, False)
            pRowBuffer = pCurs.NextRow
            Do Until pRowBuffer Is Nothing
                pNewTRw = m_pTargetMTab.CreateRow
                pFields = pRowBuffer.Fields
                For j = 0 To pFields.FieldCount - 1
                    pField = pFields.Field(j)
                    sFN = pField.Name
                    If Not pField.Type = esriFieldType.esriFieldTypeOID And pField.Editable Then
                        If pNewTRw.Fields.FindField(sFN) > -1 Then
                            If pField.Type = esriFieldType.esriFieldTypeString Then
                                pNewTRw.Value(pNewTRw.Fields.FindField(sFN)) = pRowBuffer.Value(j)
                            Else
                                pNewTRw.Value(pNewTRw.Fields.FindField(sFN)) = pRowBuffer.Value(j)
                            End If
                        End If
                    End If
                Next
                pNewTRw.Store()
                pRowBuffer = pCurs.NextRow
            Loop
            Exit Sub
        Catch ex As System.Runtime.InteropServices.COMException
            Call showErrorMessage(True, ex, "COM Error.")
            Exit Sub
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
            Exit Sub
        Finally
            ' References are dropped and a collection forced so the COM cursor is freed even after
            ' an error.
            pCurs = Nothing
            System.GC.Collect()
            pNewTRw = Nothing
            pField = Nothing
            pFields = Nothing
            pQF = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Copies attribute values from the QC feature to the new target feature for each editable,
    ''' non-geometry, non-OID field that exists by the same name in both. It skips fields that
    ''' ApplyImports already set or that belong to the QC process, then writes the source feature ID
    ''' and link value when they apply. Errors are reported here and the method returns normally.
    ''' </summary>
    Public Sub UpdateImportAtts(ByVal pOldFeat As IFeature, ByVal pNewFeat As IFeature)
        Try
            Dim i As Long
            Dim pFC As IFeatureClass = pOldFeat.Class
            Dim pFields As IFields = pOldFeat.Fields
            Dim pField As IField
            Dim sFN As String
            Dim sAreaOrLength As String = ""
            ' The QC class's own length or area field joins the exclusion list, since it describes
            ' the QC shape; points add no such field.
            If pFC.ShapeType = esriGeometryType.esriGeometryPolyline Then
                sAreaOrLength = pFC.LengthField.Name
            ElseIf pFC.ShapeType = esriGeometryType.esriGeometryPolygon Then
                sAreaOrLength = pFC.AreaField.Name
            End If
            For i = 0 To pFields.FieldCount - 1
                pField = pFields.Field(i)
                sFN = pField.Name
                If Not pField.Type = esriFieldType.esriFieldTypeGeometry And _
                    Not pField.Type = esriFieldType.esriFieldTypeOID And _
                    pField.Editable Then
                    ' Names are compared exactly. Any name starting with HEMImp, such as
                    ' HEMImpApproved or HEMImpSucc, is QC bookkeeping and is never copied.
                    If pNewFeat.Fields.FindField(sFN) > -1 And _
                        Not sFN = "ReachCode" And _
                        Not sFN = "FMeasure" And _
                        Not sFN = "TMeasure" And _
                        Not sFN = "ReachSMDate" And _
                        Not sFN = sAreaOrLength And _
                        Not Strings.Left(sFN, 6) = "HEMImp" And _
                        Not sFN = "Permanent_Identifier" And _
                        Not sFN = "EventDate" And _
                        Not sFN = "ComID" And _
                        Not sFN = "Source_FeatureID" Then
                        If pNewFeat.Fields.FindField(sFN) > -1 Then
                            If pField.Type = esriFieldType.esriFieldTypeString Then
                                pNewFeat.Value(pNewFeat.Fields.FindField(sFN)) = _
                                    pOldFeat.Value(i)
                            ElseIf pField.Name.ToUpper = "OFFSET" Then
                                If pNewFeat.Fields.Field(pNewFeat.Fields.FindField(pField.Name)).IsNullable = False Then
                                    ' old = null, new = 0
                                    If IsDBNull(pOldFeat.Value(i)) Then
                                        pNewFeat.Value(pNewFeat.Fields.FindField(sFN)) = 0
                                    Else
                                        pNewFeat.Value(pNewFeat.Fields.FindField(sFN)) = pOldFeat.Value(i)
                                    End If
                                Else
                                    pNewFeat.Value(pNewFeat.Fields.FindField(sFN)) = pOldFeat.Value(i)
                                End If
                            Else
                                pNewFeat.Value(pNewFeat.Fields.FindField(sFN)) = _
                                    pOldFeat.Value(i)
                            End If
                        End If
                    End If
                End If
            Next i
            ' A blank SrcFeatID leaves the target field untouched. Otherwise it is written to
            ' Source_FeatureID, which cmdApply_Click checked exists before showing its dialog.
            If CalcSrcFeatID Then
                If SrcFeatID = "" Then
                Else
                    pNewFeat.Value(pNewFeat.Fields.FindField("Source_FeatureID")) = SrcFeatID
                End If
            End If
            ' The link value is copied only when a target field was chosen and exists. A null QC
            ' value leaves the target field as created, and a string link field is handled the
            ' same way as any other type.
            If Not m_sTargetLinkFName.Trim = "" Then
                If pNewFeat.Fields.FindField(m_sTargetLinkFName) > -1 Then
                    If pFields.Field(pFields.FindFieldByAliasName("HEMLinkField")).Type = esriFieldType.esriFieldTypeString Then
                        If Not IsDBNull(pOldFeat.Value(pOldFeat.Fields.FindFieldByAliasName("HEMLinkField"))) Then
                            pNewFeat.Value(pNewFeat.Fields.FindField(m_sTargetLinkFName)) = _
                                pOldFeat.Value(pOldFeat.Fields.FindFieldByAliasName("HEMLinkField"))
                        End If
                    Else
                        If Not IsDBNull(pOldFeat.Value(pOldFeat.Fields.FindFieldByAliasName("HEMLinkField"))) Then
                            pNewFeat.Value(pNewFeat.Fields.FindField(m_sTargetLinkFName)) = _
                                pOldFeat.Value(pOldFeat.Fields.FindFieldByAliasName("HEMLinkField"))
                        End If
                    End If
                End If
            End If
            pFC = Nothing
            pFields = Nothing
            Exit Sub
        Catch ex As System.Runtime.InteropServices.COMException
            Call showErrorMessage(True, ex, "COM Error.")
            Exit Sub
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
            Exit Sub
        Finally

        End Try
    End Sub

#End Region

#Region "Subs used to update table, zoom to feat, etc"
    ''' <summary>
    ''' Writes one feature's approval value (1 approved, 0 not) inside its own edit operation, using
    ''' an update cursor filtered by OID. If no feature has that OID, nothing is written and no
    ''' operation is started.
    ''' </summary>
    Private Sub CalcApprovedByOID(ByVal lOID As Long, ByVal iApp As Integer)
        Dim pQF As IQueryFilter = New QueryFilterClass
        Dim pFCursor As IFeatureCursor = Nothing
        Try
            If m_pQCWS Is Nothing Then Exit Sub
            If m_pEvtFC Is Nothing Then Exit Sub
            ' With OID field OBJECTID and OID 17, the filter is "OBJECTID = 17".
            pQF.WhereClause = m_pEvtFC.OIDFieldName & " = " & CStr(lOID)
            pFCursor = m_pEvtFC.Update(pQF, False)
            Dim pFeat As IFeature = pFCursor.NextFeature
            If pFeat Is Nothing Then Exit Sub
            m_pEditor.StartOperation()
            pFeat.Value(pFeat.Fields.FindField("HEMImpApproved")) = iApp
            pFCursor.UpdateFeature(pFeat)
            m_pEditor.StopOperation("Set Approved")
            pFeat = Nothing
            pQF = Nothing
            Exit Sub
        Catch ex As System.Runtime.InteropServices.COMException
            m_pEditor.StopOperation("Set Approved")
            Call showErrorMessage(True, ex, "COM Error.")
            Exit Sub
        Catch ex As Exception
            m_pEditor.StopOperation("Set Approved")
            Call showErrorMessage(True, ex, "HEM Error")
            Exit Sub
        Finally
            ' The update cursor is released at once rather than left for garbage collection.
            If Not pFCursor Is Nothing AndAlso IsComObject(pFCursor) Then ReleaseComObject(pFCursor)
        End Try
    End Sub

    ''' <summary>
    ''' Selects the given row, then zooms to its feature when m_bMoveRow is set; the selection
    ''' change also reaches dgvReview_SelectionChanged.
    ''' </summary>
    Private Sub MoveToNextRow(ByVal sIdx As Long)
        Try
            dgvReview.Rows(sIdx).Selected = True
            If m_pEvtFC Is Nothing Then Exit Sub
            If m_bMoveRow Then Call ZoomToFeat(sIdx)
            Exit Sub
        Catch ex As COMException
            Call showErrorMessage(True, ex, "COM Error.")
            Exit Sub
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Takes the OID from column 0 of the given row, finds the QC feature, zooms the map to it,
    ''' flashes it, and outlines it under the "SYNCDB" tag. FlashFeat uses the selected row, and
    ''' every caller passes the selected row's index, so both refer to the same feature.
    ''' </summary>
    Private Sub ZoomToFeat(ByVal sIdx As Long)
        Dim pQF As IQueryFilter = New QueryFilterClass
        Dim pFCursor As IFeatureCursor = Nothing
        Dim pFeat As IFeature
        Dim lOID As Long
        Try
            lOID = dgvReview.Rows(CInt(sIdx)).Cells(0).Value
            pQF.WhereClause = m_pEvtFC.OIDFieldName & " = " & lOID
            pFCursor = m_pEvtFC.Search(pQF, False)
            pFeat = pFCursor.NextFeature
            If pFeat Is Nothing Then Exit Sub
            Call ZoomToGeom(pFeat.ShapeCopy)
            System.Threading.Thread.Sleep(100)
            Call FlashFeat()
            OutLineCurrFeat(pFeat.ShapeCopy, "SYNCDB", -1)
            pFeat = Nothing
            pQF = Nothing
            System.GC.Collect()
            Exit Sub
        Catch ex As System.Runtime.InteropServices.COMException
            Call showErrorMessage(True, ex, "COM Error.")
            Exit Sub
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
            Exit Sub
        Finally
            If Not pFCursor Is Nothing AndAlso IsComObject(pFCursor) Then ReleaseComObject(pFCursor)
        End Try
    End Sub

    ''' <summary>
    ''' Flashes the selected row's feature. The shape is projected into the map's spatial reference,
    ''' and a symbol is chosen by geometry type with a NotXOrPen raster operation. Drawing it twice,
    ''' 100 ms apart, shows the shape and then erases it, leaving the display as it was.
    ''' </summary>
    Private Sub FlashFeat()
        Try
            Dim lCnt As Long
            Dim pFCursor As IFeatureCursor
            Dim pFeat As IFeature
            Dim pQF As IQueryFilter = New QueryFilterClass
            Dim lOID As Long
            lOID = dgvReview.Rows(dgvReview.SelectedRows(0).Index).Cells(0).Value
            pQF.WhereClause = m_pEvtFC.OIDFieldName & " = " & lOID
            pFCursor = m_pEvtFC.Search(pQF, False)
            pFeat = pFCursor.NextFeature
            Dim pMap As IMap = GetAV()
            Dim pGeom As IGeometry = pFeat.ShapeCopy
            ' Projecting a copy leaves the stored feature geometry unchanged.
            pGeom.Project(pMap.SpatialReference)
            Dim pSym As ISymbol
            Select Case pGeom.GeometryType
                Case esriGeometryType.esriGeometryPolyline
                    pSym = MakeLineSym(255, 5)
                Case esriGeometryType.esriGeometryPolygon
                    pSym = MakeFillSym(RGB(255, 0, 0))
                Case esriGeometryType.esriGeometryPoint
                    pSym = MakeMarkerSym(4)
            End Select
            pSym.ROP2 = esriRasterOpCode.esriROPNotXOrPen
            For lCnt = 1 To 2
                Threading.Thread.Sleep(100)
                Dim pDispCopy As IScreenDisplay = GetAV.ScreenDisplay
                With pDispCopy
                    ' Drawing bypasses the screen caches and goes straight to the display's device
                    ' context, so the flash is not kept in a cache.
                    .StartDrawing(.hDC, _
                        CShort(esriScreenCache.esriNoScreenCache))
                    .SetSymbol(pSym)
                    If pGeom.GeometryType = esriGeometryType.esriGeometryPolyline Then
                        .DrawPolyline(pGeom)
                    ElseIf pGeom.GeometryType = esriGeometryType.esriGeometryPoint Then
                        .DrawPoint(pGeom)
                    ElseIf pGeom.GeometryType = esriGeometryType.esriGeometryPolygon Then
                        .DrawPolygon(pGeom)
                    End If
                    .FinishDrawing()
                End With
                pDispCopy = Nothing
            Next
            Exit Sub
        Catch ex As System.Runtime.InteropServices.COMException
            Call showErrorMessage(True, ex, "COM Error.")
            Exit Sub
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
            Exit Sub
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Refills dgvReview from the QC class with either every feature or only those with
    ''' HEMImpApproved = 0. Row values come from GetGridRowArray, and rows whose success value is 0
    ''' get red text in column 2. A null approval value does not equal 0 in the filter, but
    ''' CalcApproved sets every feature to 0 or 1 first.
    ''' </summary>
    Private Sub LoadDataGrid()
        Dim pFCursor As IFeatureCursor = Nothing
        Dim pFeat As IFeature
        Dim pQF As IQueryFilter = New QueryFilterClass
        dgvReview.Rows.Clear()
        Dim lSuccess As Integer
        Dim sApp As String
        Dim pGridArray As Object()
        Try
            lSuccess = 0
            sApp = "No"
            If chkShowApproved.Checked Then
                pFCursor = m_pEvtFC.Search(Nothing, False)
            Else
                pQF.WhereClause = "HEMImpApproved = 0"
                pFCursor = m_pEvtFC.Search(pQF, False)
            End If
            pFeat = pFCursor.NextFeature
            Do Until pFeat Is Nothing
                pGridArray = GetGridRowArray(pFeat, False)
                ' Index 2 is the HEMImpSucc value and index 6 the approved text, in the order set
                ' by GetGridRowArray; a success value of -1 (no field) is not shown in red.
                lSuccess = pGridArray(2)
                sApp = pGridArray(6)
                ' m_bMoveRow is off during each Add so that the first added row becoming selected
                ' does not zoom the map, and it is on again after every row.
                m_bMoveRow = False
                dgvReview.Rows.Add(pGridArray)
                m_bMoveRow = True
                If lSuccess = 0 Then
                    dgvReview.Rows(dgvReview.RowCount - 1).Cells(2).Style.ForeColor = Color.Red
                    dgvReview.Rows(dgvReview.RowCount - 1).Cells(2).Style().SelectionForeColor = Color.Red
                End If
                dgvReview.Update()
                pGridArray = Nothing
                pFeat = pFCursor.NextFeature
            Loop
            Exit Sub
        Catch ex As System.Runtime.InteropServices.COMException
            Call showErrorMessage(True, ex, "COM Error.")
            Exit Sub
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
            Exit Sub
        Finally
            If Not pFCursor Is Nothing AndAlso IsComObject(pFCursor) Then ReleaseComObject(pFCursor)
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes approval for the whole QC class. It first sets every feature's HEMImpApproved to
    ''' 0 through an update cursor. It then reads the thresholds and, in one edit operation, sets
    ''' HEMImpApproved to 1 on each feature that meets them with HEMImpSucc = 1. Last it reloads the
    ''' grid and the counts label.
    ''' </summary>
    Private Sub CalcApproved()
        Dim pRowUpdCurs As ICursor = Nothing
        Dim pFCursor As IFeatureCursor = Nothing
        Dim bNeedToRemove As Boolean
        Dim pArea As Double
        Dim pCAC As Double
        Dim pDistance As Double
        Dim pLength As Double
        Dim pFeat As IFeature
        Dim pQF As IQueryFilter = New QueryFilterClass
        bNeedToRemove = False
        Dim pRow As IRowBuffer
        Try
            If m_pEvtFC Is Nothing Then
                MsgBox("QC featureclass has not been set.", MsgBoxStyle.Information, c_sMsgTitle)
                Exit Sub
            End If
            If m_pQCWS Is Nothing Then
                MsgBox("QC workspace is not set.", MsgBoxStyle.Information, c_sMsgTitle)
                Exit Sub
            End If
            pRowUpdCurs = m_pEvtFC.Update(Nothing, False)
            pRow = pRowUpdCurs.NextRow
            Do Until pRow Is Nothing
                pRow.Value(pRow.Fields.FindField("HEMImpApproved")) = 0
                pRowUpdCurs.UpdateRow(pRow)
                pRow = pRowUpdCurs.NextRow
            Loop
            pRow = Nothing
            ' An empty or non-numeric box makes CDbl throw; the reset to 0 above has already run
            ' when that happens.
            pDistance = CDbl(txtDistance.Text)
            pCAC = CDbl(txtCAC.Text)
            pLength = CDbl(txtLength.Text)
            pArea = CDbl(txtARea.Text)
            ' Each branch opens a parenthesis that is closed below. With distance 5 and length
            ' 10 a polyline class gets "(HEMMaxDist <= 5 AND HEMLengthPercChange <= 10) AND
            ' HEMImpSucc = 1".
            If m_pEvtFC.ShapeType = esriGeometryType.esriGeometryPoint Then
                ' Points test distance only: distance 2.5 gives "(HEMMaxDist <= 2.5) AND
                ' HEMImpSucc = 1".
                pQF.WhereClause = "(HEMMaxDist <= " & CStr(pDistance)
            ElseIf m_pEvtFC.ShapeType = esriGeometryType.esriGeometryPolyline Then
                pQF.WhereClause = "(HEMMaxDist <= " & CStr(pDistance) & " AND " _
                    & "HEMLengthPercChange <= " & CStr(pLength)
            ElseIf m_pEvtFC.ShapeType = esriGeometryType.esriGeometryPolygon Then
                ' For polygons a CAC at or above the threshold passes, while area change must be
                ' at or below it: CAC 0.9 and area 5 gives "(HEMCAC >= 0.9 AND HEMAreaPercChange
                ' <= 5) AND HEMImpSucc = 1".
                pQF.WhereClause = "(HEMCAC >= " & CStr(pCAC) & " AND " _
                    & "HEMAreaPercChange <= " & CStr(pArea)
            End If
            pQF.WhereClause = pQF.WhereClause & ") AND HEMImpSucc = 1"
            pFCursor = m_pEvtFC.Search(pQF, False)
            pFeat = pFCursor.NextFeature
            m_pEditor.StartOperation()
            Do Until pFeat Is Nothing
                ' Features without the approval field are passed over instead of raising an error.
                If pFeat.Fields.FindField("HEMImpApproved") > -1 Then
                    pFeat.Value(pFeat.Fields.FindField("HEMImpApproved")) = 1
                    pFeat.Store()
                End If
                pFeat = pFCursor.NextFeature
            Loop
            m_pEditor.StopOperation("HEM Import QC: Calc Approved")
            Call LoadDataGrid()
            Call UpdateApprovedLabel()
            pFeat = Nothing
            pQF = Nothing
            Exit Sub
        Catch ex As System.Runtime.InteropServices.COMException
            m_pEditor.StopOperation("")
            Call showErrorMessage(True, ex, "COM Error.")
            Exit Sub
        Catch ex As Exception
            m_pEditor.StopOperation("")
            Call showErrorMessage(True, ex, "HEM Error")
            Exit Sub
        Finally
            If Not pFCursor Is Nothing AndAlso IsComObject(pFCursor) Then ReleaseComObject(pFCursor)
            If Not pRowUpdCurs Is Nothing AndAlso IsComObject(pRowUpdCurs) Then ReleaseComObject(pRowUpdCurs)
        End Try
    End Sub

    ''' <summary>
    ''' Counts approved (1) and unapproved (0) features in two separate queries; features with any
    ''' other value fall into neither count. Any error blanks the label.
    ''' </summary>
    Private Sub UpdateApprovedLabel()
        Try
            Dim lA As Long = 0
            Dim lU As Long = 0
            Dim pQF As IQueryFilter = New QueryFilterClass
            pQF.WhereClause = "HEMImpApproved = 1"
            lA = m_pEvtFC.FeatureCount(pQF)
            pQF.WhereClause = "HEMImpApproved = 0"
            lU = m_pEvtFC.FeatureCount(pQF)
            lblApproved.Text = "Approved: " & CStr(lA) & "   Unapproved: " & CStr(lU)
            pQF = Nothing
        Catch ex As COMException
            lblApproved.Text = ""
            Exit Sub
        Catch ex As Exception
            lblApproved.Text = ""
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Builds the seven grid cell values for one feature: OID, reach code, success value, max
    ''' distance, percent change, CAC and approved text. On error it returns Nothing, which
    ''' UpdateDataGrid checks.
    ''' </summary>
    Private Function GetGridRowArray(ByVal pFeat As IFeature, _
        Optional ByVal bApprove As Boolean = False) As Object
        Dim sApproved As String
        Try
            Dim sReach As String = ""
            Dim lSucc As Long = -1
            Dim pMaxDist As Double = -1
            Dim sMaxDist As String = "N/A"
            Dim pAreaPerChg As Double = -1
            Dim sAreaChg As String = "N/A"
            Dim pCAC As Double = -1
            Dim sCAC As String = "N/A"
            sApproved = ""
            Dim lOID As Long = -1
            lOID = pFeat.OID
            ' ReachCode is used first, then FReachCode for multi-route data; with neither field
            ' the reach cell is empty.
            If pFeat.Fields.FindField("ReachCode") > -1 Then
                sReach = CStr(pFeat.Value(pFeat.Fields.FindField("ReachCode")))
            ElseIf pFeat.Fields.FindField("FReachCode") > -1 Then
                sReach = CStr(pFeat.Value(pFeat.Fields.FindField("FReachCode")))
            End If
            If Not pFeat.Fields.FindField("HEMLengthPercChange") = -1 Then
                If Not IsDBNull(pFeat.Value(pFeat.Fields.FindField("HEMLengthPercChange"))) Then
                    pAreaPerChg = CDbl(pFeat.Value(pFeat.Fields.FindField("HEMLengthPercChange")))
                    ' Values are rounded to 2 places here and MaxDist to 4 below; for example,
                    ' 12.34567 becomes 12.35. A value of -1 marks a missing or null field.
                    pAreaPerChg = Round(pAreaPerChg, 2)
                Else
                    pAreaPerChg = -1
                End If
                sAreaChg = CStr(pAreaPerChg)
            End If
            ' The percent-change slot is shared, and area is read after length, so a class with
            ' both fields shows the area change.
            If Not pFeat.Fields.FindField("HEMAreaPercChange") = -1 Then
                If Not IsDBNull(pFeat.Value(pFeat.Fields.FindField("HEMAreaPercChange"))) Then
                    pAreaPerChg = CDbl(pFeat.Value(pFeat.Fields.FindField("HEMAreaPercChange")))
                    pAreaPerChg = Round(pAreaPerChg, 2)
                Else
                    pAreaPerChg = -1
                End If
                sAreaChg = CStr(pAreaPerChg)
            End If
            If Not pFeat.Fields.FindField("HEMCAC") = -1 Then
                If Not IsDBNull(pFeat.Value(pFeat.Fields.FindField("HEMCAC"))) Then
                    pCAC = CDbl(pFeat.Value(pFeat.Fields.FindField("HEMCAC")))
                    pCAC = Round(pCAC, 2)
                Else
                    pCAC = -1
                End If
                sCAC = CStr(pCAC)
            End If
            ' A null success value becomes 0, which LoadDataGrid shows in red; a missing field
            ' gives -1.
            If Not pFeat.Fields.FindField("HEMImpSucc") = -1 Then
                If Not IsDBNull(pFeat.Value(pFeat.Fields.FindField("HEMImpSucc"))) Then
                    lSucc = CLng(pFeat.Value(pFeat.Fields.FindField("HEMImpSucc")))
                Else
                    lSucc = 0
                End If
            Else
                lSucc = -1
            End If
            If Not pFeat.Fields.FindField("HEMMaxDist") = -1 Then
                If Not IsDBNull(pFeat.Value(pFeat.Fields.FindField("HEMMaxDist"))) Then
                    pMaxDist = pFeat.Value(pFeat.Fields.FindField("HEMMaxDist"))
                    pMaxDist = Round(pMaxDist, 4)
                    sMaxDist = CStr(pMaxDist)
                Else
                    pMaxDist = -1
                    sMaxDist = "N/A"
                End If
            End If
            ' bApprove forces "Yes", as UpdateDataGrid needs. Otherwise 0 or null give "No", any
            ' other value gives "Yes", and a missing field leaves the text empty.
            If bApprove Then
                sApproved = "Yes"
            ElseIf Not pFeat.Fields.FindField("HEMImpApproved") = -1 Then
                If Not IsDBNull(pFeat.Value(pFeat.Fields.FindField("HEMImpApproved"))) Then
                    If pFeat.Value(pFeat.Fields.FindField("HEMImpApproved")) = 0 Then
                        sApproved = "No"
                    Else
                        sApproved = "Yes"
                    End If
                Else
                    sApproved = "No"
                End If
            End If
            Dim ag() As Object
            ' The order must match the grid columns: cell 0 is read for the OID by zoom, flash and
            ' approve, and cell 6 is toggled by CellContentClick.
            ag = New Object() {lOID, sReach, lSucc, pMaxDist, pAreaPerChg, pCAC, sApproved}
            Return ag
        Catch ex As System.Runtime.InteropServices.COMException
            Call showErrorMessage(True, ex, "COM Error.")
            Return Nothing
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Puts rows built from NewOIDs, each marked approved, in place of the selected grid row; a row
    ''' must be selected. The selected row is removed once, and each new row is inserted at that
    ''' index, so later OIDs end up above earlier ones. With OIDs 10 and 11 at index 3, row 3 holds
    ''' 11 and row 4 holds 10. With approved rows hidden, each inserted row is removed again and
    ''' only the counts change.
    ''' </summary>
    Public Sub UpdateDataGrid()
        Try
            Dim lSelRow As Long
            Dim lOID As Long
            Dim pGridArray As Object()
            Dim pFCursor As IFeatureCursor
            Dim pFeat As IFeature
            Dim pQF As IQueryFilter = New QueryFilterClass
            lSelRow = dgvReview.SelectedRows(0).Index

            For i As Integer = 0 To NewOIDs.Count - 1
                ' Elements are strings and are converted to Long for the OID filter.
                lOID = NewOIDs.Element(i)
                pQF.WhereClause = m_pEvtFC.OIDFieldName & _
                    " = " & CStr(lOID)
                pFCursor = m_pEvtFC.Search(pQF, False)
                pFeat = pFCursor.NextFeature
                If pFeat Is Nothing Then Exit Sub
                pGridArray = GetGridRowArray(pFeat, True)
                If pGridArray Is Nothing Then Exit Sub
                m_bMoveRow = False
                If i = 0 Then dgvReview.Rows.RemoveAt(lSelRow)
                dgvReview.Rows.Insert(lSelRow, pGridArray)
                If chkShowApproved.Checked = False Then
                    dgvReview.Rows.Remove(dgvReview.Rows(lSelRow))
                End If
            Next

            m_bMoveRow = True
            Call UpdateApprovedLabel()
            Exit Sub
        Catch ex As System.Runtime.InteropServices.COMException
            Call showErrorMessage(True, ex, "COM Error.")
            m_bMoveRow = True
            Exit Sub
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
            m_bMoveRow = True
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Appends text to the report as given; callers supply their own line breaks.
    ''' </summary>
    Private Sub UpdateReport(ByVal sStr As String)
        Try
            m_sReport = m_sReport & sStr
            Exit Sub
        Catch ex As COMException
            Call showErrorMessage(True, ex, "COM Error.")
            Exit Sub
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
            Exit Sub
        End Try

    End Sub
#End Region

End Class
