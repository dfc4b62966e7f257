Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Geodatabase

''' <summary>
''' Creates or edits a HEMSourceCitation record for frmMetaCreateSess. Type "EDIT" edits EditRow;
''' otherwise a new record carries NewDuuID and MetaProcID. Each text box's Tag names its field.
''' The row is written in one edit operation; closing the form shows the calling form again with
''' its citation list refilled (PopulateDataGridView).
''' </summary>
Public Class frmMetaSrcCite

    Private m_pCallingForm As frmMetaCreateSess
    Private m_pRow As IRow
    Private m_sType As String = ""
    Private m_pEditor As IEditor
    Private m_pSrcCiteTab As ITable
    Private m_lNewDuuID As Long
    Private m_sMetaProcID As String = ""

    Public Property CallingForm() As frmMetaCreateSess
        Get
            CallingForm = m_pCallingForm
        End Get
        Set(ByVal Value As frmMetaCreateSess)
            m_pCallingForm = Value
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

    Public Property SrcCiteTab() As ITable
        Get
            SrcCiteTab = m_pSrcCiteTab
        End Get
        Set(ByVal Value As ITable)
            m_pSrcCiteTab = Value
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

    Public Property MetaProcID() As String
        Get
            MetaProcID = m_sMetaProcID
        End Get
        Set(ByVal Value As String)
            m_sMetaProcID = Value
        End Set
    End Property

    ''' <summary>The text boxes, each naming its HEMSourceCitation field in its Tag.</summary>
    Private Function FieldBoxes() As TextBox()
        Return New TextBox() {txtSrcDatasetID, txtTitle, txtSrcCiteAbbr, txtOriginator, txtPubDate, _
                              txtBegDate, txtEndDate, txtSrcContrib, txtScaleDenom, txtMediaType, _
                              txtCalDate, txtCurrRef}
    End Function

    ''' <summary>In edit mode the boxes show EditRow's values (dates as MM/dd/yyyy).</summary>
    Private Sub frmMetaSrcCite_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            If UCase(Type) <> "EDIT" Or EditRow Is Nothing Then Exit Sub
            Dim lFld As Integer
            For Each pBox As TextBox In FieldBoxes()
                lFld = EditRow.Fields.FindField(CStr(pBox.Tag))
                If lFld > -1 Then pBox.Text = frmMetaCreateSess.GetValue(lFld, EditRow)
            Next
        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

    ''' <summary>
    ''' The title is required; dates and the scale denominator must convert when given.
    ''' </summary>
    Private Function VerifyInputs() As Boolean
        If Trim(txtTitle.Text) = "" Then
            MsgBox("Title must be set.", MsgBoxStyle.Information, "HEM Metadata")
            txtTitle.Focus()
            Return False
        End If
        For Each pBox As TextBox In New TextBox() {txtPubDate, txtBegDate, txtEndDate, txtCalDate}
            If Trim(pBox.Text) <> "" And Not IsDate(Trim(pBox.Text)) Then
                MsgBox(pBox.Tag & " must be a valid date.", MsgBoxStyle.Information, "HEM Metadata")
                pBox.Focus()
                Return False
            End If
        Next
        If Trim(txtScaleDenom.Text) <> "" And Not IsNumeric(Trim(txtScaleDenom.Text)) Then
            MsgBox("SourceScaleDenominator must be a number.", MsgBoxStyle.Information, "HEM Metadata")
            txtScaleDenom.Focus()
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Writes the record in one edit operation: a new row carries NewDuuID and MetaProcID; an
    ''' edited row keeps its own. Then the form closes, which shows the calling form refreshed.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim pRow As IRow
        Dim bOpen As Boolean = False
        Try
            If Not VerifyInputs() Then Exit Sub

            Editor.StartOperation()
            bOpen = True
            If UCase(Type) = "EDIT" Then
                pRow = EditRow
            Else
                pRow = SrcCiteTab.CreateRow
                pRow.Value(pRow.Fields.FindField("DuuID")) = NewDuuID
                pRow.Value(pRow.Fields.FindField("Meta_ProcessID")) = MetaProcID
            End If
            Dim lFld As Integer
            For Each pBox As TextBox In FieldBoxes()
                lFld = pRow.Fields.FindField(CStr(pBox.Tag))
                If lFld > -1 Then CalcInputValueToRow(pRow, lFld, Trim(pBox.Text))
            Next
            pRow.Store()
            If UCase(Type) = "EDIT" Then
                Editor.StopOperation("Edit Source Citation")
            Else
                Editor.StopOperation("Create Source Citation")
            End If
            bOpen = False

            Me.Close()

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
            If bOpen Then Editor.AbortOperation()
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            If bOpen Then Editor.AbortOperation()
        Finally
            pRow = Nothing
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' However this form closes, the hidden calling form comes back with its citation list
    ''' refilled.
    ''' </summary>
    Private Sub frmMetaSrcCite_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            If CallingForm Is Nothing OrElse CallingForm.IsDisposed Then Exit Sub
            CallingForm.dgvSrcCite.Rows.Clear()
            CallingForm.PopulateDataGridView()
            If Not CallingForm.Visible Then CallingForm.Show(New clsModelessDialog(Application.hWnd))
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

End Class
