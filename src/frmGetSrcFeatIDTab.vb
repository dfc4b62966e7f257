Imports System.IO
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesFile

''' <summary>
''' Chooses where the Source_FeatureID values come from: a text file (one ID per line), a field
''' of a dBASE table, or a layer (IDs then typed for each event). OK turns Source_FeatureID entry
''' on (CalcSrcFeatID, SrcFeatIdIsSet) and sets what frmSrcFeatID reads: SrcFeatIDInputType
''' ("TEXT", "DBF" or "LAYER"), SrcFeatIDWSPath, SrcFeatIDInputName and SrcFeatIDFieldName.
''' Closing the dialog any other way leaves entry off.
''' </summary>
Public Class frmGetSrcFeatIDTab

    Private m_bOK As Boolean = False

    Private Sub frmGetSrcFeatIDTab_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            m_bOK = False
            cboLayer.Items.Clear()
            ' The Layer tab lists the map's feature layers (ArcMap only).
            If Not Application Is Nothing Then
                Dim pMxDoc As IMxDocument = Application.Document
                Dim pUID As New UID
                pUID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}"
                Dim pLayers As IEnumLayer = pMxDoc.FocusMap.Layers(pUID, True)
                pLayers.Reset()
                Dim pLayer As ILayer = pLayers.Next
                Do Until pLayer Is Nothing
                    If pLayer.Valid Then cboLayer.Items.Add(pLayer.Name)
                    pLayer = pLayers.Next
                Loop
            End If
        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

    Private Sub cmdBrowseText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowseText.Click
        BrowseFile(txtTextFile, "Text files (*.txt)|*.txt|All files (*.*)|*.*")
    End Sub

    Private Sub cmdBrowseDBF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowseDBF.Click
        BrowseFile(txtDBFFile, "dBASE tables (*.dbf)|*.dbf")
    End Sub

    Private Sub BrowseFile(ByVal txtPath As TextBox, ByVal sFilter As String)
        Try
            Using pDlg As New OpenFileDialog
                pDlg.Title = "HEM: Source_FeatureID Source"
                pDlg.Filter = sFilter
                pDlg.CheckFileExists = True
                If pDlg.ShowDialog(Me) = DialogResult.OK Then txtPath.Text = pDlg.FileName
            End Using
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

    ''' <summary>
    ''' A dBASE table that opens fills the field list with its field names.
    ''' </summary>
    Private Sub txtDBFFile_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDBFFile.TextChanged
        cboDBFField.Items.Clear()
        Dim sPath As String = Trim(txtDBFFile.Text)
        If Not UCase(sPath).EndsWith(".DBF") Then Exit Sub
        Try
            Dim pTable As ITable = OpenDBF(sPath)
            If pTable Is Nothing Then Exit Sub
            Dim i As Integer
            For i = 0 To pTable.Fields.FieldCount - 1
                cboDBFField.Items.Add(pTable.Fields.Field(i).Name)
            Next
        Catch ex As Exception
            logError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the table the way frmSrcFeatID does: the folder as a shapefile workspace, the file
    ''' name without its extension as the table name. Nothing when it cannot be opened.
    ''' </summary>
    Private Function OpenDBF(ByVal sPath As String) As ITable
        Try
            If Not Directory.Exists(Path.GetDirectoryName(sPath)) Then Return Nothing
            Dim pFact As IWorkspaceFactory = New ShapefileWorkspaceFactory
            Dim pProps As IPropertySet = New PropertySet
            pProps.SetProperty("DATABASE", Path.GetDirectoryName(sPath))
            Dim pFWS As IFeatureWorkspace = pFact.Open(pProps, 0)
            Return pFWS.OpenTable(Path.GetFileNameWithoutExtension(sPath))
        Catch ex As Exception
            logError(ex)
            Return Nothing
        End Try
    End Function

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            Dim sPath As String
            If tabSource.SelectedTab Is tabText Then
                sPath = Trim(txtTextFile.Text)
                If sPath = "" OrElse Not File.Exists(sPath) Then
                    MsgBox("Choose the text file that lists the Source_FeatureIDs.", MsgBoxStyle.Information, "HEM: Source_FeatureID")
                    Exit Sub
                End If
                ' frmSrcFeatID lists every line; a file without one ID has nothing to offer.
                Dim bHasID As Boolean = False
                For Each sLine As String In File.ReadAllLines(sPath)
                    If Trim(sLine) <> "" Then bHasID = True : Exit For
                Next
                If Not bHasID Then
                    MsgBox("The file holds no Source_FeatureIDs: " & sPath, MsgBoxStyle.Information, "HEM: Source_FeatureID")
                    Exit Sub
                End If
                SetSource("TEXT", Path.GetDirectoryName(sPath), Path.GetFileName(sPath), "")
            ElseIf tabSource.SelectedTab Is tabDBF Then
                sPath = Trim(txtDBFFile.Text)
                If sPath = "" OrElse OpenDBF(sPath) Is Nothing Then
                    MsgBox("Choose the dBASE table that holds the Source_FeatureIDs.", MsgBoxStyle.Information, "HEM: Source_FeatureID")
                    Exit Sub
                End If
                If cboDBFField.SelectedIndex < 0 Then
                    MsgBox("Choose the field that holds the Source_FeatureIDs.", MsgBoxStyle.Information, "HEM: Source_FeatureID")
                    Exit Sub
                End If
                SetSource("DBF", Path.GetDirectoryName(sPath), Path.GetFileNameWithoutExtension(sPath), CStr(cboDBFField.SelectedItem))
            Else
                If cboLayer.SelectedIndex < 0 Then
                    MsgBox("Choose the source layer.", MsgBoxStyle.Information, "HEM: Source_FeatureID")
                    Exit Sub
                End If
                SetSource("LAYER", "", CStr(cboLayer.SelectedItem), "")
            End If

            CalcSrcFeatID = True
            SrcFeatIdIsSet = True
            m_bOK = True
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

    Private Sub SetSource(ByVal sType As String, ByVal sWSPath As String, ByVal sName As String, ByVal sField As String)
        SrcFeatIDInputType = sType
        SrcFeatIDWSPath = sWSPath
        SrcFeatIDInputName = sName
        SrcFeatIDFieldName = sField
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Cancel, the close box or Escape leave Source_FeatureID entry off.
    ''' </summary>
    Private Sub frmGetSrcFeatIDTab_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If Not m_bOK Then
            CalcSrcFeatID = False
            SrcFeatIdIsSet = False
        End If
    End Sub

End Class
