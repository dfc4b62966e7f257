' Provides the dialog for creating or editing one metadata process record and for choosing the
' source citation records tied to it. On load it fills a grid with every source citation row
' sorted by OID. It then either copies the edit row's values into the text boxes, or draws a fresh
' DuuID and a GUID process id for a new record. Saving runs VerifyInputs, writes the form values
' into a metadata row inside one editor operation and mirrors them in the calling form's grid,
' then copies the selected citations under the record's DuuID in a second operation. The calling
' frmMetaSelSess and the citation form frmMetaSrcCite pass control back and forth by hiding and
' showing each other, and citations made during an unsaved create session are deleted when this
' form closes.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.esriFramework
Imports ESRI.ArcGIS.ArcMapUI
Imports System.Runtime.InteropServices
Imports stdole
Imports System.Windows.Forms
Imports ESRI.ArcGIS.GeoDatabaseUI

Public Class frmMetaCreateSess

    ''' <summary>
    ''' Citation table that this form searches, sorts and writes, read through SourceCitationTable;
    ''' it must be set before the form loads because PopulateDataGridView sorts it on Load.
    ''' </summary>
    Dim m_pSrcCiteTab As ITable
    ''' <summary>
    ''' Metadata table in which a new record's row is created; an edit instead looks its row up
    ''' through GetMetadataRow.
    ''' </summary>
    Private m_pMetaTab As ITable
    ''' <summary>
    ''' Selection form that opened this one; its dgMetaSess grid is updated on save and it is
    ''' reshown when this form closes, so it must be set before either happens.
    ''' </summary>
    Private m_pCallingForm As frmMetaSelSess
    ''' <summary>
    ''' DuuID shared by the metadata row and its citations; drawn from GetNextID on create, read
    ''' from EditRow on edit, and used as the filter when unsaved citations are deleted.
    ''' </summary>
    Private m_lNewDuuID As Long
    Private m_pEditor As IEditor
    Private m_pRow As IRow
    ''' <summary>
    ''' Mode flag: "EDIT" (compared after UCase) loads EditRow and updates rows, while "CREATE"
    ''' enables default values and cleanup on close; any other value goes down the save path's
    ''' create branch but skips those two create-only steps.
    ''' </summary>
    Private m_sType As String = ""
    Private m_lOID As Long = 0
    ''' <summary>
    ''' Process identifier placed in slot 2 of the metadata array; a new GUID on create, the stored
    ''' META_PROCESSID on edit.
    ''' </summary>
    Private m_sMetaProcID As String = ""
    ' Set once the record is stored, so that closing the form later keeps its citations.
    Private m_bSaved As Boolean = False

    Public Property NewMetaProcID() As String
        Get
            NewMetaProcID = m_sMetaProcID
        End Get
        Set(ByVal Value As String)
            m_sMetaProcID = Value
        End Set
    End Property

    Public Property EditRow() As IRow
        Get
            EditRow = m_pRow
        End Get
        Set(ByVal Value As IRow)
            m_pRow = Value
        End Set
    End Property

    Public Property EditOID() As Long
        Get
            EditOID = m_lOID
        End Get
        Set(ByVal Value As Long)
            m_lOID = Value
        End Set
    End Property

    Public Property Type() As String
        Get
            Type = m_sType
        End Get
        Set(ByVal Value As String)
            m_sType = Value
        End Set
    End Property

    Public Property Editor() As IEditor
        Get
            Editor = m_pEditor
        End Get
        Set(ByVal Value As IEditor)
            m_pEditor = Value
        End Set
    End Property

    Public Property NewDuuID() As Long
        Get
            NewDuuID = m_lNewDuuID
        End Get
        Set(ByVal Value As Long)
            m_lNewDuuID = Value
        End Set
    End Property

    Public Property MetadataTable() As ITable
        Get
            MetadataTable = m_pMetaTab
        End Get
        Set(ByVal Value As ITable)
            m_pMetaTab = Value
        End Set
    End Property

    Public Property SourceCitationTable() As ITable
        Get
            SourceCitationTable = m_pSrcCiteTab
        End Get
        Set(ByVal Value As ITable)
            m_pSrcCiteTab = Value
        End Set
    End Property

    Public Property CallingForm() As frmMetaSelSess
        Get
            CallingForm = m_pCallingForm
        End Get
        Set(ByVal Value As frmMetaSelSess)
            m_pCallingForm = Value
        End Set
    End Property

    ''' <summary>Edit an existing source citation record.</summary>
    Private Sub cmdEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEdit.Click
        Try
            Dim pSrcCiteRow As IRow
            Dim pfrmMetaSrcCite As frmMetaSrcCite

            ' Exactly one grid row must be selected, because the citation form edits a single row
            ' and GetSrcCiteRow(0) reads only the first selection.
            If dgvSrcCite.SelectedRows.Count = 0 Then
                MsgBox("Must select one metadata record for editing.", MsgBoxStyle.Information, "HEM: Metadata")
                Exit Sub
            ElseIf dgvSrcCite.SelectedRows.Count > 1 Then
                MsgBox("Must select only one metadata record for editing.", MsgBoxStyle.Information, "HEM: Metadata")
                Exit Sub
            Else
                'get row to edit
                pSrcCiteRow = GetSrcCiteRow(0)
                'define form for editing
                pfrmMetaSrcCite = New frmMetaSrcCite
                ' The citation form gets this form as its caller so it can return here, and Type
                ' "EDIT" with the fetched row makes it update that row; the row is Nothing if its
                ' OID is no longer found in the table.
                pfrmMetaSrcCite.CallingForm = Me
                pfrmMetaSrcCite.EditRow = pSrcCiteRow
                pfrmMetaSrcCite.Text = "Edit Source Citation Record"
                pfrmMetaSrcCite.cmdOK.Text = "Save"
                pfrmMetaSrcCite.Type = "EDIT"
                pfrmMetaSrcCite.Editor = Editor
                pfrmMetaSrcCite.SrcCiteTab = mdlShared.SrcCiteTab
                'show form
                Me.Hide()
                ' This form is hidden, not closed, so its grid selection and typed values survive
                ' while the citation form is open.
                pfrmMetaSrcCite.Show(New clsModelessDialog(Application.hWnd))
                'release
                pSrcCiteRow = Nothing
            End If
        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch exp As Exception
            showErrorMessage(True, exp, "HEM Error")
        Finally

        End Try

    End Sub

    ''' <summary>Create a new source citation record.</summary>
    Private Sub cmdCreateSrcCit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCreateSrcCit.Click
        Try
            Dim pfrmMetaSrcCite As New frmMetaSrcCite

            ' A new citation receives this session's DuuID and process id, tying it to the record
            ' being built; if the record is never saved, FormClosing deletes every citation
            ' carrying that DuuID.
            pfrmMetaSrcCite.CallingForm = Me
            pfrmMetaSrcCite.SrcCiteTab = SourceCitationTable
            pfrmMetaSrcCite.Editor = Editor
            pfrmMetaSrcCite.NewDuuID = NewDuuID
            pfrmMetaSrcCite.MetaProcID = NewMetaProcID

            ' Hiding rather than closing keeps FormClosing and its citation cleanup from running
            ' while the citation form is open.
            Me.Hide()
            pfrmMetaSrcCite.Show(New clsModelessDialog(Application.hWnd))
        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch exp As Exception
            showErrorMessage(True, exp, "HEM Error")
        Finally

        End Try
    End Sub
    'deal with reshow of form fix to dialog issue
    Private Sub frmMetaCreateSess_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' CallingForm must be set before this form closes. It is shown again only while it is
        ' hidden (after a save it is already back on screen).
        If CallingForm.IsDisposed OrElse CallingForm.Visible Then Exit Sub
        CallingForm.Show(New clsModelessDialog(Application.hWnd))
    End Sub
    'cancel form
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Close raises FormClosing and FormClosed, so cancelling a create session deletes its
        ' unsaved citations and brings the selection form back; Dispose then frees the form's
        ' controls.
        Me.Hide()
        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>Textbox validation to set focus to next control.</summary>
    Private Sub txtNoEditor_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAddType.KeyDown, txtTelephone.KeyDown, txtStatProv.KeyDown, txtPostalCode.KeyDown, txtMetaDate.KeyDown, txtContEmail.KeyDown, txtProcDate.KeyDown
        ' Tab is taken over so it moves focus rather than being handled by the box; Shift+Tab
        ' passes False to ProcessTabKey to move backward.
        If e.KeyCode = Keys.Tab Then
            e.Handled = True
            If e.Modifiers = Keys.Shift Then
                ProcessTabKey(False)
            Else
                ProcessTabKey(True)
            End If
        End If
    End Sub
    'handle tab keypress and choose to use text editor
    Private Sub txtProcDesc_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtProcDesc.KeyDown, txtContOrg.KeyDown, txtAddress.KeyDown, txtCity.KeyDown, txtContInstr.KeyDown, txtDataCredit.KeyDown, txtCompRpt.KeyDown, txtAttAccRpt.KeyDown, txtHorAcc.KeyDown, txtMetaStdName.KeyDown, txtVertAcc.KeyDown, txtMetaStdVer.KeyDown, txtLogConsistRpt.KeyDown

        ' Ctrl+E opens the larger text editor for these long-text boxes; SuppressKeyPress stops
        ' the E from also being typed, and the box gets back either the edited text or its old
        ' text if the editor was cancelled.
        If e.KeyCode = Keys.E And e.Control = True Then
            e.SuppressKeyPress = True
            Dim pBox As TextBox
            Dim sTxt As String

            pBox = sender
            sTxt = GetTextInput(pBox)
            pBox.Text = sTxt
        ElseIf e.KeyCode = Keys.Tab Then
            e.Handled = True
            If e.Modifiers = Keys.Shift Then
                ProcessTabKey(False)
            Else
                ProcessTabKey(True)
            End If
        End If
    End Sub
    'suppress the tab character
    Private Sub txtProcDesc_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtProcDesc.KeyPress, txtContOrg.KeyPress, txtAddress.KeyPress, txtCity.KeyPress, txtContInstr.KeyPress, txtDataCredit.KeyPress, txtMetaDate.KeyPress, txtCompRpt.KeyPress, txtAttAccRpt.KeyPress, txtHorAcc.KeyPress, txtMetaStdName.KeyPress, txtContEmail.KeyPress, txtVertAcc.KeyPress, txtMetaStdVer.KeyPress, txtProcDate.KeyPress, txtLogConsistRpt.KeyPress, txtStatProv.KeyPress, txtPostalCode.KeyPress, txtTelephone.KeyPress, txtAddType.KeyPress

        ' KeyDown has already moved focus for Tab, but the character still arrives here; marking
        ' it handled stops a tab from being inserted into the text.
        If e.KeyChar = Convert.ToChar(Keys.Tab) Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>Create a meta_process related table and insert a new meta data record.</summary>
    Private Sub cmdCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCreate.Click
        Try
            Dim pMetaRow As IRow
            Dim aMeta() As Object
            ' Records whether Editor.StartOperation has run, so the handlers abort only an
            ' operation that this click opened.
            Dim bOpen As Boolean = False
            Try
                'validate form
                If Not VerifyInputs() Then Exit Sub

                Dim sMsg As String
                Dim sSrcCiteID As String = ""
                Dim lFld As Integer

                'open edit operation
                Editor.StartOperation()
                bOpen = True

                ' Edit mode re-reads the stored row by EditRow's OID and overwrites the selected
                ' row of the caller's grid in place; create mode makes a new row first so its OID
                ' can go into slot 0, then appends a grid row.
                If UCase(Type) = ("EDIT") Then
                    'edit
                    'get edit row
                    pMetaRow = GetMetadataRow(EditRow.OID)
                    'write input values
                    aMeta = GetMetaArray(pMetaRow.OID)
                    'update edited row
                    CallingForm.dgMetaSess.SelectedRows(0).SetValues((aMeta))
                Else
                    'create
                    'create new meta row with processid
                    pMetaRow = MetadataTable.CreateRow
                    'write the input values
                    aMeta = GetMetaArray(pMetaRow.OID)
                    'add values to grid view
                    CallingForm.dgMetaSess.Rows.Add(aMeta)
                End If

                'write info from grid or controls to table
                For lFld = 1 To pMetaRow.Fields.FieldCount - 1
                    ' Field positions and array slots must line up: field 1 takes aMeta(1), the
                    ' DuuID, field 2 aMeta(2), the process id, and so on, while field 0, the OID,
                    ' is skipped because the table assigns it.
                    Dim sVal As String
                    sVal = aMeta(lFld)
                    'validate and set row fields, clean data, write
                    CalcInputValueToRow(pMetaRow, lFld, sVal)

                Next lFld
                'store the row
                pMetaRow.Store()
                'close edit operation
                Editor.StopOperation("Create Metadata")
                ' The metadata operation is closed and the record marked saved before the citation
                ' copies, which run in their own operation; a failure there is reported and
                ' aborted inside UpdateSourceCitation and leaves the stored metadata row in place.
                bOpen = False
                m_bSaved = True
                'get sMetaProcID for source citation
                sSrcCiteID = aMeta(2)
                'update source citation with new DuuID value
                UpdateSourceCitation(sSrcCiteID)

                'tell the user
                If UCase(Type) = ("EDIT") Then
                    ' The OID and process id in the message come from slots 0 and 2 of the same
                    ' array that was written to the table.
                    sMsg = "Metadata record has been updated." & vbCrLf & vbCrLf & "OID: " & aMeta(0) & vbCrLf & "Meta_ProcessID:  " & aMeta(2)
                Else
                    sMsg = "New Metadata record added to table." & vbCrLf & vbCrLf & "OID: " & aMeta(0) & vbCrLf & "Meta_ProcessID:  " & aMeta(2)
                End If
                MsgBox(sMsg, MsgBoxStyle.Information, "HEM Metadata")
                'release array
                aMeta = Nothing
                'close form
                Me.Hide()
                'scroll to the last row
                If m_pCallingForm.dgMetaSess.Rows.Count > 0 Then m_pCallingForm.dgMetaSess.FirstDisplayedScrollingRowIndex = m_pCallingForm.dgMetaSess.Rows.Count - 1
                'reshow calling form
                m_pCallingForm.Show()
            Catch ex As COMException
                showErrorMessage(True, ex, "COM Error.")
                ' The operation started for this save is aborted here, so a failed write
                ' does not leave it open.
                If bOpen Then Editor.AbortOperation()
            Catch exp As Exception
                showErrorMessage(True, exp, "HEM Error")
                If bOpen Then Editor.AbortOperation()
            Finally

            End Try
        Catch ex As COMException
            ' Catches anything raised while the inner handlers themselves report or abort.
            showErrorMessage(True, ex, "COM Error.")
        Catch exp As Exception
            showErrorMessage(True, exp, "HEM Error")
        Finally

        End Try
    End Sub
    'remove the unsaved source citations when closing
    Private Sub frmMetaCreateSess_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'remove the source citation set
        If Type = ("CREATE") And Not m_bSaved Then RemoveSrcCite(NewDuuID)

    End Sub
    'load form and tooltips
    Private Sub frmMetaCreateSess_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs after the caller has set Type, the tables, Editor and CallingForm, since every step
        ' below reads them.
        Try
            Dim lNewID As Long
            'load form
            'set tooltips
            tTip.SetToolTip(txtProcDesc, "Explanation of the process, including parameters or tolerance.")
            tTip.SetToolTip(txtProcDate, "Date when the process was completed.")
            tTip.SetToolTip(txtAttAccRpt, "Explanation of entities and assignments of values in dataset.")
            tTip.SetToolTip(txtLogConsistRpt, "Explanation of fidelity of relationships in dataset, and tests used.")
            tTip.SetToolTip(txtCompRpt, "Information about omission, criteria, definitions used to derive dataset.")
            tTip.SetToolTip(txtHorAcc, "Horizontal coordinate measurements and description of tests used.")
            tTip.SetToolTip(txtVertAcc, "Vertical coordinate measurements and description of tests used.")
            tTip.SetToolTip(txtMetaStdName, "Name of the metadata standard used to document the dataset.")
            tTip.SetToolTip(txtMetaStdVer, "Identification of the version of the metadata standard used to document the dataset.")
            tTip.SetToolTip(txtMetaDate, "Date the metadata was last created or updated.")
            tTip.SetToolTip(txtDataCredit, "Recognition of those who contributed to the dataset.")
            tTip.SetToolTip(txtContOrg, "Name or organization to which  type of contact applies.")
            tTip.SetToolTip(txtAddType, "Information provided about the address, i.e. mailing, physical, etc.")
            tTip.SetToolTip(txtAddress, "Address line for the address.")
            tTip.SetToolTip(txtCity, "City of the address.")
            tTip.SetToolTip(txtStatProv, "State or province of the address.")
            tTip.SetToolTip(txtPostalCode, "Zip or other postal code of the address.")
            tTip.SetToolTip(txtTelephone, "Telephone number to reach organization or individual.")
            tTip.SetToolTip(txtContInstr, "Supplemental instructions to contact organization or individual.")
            tTip.SetToolTip(txtContEmail, "Email address to reach contact organization or individual.")
            tTip.SetToolTip(cmdCreate, "Create or save metadata record.")
            tTip.SetToolTip(cmdCreateSrcCit, "Create source citation record.")
            tTip.SetToolTip(cmdEdit, "Edit source citation record.")
            tTip.SetToolTip(cmdCancel, "Close metadata form.")

            'populate datagridview
            Cursor.Current = Cursors.WaitCursor
            ' DoEvents lets the wait cursor appear before the table sort and grid fill, which can
            ' take a while on a large citation table.
            System.Windows.Forms.Application.DoEvents()
            'get all the related source citations
            PopulateDataGridView()

            Cursor.Current = System.Windows.Forms.Cursors.Default

            ' The grid is filled first, so in EDIT mode its selected rows are matched against
            ' NewDuuID as it was set before the form loaded; PopulateEditForm reads DUUID from
            ' EditRow only after that.
            If UCase(Type) = ("EDIT") Then
                PopulateEditForm()
            Else
                'set nextid
                lNewID = GetNextID(2)
                ' A create session gets its DuuID and process id before any citation can be made,
                ' so the citation form and the delete-on-close filter both have them.
                NewDuuID = lNewID
                NewMetaProcID = GetNewGuid()
            End If

            ' Default text comes from the HEM configuration only for CREATE sessions with
            ' MetadataUseDefaultContInfo on; both dates start as today in MM/dd/yyyy, the same
            ' format ProcessDate and GetValue produce.
            If MetadataUseDefaultContInfo And Type = ("CREATE") Then
                'populate defaults
                txtContOrg.Text = GetHEMConfigByKey(HEMConfig.ContInfoContOrg)
                txtAddType.Text = GetHEMConfigByKey(HEMConfig.ContInfoAddType)
                txtAddress.Text = GetHEMConfigByKey(HEMConfig.ContInfoAddress)
                txtCity.Text = GetHEMConfigByKey(HEMConfig.ContInfoCity)
                txtStatProv.Text = GetHEMConfigByKey(HEMConfig.ContInfoState)
                txtPostalCode.Text = GetHEMConfigByKey(HEMConfig.ContInfoPostalCode)
                txtTelephone.Text = GetHEMConfigByKey(HEMConfig.ContInfoTelephone)
                txtContInstr.Text = GetHEMConfigByKey(HEMConfig.ContInfoInstructions)
                txtContEmail.Text = GetHEMConfigByKey(HEMConfig.ContInfoEmail)

                txtProcDesc.Text = GetHEMConfigByKey(HEMConfig.MetaProcDesc)
                txtAttAccRpt.Text = GetHEMConfigByKey(HEMConfig.MetaAttAccRpt)
                txtLogConsistRpt.Text = GetHEMConfigByKey(HEMConfig.MetaLogicConsistRpt)
                txtCompRpt.Text = GetHEMConfigByKey(HEMConfig.MetaCompleteRpt)
                txtHorAcc.Text = GetHEMConfigByKey(HEMConfig.MetaHorizPosAccRpt)
                txtVertAcc.Text = GetHEMConfigByKey(HEMConfig.MetaVertPosAccRpt)
                txtMetaStdName.Text = GetHEMConfigByKey(HEMConfig.MetaStandardName)
                txtMetaStdVer.Text = GetHEMConfigByKey(HEMConfig.MetaStandardVersion)
                txtDataCredit.Text = GetHEMConfigByKey(HEMConfig.MetaDatasetCredit)
                txtProcDate.Text = Format(Now, "MM/dd/yyyy")
                txtMetaDate.Text = Format(Now, "MM/dd/yyyy")
            End If

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch exp As Exception
            showErrorMessage(True, exp, "HEM Error")
        Finally

        End Try

    End Sub
    'validate usercontrol textboxes
    Private Sub ValidateTextBox(ByVal pBox As TextBox)
        Try
            ' Whitespace-only text counts as blank. The error icon is shown and focus is pulled
            ' back, but the Validating event is never cancelled.
            If pBox.Text.Trim = ("") Then
                errProv.SetError(pBox, "Metadata field can not be blank.")
                pBox.Focus()
            Else
                ' Only this box's error is removed; errors on other controls remain.
                errProv.SetError(pBox, "")

            End If

        Catch ex As Exception
        End Try
    End Sub
    'validate incompatible masktext date values at same time as general validating event
    Private Sub ValidateTextBox(ByVal pBox As MaskedTextBox)

        Try
            ' With the date mask unfilled, Text holds only the blank positions and separators, so
            ' this exact string means no date was typed; a partly typed date passes here and is
            ' left to VerifyInputs.
            If pBox.Text = ("  /  /") Then
                errProv.SetError(pBox, "Metadata field can not be blank.")
                pBox.Focus()
            Else
                errProv.SetError(pBox, "")

            End If

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>validate text box content</summary>
    Private Sub TextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtProcDesc.Validating, txtContOrg.Validating, txtAddress.Validating, txtCity.Validating, txtContInstr.Validating, txtDataCredit.Validating, txtCompRpt.Validating, txtAttAccRpt.Validating, txtHorAcc.Validating, txtMetaStdName.Validating, txtVertAcc.Validating, txtMetaStdVer.Validating, txtLogConsistRpt.Validating, txtAddType.Validating, txtStatProv.Validating, txtTelephone.Validating, txtPostalCode.Validating, txtContEmail.Validating

        Try
            'validate if blank or not
            Dim pBox As TextBox
            Dim sName As String
            Dim sMod As String

            ' One handler serves all the listed boxes, so the sender's Name picks which rule
            ' applies.
            pBox = sender
            sName = pBox.Name
            'get metadata mode
            sMod = MetadataReqFields.ToUpper

            ' Process description is required in every mode, so it is checked and the mode tests
            ' are skipped.
            Select Case sName
                Case "txtProcDesc"
                    'validate
                    ValidateTextBox(pBox)
                    Exit Sub
            End Select

            ' In contact mode only the nine contact boxes are checked; the other boxes are not
            ' touched and keep any error icon they already have.
            If sMod = "CONTACT FIELDS REQUIRED" Then
                'validate only the contact fields
                Select Case sName
                    Case "txtContOrg", "txtAddType", "txtCity", "txtAddress", "txtContEmail", "txtContInstr", "txtPostalCode", "txtStatProv", "txtTelephone"
                        ValidateTextBox(pBox)
                End Select
            End If

            ' All-fields mode checks every box that reaches here; the two mode strings differ, so
            ' no box is checked twice.
            If sMod = "ALL FIELDS REQUIRED" Then
                'validate everything
                ValidateTextBox(pBox)
            End If

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>Masked textbox validation</summary>
    Private Sub MaskedBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtMetaDate.Validating, txtProcDate.Validating
        Try
            'validate if blank or not
            Dim pBox As MaskedTextBox
            Dim sName As String
            Dim sMod As String

            pBox = sender
            sName = pBox.Name
            'get metadata mode
            sMod = MetadataReqFields.ToUpper

            ' Process date is required in every mode, while metadata date is required only in
            ' all-fields mode, matching VerifyInputs.
            If sName = ("txtProcDate") Then
                ValidateTextBox(pBox)
                Exit Sub
            End If

            If sMod = "ALL FIELDS REQUIRED" Then
                ValidateTextBox(pBox)
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Remove record of associated source citation</summary>
    Private Sub RemoveSrcCite(ByVal lDuuID As Long)
        ' Lets the handlers abort only an operation this method actually opened.
        Dim bOpen As Boolean = False
        Try

            Dim pQueryFilter As IQueryFilter

            pQueryFilter = New QueryFilter
            ' Every citation row carrying this DuuID is removed; for example DuuID 57 gives the
            ' filter "DUUID = 57", and DeleteSearchedRows deletes all matches in one call inside a
            ' single editor operation.
            pQueryFilter.WhereClause = "DUUID = " & lDuuID
            Editor.StartOperation()
            bOpen = True

            'delete the rows
            SourceCitationTable.DeleteSearchedRows(pQueryFilter)
            Editor.StopOperation("Delete Source Citation")

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
            If bOpen Then Editor.AbortOperation()
        Catch exp As Exception
            showErrorMessage(True, exp, "HEM Error")
            If bOpen Then Editor.AbortOperation()
        Finally

        End Try
    End Sub

    ''' <summary>Set edit values from related meta_process row</summary>
    Private Sub PopulateEditForm()
        Dim sOIDFld As String
        Dim lFld As Long
        Dim sFld As String
        Dim sVal As String

        Try
            'if has row then populate row info
            If EditRow Is Nothing Then Exit Sub

            'get the oid fieldname
            sFld = ""
            ' The OID field name is fetched once so that the Select Case below can match the OID
            ' column by name.
            sOIDFld = EditRow.Table.OIDFieldName

            'iterate thru the fields
            For lFld = 0 To EditRow.Fields.FieldCount - 1

                sFld = EditRow.Fields.Field(lFld).Name

                'get the field value as text
                sVal = GetValue(lFld, EditRow)
                ' GetValue already returns "" for database nulls; a stored literal text "NULL", in
                ' any letter case, is also shown as empty.
                If UCase(sVal) = ("NULL") Then
                    sVal = ""
                End If

                'set the value
                Select Case UCase(sFld)
                    ' The fixed field names below are matched after UCase, and unlisted fields are
                    ' ignored; the OID, DuuID and process id go to properties rather than boxes,
                    ' so a later save writes back the same identifiers.
                    Case sOIDFld
                        EditOID = sVal
                    Case "DUUID"
                        NewDuuID = sVal
                    Case "META_PROCESSID"
                        NewMetaProcID = sVal
                    Case "PROCESSDESCRIPTION"
                        txtProcDesc.Text = sVal
                        ' Clears the selection left by setting Text, so the description does not
                        ' open highlighted.
                        txtProcDesc.SelectionLength = 0
                    Case "PROCESSDATE"
                        txtProcDate.Text = sVal
                    Case "ATTRIBUTEACCURACYREPORT"
                        txtAttAccRpt.Text = sVal
                    Case "LOGICALCONSISTENCYREPORT"
                        txtLogConsistRpt.Text = sVal
                    Case "COMPLETENESSREPORT"
                        txtCompRpt.Text = sVal
                    Case "HORIZPOSITIONALACCURACYREPORT"
                        txtHorAcc.Text = sVal
                    Case "VERTPOSITIONALACCURACYREPORT"
                        txtVertAcc.Text = sVal
                    Case "METADATASTANDARDNAME"
                        txtMetaStdName.Text = sVal
                    Case "METADATASTANDARDVERSION"
                        txtMetaStdVer.Text = sVal
                    Case "METADATADATE"
                        txtMetaDate.Text = sVal
                    Case "DATASETCREDIT"
                        txtDataCredit.Text = sVal
                    Case "CONTACTORGANIZATION"
                        txtContOrg.Text = sVal
                    Case "ADDRESSTYPE"
                        txtAddType.Text = sVal
                    Case "ADDRESS"
                        txtAddress.Text = sVal
                    Case "CITY"
                        txtCity.Text = sVal
                    Case "STATEORPROVINCE"
                        txtStatProv.Text = sVal
                    Case "POSTALCODE"
                        txtPostalCode.Text = sVal
                    Case "CONTACTVOICETELEPHONE"
                        txtTelephone.Text = sVal
                    Case "CONTACTINSTRUCTIONS"
                        txtContInstr.Text = sVal
                    Case "CONTACTEMAILADDRESS"
                        txtContEmail.Text = sVal
                End Select

            Next lFld

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch exp As Exception
            showErrorMessage(True, exp, "HEM Error")
        Finally

        End Try
    End Sub
    ''' <summary>Get the meta_process row with the given OID.</summary>
    Private Function GetMetadataRow(ByVal lOID As Long) As IRow
        Dim pCursor As ICursor
        Dim pRow As IRow
        Dim pQueryFilter As IQueryFilter = New QueryFilter

        Try
            ' The OID filter matches at most one row; for example OID 12 gives "<OID field> = 12".
            ' The False argument asks for a non-recycling cursor, so the row returned stays valid
            ' after the cursor is released.
            pQueryFilter.WhereClause = MetadataTab.OIDFieldName & " = " & lOID
            pCursor = MetadataTab.Search(pQueryFilter, False)

            pRow = pCursor.NextRow
            ' A missing row is reported and Nothing is returned; in cmdCreate the next use of that
            ' row then raises, and its handlers abort the open operation.
            If pRow Is Nothing Then
                MsgBox("No metadata record found for OID: " & lOID, MsgBoxStyle.Information, "HEM: Metadata")
                GetMetadataRow = Nothing
            Else
                GetMetadataRow = pRow
            End If

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch exp As Exception
            showErrorMessage(True, exp, "HEM Error")
        Finally
            pQueryFilter = Nothing
            pCursor = Nothing
            ' Forcing a collection after dropping the cursor lets its COM wrapper be released
            ' promptly, which frees the underlying cursor.
            GC.Collect()

        End Try
    End Function
    ''' <summary>Get the source citation values for an instance of the source citation.</summary>
    Private Function GetSrcCiteRowArray(ByVal iIdx As Long) As Object
        Dim pRow As IRow
        Dim sVal As String
        Dim lFld As Integer
        ' Fixed 15 slots, indexes 0 to 14; a table with more fields raises inside the loop, and
        ' the handlers report it and return Nothing. UpdateSourceCitation reads slot 0 as the OID
        ' and slot 13 as the DuuID.
        Dim pObj(14) As Object

        Try
            ' Reads the iIdx-th selected grid row's citation; if that row is not found,
            ' pRow.Fields raises and the handlers return Nothing.
            pRow = GetSrcCiteRow(iIdx)

            For lFld = 0 To pRow.Fields.FieldCount - 1

                'set the value
                sVal = GetValue(lFld, pRow)
                pObj(lFld) = (sVal)
            Next

            GetSrcCiteRowArray = pObj

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
            GetSrcCiteRowArray = Nothing
        Catch exp As Exception
            showErrorMessage(True, exp, "HEM Error")
            GetSrcCiteRowArray = Nothing
        Finally

        End Try
    End Function
    ''' <summary>Get the source citation associated with this metadata instance.</summary>
    Private Function GetSrcCiteRow(ByVal iIdx As Long) As IRow
        Dim pCursor As ICursor
        Dim pRow As IRow
        Dim pQueryFilter As IQueryFilter = New QueryFilter
        Dim lOID As Long

        Try
            ' With nothing selected there is no OID to look up, so Nothing is returned at once;
            ' otherwise cell 0 of the selected grid row is read as the citation OID.
            If dgvSrcCite.SelectedRows.Count = 0 Then
                GetSrcCiteRow = Nothing
                Exit Function
            End If
            'get the related source citation record
            lOID = dgvSrcCite.SelectedRows(iIdx).Cells(0).Value
            'gets row regardless of edit session
            pQueryFilter.WhereClause = SourceCitationTable.OIDFieldName & " = " & lOID
            'gets row regardless of edit session
            pCursor = SourceCitationTable.Search(pQueryFilter, False)

            ' The row comes from the table, not the grid, so it carries the stored values; a
            ' missing OID gives Nothing rather than an error.
            pRow = pCursor.NextRow
            If pRow Is Nothing Then
                GetSrcCiteRow = Nothing
                Exit Function
            End If

            pQueryFilter = Nothing
            pCursor = Nothing
            GetSrcCiteRow = pRow

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
            GetSrcCiteRow = Nothing
        Catch exp As Exception
            showErrorMessage(True, exp, "HEM Error")
            GetSrcCiteRow = Nothing
        Finally
            pCursor = Nothing
            pQueryFilter = Nothing
            GC.Collect()
        End Try
    End Function
    ''' <summary>Copy the selected source citation records to the new DuuID and process id.</summary>
    Private Sub UpdateSourceCitation(ByVal sMetaProcID As String)
        Dim sValArr() As Object
        Dim pSrcRow As IRow
        Dim iSel As Integer
        Dim sVal As String
        Dim lFld As Integer
        Dim lSrcID As Long

        Try
            sValArr = Nothing
            ' Sized to the same 15 slots as GetSrcCiteRowArray, though each pass of the loop
            ' replaces it with that method's array.
            ReDim sValArr(14)
            ' One edit operation wraps all copies. Any error aborts it in the handlers below.
            Editor.StartOperation()

            'iterate thru source citation records related to the metadata
            For iSel = 0 To dgvSrcCite.SelectedRows.Count - 1

                ' Each selected grid row is read back from the table; a row that cannot be read
                ' comes back Nothing and is skipped.
                sValArr = GetSrcCiteRowArray(iSel)

                If Not sValArr Is Nothing Then

                    ' In EDIT mode a selected citation whose DuuID, slot 13, already equals the
                    ' record's DuuID is left alone; any other selected citation is copied into a
                    ' new row tagged with this DuuID and process id, so the source row keeps its
                    ' own record.
                    If UCase(Type) = ("EDIT") Then

                        'skip citations already linked to this record
                        If NewDuuID <> sValArr(13) Then

                            'create a new related source citation record
                            pSrcRow = SourceCitationTable.CreateRow
                            ' Field 0, the OID, is skipped because CreateRow assigns it; DUUID and
                            ' META_PROCESSID are replaced by name, and every other field copies
                            ' the source value through CalcInputValueToRow.
                            For lFld = 1 To pSrcRow.Fields.FieldCount - 1

                                sVal = sValArr(lFld)

                                If UCase(pSrcRow.Fields.Field(lFld).Name) = "DUUID" Then
                                    'set the value
                                    pSrcRow.Value(lFld) = NewDuuID
                                ElseIf UCase(pSrcRow.Fields.Field(lFld).Name) = "META_PROCESSID" Then
                                    'set the value
                                    pSrcRow.Value(lFld) = sMetaProcID
                                Else
                                    'set the value
                                    CalcInputValueToRow(pSrcRow, lFld, sVal)
                                End If
                            Next lFld
                            'store the row
                            pSrcRow.Store()
                        End If

                    Else

                        ' In create mode the check is by OID. A selected row that already carries
                        ' the new DuuID, as rows made through the citation form this session do,
                        ' is skipped, and any other selected citation is copied; for example
                        ' selected OIDs 4 and 9, where 9 was made here, give one new copy, of 4.
                        lSrcID = 0
                        lSrcID = sValArr(0)
                        'skip citations already created
                        If Not SourceCiteExists(NewDuuID, lSrcID) Then

                            'create a new related source citation record
                            pSrcRow = SourceCitationTable.CreateRow
                            For lFld = 1 To pSrcRow.Fields.FieldCount - 1

                                sVal = sValArr(lFld)

                                If UCase(pSrcRow.Fields.Field(lFld).Name) = "DUUID" Then
                                    'set the value
                                    pSrcRow.Value(lFld) = NewDuuID
                                ElseIf UCase(pSrcRow.Fields.Field(lFld).Name) = "META_PROCESSID" Then
                                    'set the value
                                    pSrcRow.Value(lFld) = sMetaProcID
                                Else
                                    'set the value
                                    CalcInputValueToRow(pSrcRow, lFld, sVal)
                                End If
                            Next lFld
                            'store the row
                            pSrcRow.Store()

                        End If

                    End If
                End If

            Next iSel

            ' Stopping once after the loop makes all copies a single operation; any error in the
            ' loop lands in a handler that aborts the whole batch, so none of the copies are kept.
            Editor.StopOperation("Update SourceCitation")

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
            Editor.AbortOperation()
        Catch exp As Exception
            showErrorMessage(True, exp, "HEM Error")
            Editor.AbortOperation()
        Finally

        End Try
    End Sub
    'check whether source citation already created in table
    Private Function SourceCiteExists(ByVal sDuuID As String, ByVal lOID As String) As Boolean
        Dim pQueryFilter As IQueryFilter
        Dim iCnt As Integer
        Try
            pQueryFilter = New QueryFilter
            ' Both arguments are joined into the filter as text; for example DuuID 57 and OID 9
            ' give "DUUID = 57 AND <OID field> = 9", and a count above zero means the row exists.
            ' A query error returns False, so the caller goes on to copy the row.
            pQueryFilter.WhereClause = "DUUID = " & sDuuID & " AND " & SourceCitationTable.OIDFieldName & " = " & lOID
            iCnt = SourceCitationTable.RowCount(pQueryFilter)
            If iCnt > 0 Then
                SourceCiteExists = True
            Else
                SourceCiteExists = False
            End If

        Catch ex As Exception
            SourceCiteExists = False
        End Try
    End Function
    ''' <summary>String value to be written to table as date</summary>
    Private Function ProcessDate(ByVal sDate As String) As String
        Try
            ' Any string that IsDate accepts is rewritten as MM/dd/yyyy; anything else, including
            ' an unfilled mask, becomes "", so the field is written blank.
            If IsDate(sDate) Then
                sDate = Format(CDate(sDate), "MM/dd/yyyy")
                ProcessDate = sDate
            Else
                ProcessDate = ""
            End If

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch exp As Exception
            showErrorMessage(True, exp, "HEM Error")
        Finally

        End Try
    End Function
    ''' <summary>Get array value of meta_db values</summary>
    Private Function GetMetaArray(ByVal lOID As Long) As Object

        Try
            ' 24 slots, with 0 to 22 filled in the metadata table's field order (OID, DuuID,
            ' process id, then the form values) and slot 23 left Nothing. cmdCreate writes slot n
            ' to field n, and the caller's grid receives the same array, so its columns follow the
            ' same order.
            Dim pArray(23) As Object

            pArray(0) = lOID
            pArray(1) = NewDuuID
            pArray(2) = NewMetaProcID
            ' Text values are trimmed so leading and trailing spaces are never stored; the two
            ' dates go through ProcessDate.
            pArray(3) = Trim(txtProcDesc.Text)
            pArray(4) = ProcessDate(Trim(txtProcDate.Text))
            pArray(5) = Trim(txtAttAccRpt.Text)
            pArray(6) = Trim(txtLogConsistRpt.Text)
            pArray(7) = Trim(txtCompRpt.Text)
            pArray(8) = Trim(txtHorAcc.Text)
            pArray(9) = Trim(txtVertAcc.Text)
            pArray(10) = Trim(txtMetaStdName.Text)
            pArray(11) = Trim(txtMetaStdVer.Text)
            pArray(12) = ProcessDate(Trim(txtMetaDate.Text))
            pArray(13) = Trim(txtDataCredit.Text)
            pArray(14) = Trim(txtContOrg.Text)
            pArray(15) = Trim(txtAddType.Text)
            pArray(16) = Trim(txtAddress.Text)
            pArray(17) = Trim(txtCity.Text)
            pArray(18) = Trim(txtStatProv.Text)
            pArray(19) = Trim(txtPostalCode.Text)
            pArray(20) = Trim(txtTelephone.Text)
            pArray(21) = Trim(txtContInstr.Text)
            pArray(22) = Trim(txtContEmail.Text)

            'return array
            GetMetaArray = pArray

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch exp As Exception
            showErrorMessage(True, exp, "HEM Error")
        Finally

        End Try
    End Function
    ''' <summary>Get text from text editor</summary>
    Private Function GetTextInput(ByVal txtBox As TextBox) As String
        Try
            Dim pfrmText As New frmTextInput
            Dim sText As String = ""

            'set form controls
            pfrmText.txtInput.MaxLength = txtBox.MaxLength()
            pfrmText.txtInput.Text = txtBox.Text()
            pfrmText.fraText.Text = " " & txtBox.Tag & "   " & "Max Char: " & txtBox.MaxLength

            'show as modal
            pfrmText.ShowDialog()

            'check for cancel
            If pfrmText.UseText = True Then
                sText = pfrmText.InputText()
            Else
                sText = txtBox.Text
            End If

            'release form
            pfrmText.Dispose()
            pfrmText = Nothing

            'send data back to txtBox
            GetTextInput = sText

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch exp As Exception
            showErrorMessage(True, exp, "HEM Error")
        Finally

        End Try
    End Function

    ''' <summary>Populate data grid with associated source citation records, or all records for source citation table.</summary>
    Public Sub PopulateDataGridView()
        Dim pCurs As ICursor
        Dim pRow As IRow
        Dim iCnt As Long
        Dim iSel As Long
        Dim sVal() As Object
        Dim pTabSort As ITableSort
        Dim lDuuID As Long

        Try
            'get the rows
            iCnt = 0
            iSel = 0
            'sort the data
            pTabSort = New TableSort
            ' Every citation row is listed, not only those of this record, in ascending OID order;
            ' Sort(Nothing) runs without a progress callback.
            With pTabSort
                .Fields = SourceCitationTable.OIDFieldName
                .Ascending(SourceCitationTable.OIDFieldName) = True
                'set the table to sort
                .Table = SourceCitationTable
            End With
            pTabSort.Sort(Nothing)

            pCurs = pTabSort.Rows
            pRow = pCurs.NextRow
            ' Each table row becomes one grid row in field order. Adding the first row selects it
            ' by default, so the selection is cleared right after, leaving selected only the rows
            ' picked below.
            Do Until pRow Is Nothing

                'get the row values
                sVal = GetGridRowArray(pRow)
                'add row values
                dgvSrcCite.Rows.Add(sVal)

                'clear the default selection
                If iCnt = 0 Then dgvSrcCite.ClearSelection()

                'if edit then - compare the DuuID's
                If UCase(Type) = ("EDIT") Then
                    'set the selected row   
                    If pRow.Fields.FindField("DUUID") > -1 Then
                        ' A row whose DUUID equals NewDuuID is selected. iSel keeps the first such
                        ' index, but 0 also means none found, so a match at row 0 leaves it at 0
                        ' and the next match sets it; for example matches at rows 3 and 8 give
                        ' iSel 3.
                        lDuuID = pRow.Value(pRow.Fields.FindField("DUUID"))
                        If NewDuuID = lDuuID Then
                            'make it active and scroll to it
                            If iSel = 0 Then iSel = iCnt
                            dgvSrcCite.Rows(iCnt).Selected = True
                        End If
                    End If
                End If
                ' Erase drops the array reference; Rows.Add has already set the values into the
                ' grid cells.
                Erase sVal
                iCnt = iCnt + 1
                pRow = pCurs.NextRow
            Loop

            ' Scrolling is needed only when the first match lies below the top row; for example
            ' iSel 3 makes row 3 the first visible row.
            If iSel > 0 Then
                'it is an edit to scroll down to it.
                If dgvSrcCite.Rows.Count >= iSel Then
                    dgvSrcCite.FirstDisplayedScrollingRowIndex = iSel
                End If
            End If

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch exp As Exception
            showErrorMessage(True, exp, "HEM Error")
        Finally
            ' The cursor and sort object are released and collected, the same way as in the lookup
            ' functions, so their COM objects are freed.
            pCurs = Nothing
            pRow = Nothing
            pTabSort = Nothing
            GC.Collect()

        End Try
    End Sub
    ''' <summary>Get datagridview value from table cell value.</summary>
    Friend Shared Function GetValue(ByVal x As Integer, ByVal pRow As IRow) As String
        Dim sVal As String
        Dim dDate As Date

        Try

            ' Nulls become "", dates are formatted MM/dd/yyyy to match ProcessDate, and every
            ' other type uses ToString. Being Shared, it needs no form instance.
            If Not IsDBNull(pRow.Value(x)) Then
                If pRow.Fields.Field(x).Type = esriFieldType.esriFieldTypeDate Then
                    dDate = pRow.Value(x)
                    sVal = Format(dDate, "MM/dd/yyyy")
                Else
                    sVal = pRow.Value(x).ToString
                End If
            Else
                sVal = ""
            End If
            GetValue = sVal
        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch exp As Exception
            showErrorMessage(True, exp, "HEM Error")
        Finally

        End Try
    End Function

    ''' <summary>Get array of values for a datagridview row</summary>
    Private Function GetGridRowArray(ByVal pRow As IRow) As Object
        Dim sVal As String
        Dim lCnt As Integer
        ' 23 slots, indexes 0 to 22; a table with more fields raises inside the loop and Nothing
        ' is returned, and a table with fewer leaves the unused slots Nothing.
        Dim pObj(22) As Object

        Try

            For lCnt = 0 To pRow.Fields.FieldCount - 1
                'get value
                sVal = GetValue(lCnt, pRow)
                pObj(lCnt) = sVal
            Next lCnt

            GetGridRowArray = pObj

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
            GetGridRowArray = Nothing
        Catch exp As Exception
            showErrorMessage(True, exp, "HEM Error")
            GetGridRowArray = Nothing
        Finally

        End Try
    End Function

    ''' <summary>Verify form values</summary>
    Private Function VerifyInputs() As Boolean
        Dim pCtl As System.Windows.Forms.Control
        Dim sMod As String

        Try

            ' Process description and a valid process date are required whatever the
            ' MetadataReqFields mode.
            If Trim(txtProcDesc.Text) = ("") Then
                MsgBox("Process Description must be set.", MsgBoxStyle.Information, "HEM Metadata")
                Return False
            End If

            'check that activity date is a valid date
            If Not IsDate(txtProcDate.Text) Then
                MsgBox("Process Date must be set to a valid date.", MsgBoxStyle.Information, "HEM Metadata")
                Return False
            End If

            'check that meta date is a valid date
            If Not Trim(Replace(txtMetaDate.Text, "/", "")) = ("") Then
                ' Stripping slashes and spaces tells an unfilled mask from a typed date: "  /  /"
                ' reduces to "" and is accepted as no date outside all-fields mode, while anything
                ' else must pass IsDate.
                If Not IsDate(txtMetaDate.Text) Then
                    MsgBox("Metadata Date must be set to a valid date.", MsgBoxStyle.Information, "HEM Metadata")
                    Return False
                End If
            End If

            sMod = MetadataReqFields.ToUpper

            ' Contact boxes are found by walking fraContInfo's controls. Only TextBox controls are
            ' tested, and MaskedTextBox does not derive from TextBox, so masked boxes in the frame
            ' are not checked here. The first blank box is named by its Tag, focused, and fails
            ' the check.
            If sMod = "CONTACT FIELDS REQUIRED" Or sMod = "ALL FIELDS REQUIRED" Then
                'check contact information
                For Each pCtl In fraContInfo.Controls
                    If TypeOf pCtl Is TextBox Then
                        If pCtl.Text.Trim = ("") Then
                            MsgBox(pCtl.Tag & " cannot be blank.", MsgBoxStyle.Information, "HEM Metadata")
                            pCtl.Focus()
                            Return False
                        End If
                    End If
                Next
            End If

            ' All-fields mode also requires every TextBox in fraOther and, unlike the earlier
            ' check, rejects an empty metadata date.
            If sMod = "ALL FIELDS REQUIRED" Then
                'check other fields requiring data
                For Each pCtl In fraOther.Controls
                    If TypeOf pCtl Is TextBox Then
                        If pCtl.Text.Trim = ("") Then
                            MsgBox(pCtl.Tag & " cannot be blank.", MsgBoxStyle.Information, "HEM Metadata")
                            pCtl.Focus()
                            Return False
                        End If
                    End If
                Next
                'check that meta date is a valid date
                If Not Trim(Replace(txtMetaDate.Text, "/", "")) = ("") Then
                    If Not IsDate(txtMetaDate.Text) Then
                        MsgBox("Metadata Date must be set to a valid date.", MsgBoxStyle.Information, "HEM Metadata")
                        Return False
                    End If
                Else
                    MsgBox("Metadata Date must be set to a valid date.", MsgBoxStyle.Information, "HEM Metadata")
                    Return False
                End If
            End If

            'if here, is all ok
            Return True

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
            Return False
        Catch exp As Exception
            showErrorMessage(True, exp, "HEM Error")
            Return False

        End Try
    End Function

End Class
