Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase

''' <summary>
''' Lists the HEMMetadata records of the edit workspace in dgMetaSess for choosing the session's
''' metadata; opened modeless by clsMetadataCmds, kept in m_frmMetaSelSess. Loading sets the module
''' tables MetadataTab, Feat2MetaTab, SrcCiteTab and the ID table (GetMetadataIDTable); Select sets
''' CurrentDuuIDList and CurrentMetaProcIDList (same order) and MetadataSessRow. New and Edit open
''' frmMetaCreateSess, which adds or rewrites the grid row and shows this form again.
''' </summary>
Public Class frmMetaSelSess

    Private m_pApp As IApplication
    Private m_pEditWorkspace As IWorkspace

    Public Property Application() As IApplication
        Get
            Application = m_pApp
        End Get
        Set(ByVal Value As IApplication)
            m_pApp = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting another workspace while the form is loaded lists that workspace's records.
    ''' </summary>
    Public Property EditWorkspace() As IWorkspace
        Get
            EditWorkspace = m_pEditWorkspace
        End Get
        Set(ByVal Value As IWorkspace)
            Dim bChanged As Boolean = Not (Value Is m_pEditWorkspace)
            m_pEditWorkspace = Value
            If bChanged And Me.IsHandleCreated Then LoadSessionRecords()
        End Set
    End Property

    Private Sub frmMetaSelSess_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadSessionRecords()
    End Sub

    ''' <summary>
    ''' Finds the metadata tables of the edit workspace, sets the module tables and the ID table,
    ''' and lists the HEMMetadata rows in OID order. Returns False when a table is missing.
    ''' </summary>
    Private Function LoadSessionRecords() As Boolean
        Dim pCursor As ICursor
        Dim pRow As IRow
        Try
            dgMetaSess.Rows.Clear()
            If m_pEditWorkspace Is Nothing Then
                MsgBox("No edit workspace: start editing first.", MsgBoxStyle.Information, "HEM: Metadata")
                Return False
            End If

            If Not LoadSessionTables() Then Return False

            pCursor = MetadataTab.Search(Nothing, False)
            pRow = pCursor.NextRow
            Do Until pRow Is Nothing
                dgMetaSess.Rows.Add(GetGridRowArray(pRow))
                pRow = pCursor.NextRow
            Loop
            dgMetaSess.ClearSelection()
            Return True

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
            Return False
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            Return False
        Finally
            pCursor = Nothing
            pRow = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Sets the module tables MetadataTab, Feat2MetaTab and SrcCiteTab to those of the edit
    ''' workspace and loads the ID table, so that GetNextID has its counter when records are created
    ''' and metadata is assigned. False (with a message) when one is missing.
    ''' </summary>
    Private Function LoadSessionTables() As Boolean
        MetadataTab = GetTableByName2(c_sMetadata, m_pEditWorkspace, "", False)
        Feat2MetaTab = GetTableByName2(c_sFeat2Meta, m_pEditWorkspace, "", False)
        SrcCiteTab = GetTableByName2(c_sSrcCite, m_pEditWorkspace, "", False)
        If MetadataTab Is Nothing Or Feat2MetaTab Is Nothing Or SrcCiteTab Is Nothing Then
            MsgBox("Could not find the HEM metadata tables (HEMMetadata, HEMFeatureToMetadata, " & _
                   "HEMSourceCitation) in the edit workspace.", MsgBoxStyle.Information, "HEM: Metadata")
            Return False
        End If
        Return Not GetMetadataIDTable(m_pEditWorkspace) Is Nothing
    End Function

    ''' <summary>
    ''' The row's values in grid column order (the HEMMetadata field order), dates as MM/dd/yyyy
    ''' and nulls as empty text, as frmMetaCreateSess shows them (its GetValue).
    ''' </summary>
    Private Function GetGridRowArray(ByVal pRow As IRow) As Object()
        Dim pObj(dgMetaSess.Columns.Count - 1) As Object
        Dim lFld As Integer
        For lFld = 0 To Math.Min(pRow.Fields.FieldCount, pObj.Length) - 1
            pObj(lFld) = frmMetaCreateSess.GetValue(lFld, pRow)
        Next lFld
        Return pObj
    End Function

    ''' <summary>The HEMMetadata row shown in a grid row, read by its OID (column 0).</summary>
    Private Function GetMetadataRow(ByVal pGridRow As DataGridViewRow) As IRow
        Return MetadataTab.GetRow(CInt(pGridRow.Cells(0).Value))
    End Function

    ''' <summary>The editor extension, for the edit operations of the record forms.</summary>
    Private Function GetEditor() As IEditor
        Dim pUID As New UID
        pUID.Value = "esriEditor.Editor"
        Return m_pApp.FindExtensionByCLSID(pUID)
    End Function

    ''' <summary>
    ''' Uses the selected records for the session: the module tables are those of the edit
    ''' workspace again (a metadata report may have swapped them), both ID lists are refilled
    ''' together, in grid order, and MetadataSessRow is the first selected record.
    ''' </summary>
    Private Sub cmdSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelect.Click
        Try
            If dgMetaSess.SelectedRows.Count = 0 Then
                MsgBox("Must select at least one metadata record for the session.", MsgBoxStyle.Information, "HEM: Metadata")
                Exit Sub
            End If
            If Not LoadSessionTables() Then Exit Sub

            Dim pRows As New List(Of DataGridViewRow)
            For Each pGridRow As DataGridViewRow In dgMetaSess.SelectedRows
                pRows.Add(pGridRow)
            Next
            pRows.Sort(Function(a As DataGridViewRow, b As DataGridViewRow) a.Index.CompareTo(b.Index))

            CurrentDuuIDList.Clear()
            CurrentMetaProcIDList.Clear()
            MetadataSessRow = Nothing
            For Each pGridRow As DataGridViewRow In pRows
                Dim pRow As IRow = GetMetadataRow(pGridRow)
                CurrentDuuIDList.Add(CLng(pRow.Value(pRow.Fields.FindField("DuuID"))))
                CurrentMetaProcIDList.Add(CStr(pRow.Value(pRow.Fields.FindField("Meta_ProcessID"))))
                If pGridRow Is pRows(0) Then MetadataSessRow = pRow
            Next

            Me.Close()

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

    ''' <summary>Opens frmMetaCreateSess for a new record; it adds the grid row.</summary>
    Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNew.Click
        Try
            If MetadataTab Is Nothing Then Exit Sub
            ShowCreateForm("CREATE", Nothing)
        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

    ''' <summary>
    ''' Opens frmMetaCreateSess on the one selected record; it rewrites that (still selected) grid
    ''' row on save.
    ''' </summary>
    Private Sub cmdEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEdit.Click
        Try
            If MetadataTab Is Nothing Then Exit Sub
            If dgMetaSess.SelectedRows.Count <> 1 Then
                MsgBox("Must select one metadata record for editing.", MsgBoxStyle.Information, "HEM: Metadata")
                Exit Sub
            End If
            ShowCreateForm("EDIT", GetMetadataRow(dgMetaSess.SelectedRows(0)))
        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

    ''' <summary>
    ''' This form hides while frmMetaCreateSess is open; that form shows it again when done.
    ''' </summary>
    Private Sub ShowCreateForm(ByVal sType As String, ByVal pEditRow As IRow)
        Dim pfrmCreate As New frmMetaCreateSess
        pfrmCreate.Type = sType
        pfrmCreate.Editor = GetEditor()
        pfrmCreate.MetadataTable = MetadataTab
        pfrmCreate.SourceCitationTable = SrcCiteTab
        pfrmCreate.CallingForm = Me
        pfrmCreate.EditRow = pEditRow
        If sType = "EDIT" Then
            ' The record's IDs are given before the form loads: its citation list, filled before
            ' the edit row is read, preselects the citations carrying this DuuID.
            pfrmCreate.NewDuuID = CLng(pEditRow.Value(pEditRow.Fields.FindField("DuuID")))
            pfrmCreate.NewMetaProcID = CStr(pEditRow.Value(pEditRow.Fields.FindField("Meta_ProcessID")))
            pfrmCreate.Text = "Edit Metadata Session"
            pfrmCreate.cmdCreate.Text = "Save Metadata Session"
        End If
        Me.Hide()
        pfrmCreate.Show(New clsModelessDialog(m_pApp.hWnd))
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' A closed form is dropped from m_frmMetaSelSess, so the next Select Session opens a new one.
    ''' </summary>
    Private Sub frmMetaSelSess_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If m_frmMetaSelSess Is Me Then m_frmMetaSelSess = Nothing
    End Sub

End Class
