Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase

''' <summary>
''' ArcCatalog's Event Table Manager: lists the HEM_EVENT_TABLES entries of the connected
''' geodatabase in tvEFC (one node per EVENT_TYPE, the event classes under it, each node's Tag the
''' tracking row's OID) and adds or deletes event feature classes. clsToolEventTableManager keeps
''' one instance in mfrmEVTManager and retargets it when the catalog selection changes.
''' </summary>
Public Class frmEventTableManager

    Private Const c_sTrackTable As String = "HEM_EVENT_TABLES"

    Private m_pApp As IApplication
    Public m_pGxDatabaseConnected As IGxDatabase
    Public m_pWorkspace As IWorkspace
    Public m_pTableHEM As ITable

    Public Sub New(ByVal pApp As IApplication, ByVal pWorkspace As IWorkspace)
        InitializeComponent()
        m_pApp = pApp
        m_pWorkspace = pWorkspace
    End Sub

    Private Sub frmEventTableManager_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadEventTableTree()
    End Sub

    ''' <summary>
    ''' A closed window is dropped from mfrmEVTManager, so the next click opens a new one.
    ''' </summary>
    Private Sub frmEventTableManager_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If mfrmEVTManager Is Me Then mfrmEVTManager = Nothing
    End Sub

    ''' <summary>
    ''' Fills tvEFC from the HEM_EVENT_TABLES table of m_pWorkspace: a node per event type, under it
    ''' a node per event class. An empty tree when the workspace has no tracking table.
    ''' </summary>
    Public Sub LoadEventTableTree()
        Dim pCursor As ICursor
        Dim pRow As IRow
        Try
            tvEFC.BeginUpdate()
            tvEFC.Nodes.Clear()
            grpNew.Visible = False
            If m_pWorkspace Is Nothing Then Exit Try

            m_pTableHEM = GetHEMTrackTable(m_pWorkspace, Me, False)
            If m_pTableHEM Is Nothing Then Exit Try

            Dim iName As Integer = m_pTableHEM.FindField("EVENT_NAME")
            Dim iType As Integer = m_pTableHEM.FindField("EVENT_TYPE")
            Dim sName As String
            Dim sType As String
            Dim pTypeNode As TreeNode
            Dim pNode As TreeNode

            pCursor = m_pTableHEM.Search(Nothing, False)
            pRow = pCursor.NextRow
            Do Until pRow Is Nothing
                sName = ""
                sType = ""
                If Not IsDBNull(pRow.Value(iName)) Then sName = Trim(CStr(pRow.Value(iName)))
                If Not IsDBNull(pRow.Value(iType)) Then sType = UCase(Trim(CStr(pRow.Value(iType))))
                If sType = "" Then sType = "(NO TYPE)"

                If tvEFC.Nodes.ContainsKey(sType) Then
                    pTypeNode = tvEFC.Nodes(sType)
                Else
                    pTypeNode = tvEFC.Nodes.Add(sType, sType)
                End If
                pNode = pTypeNode.Nodes.Add(sName, sName)
                pNode.Tag = pRow.OID

                pRow = pCursor.NextRow
            Loop
            tvEFC.ExpandAll()

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
            tvEFC.EndUpdate()
            pCursor = Nothing
            pRow = Nothing
        End Try
    End Sub

    ''' <summary>Shows the name, type, multi-route and continuous choices for a new class.</summary>
    Private Sub menuAddNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuAddNew.Click
        If m_pWorkspace Is Nothing Then Exit Sub
        txtEvtName.Text = ""
        cboEvtType.SelectedIndex = -1
        chkMultiRoute.Checked = False
        chkContinuous.Checked = False
        grpNew.Visible = True
        txtEvtName.Focus()
    End Sub

    Private Sub cmdCancelNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelNew.Click
        grpNew.Visible = False
    End Sub

    ''' <summary>
    ''' Creates the event feature class through CreateEventObjects, which also records it in
    ''' HEM_EVENT_TABLES, then lists it. A missing name or type, or a name already in use, is
    ''' refused.
    ''' </summary>
    Private Sub cmdCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCreate.Click
        Try
            If m_pWorkspace Is Nothing Then Exit Sub
            Dim sName As String = Trim(txtEvtName.Text)
            If sName = "" Then
                MsgBox("Event feature class name must be set.", MsgBoxStyle.Information, "HEM: Event Table Manager")
                Exit Sub
            End If
            If cboEvtType.SelectedIndex < 0 Then
                MsgBox("Event type must be chosen.", MsgBoxStyle.Information, "HEM: Event Table Manager")
                Exit Sub
            End If
            Dim pWS2 As IWorkspace2 = m_pWorkspace
            If pWS2.NameExists(esriDatasetType.esriDTFeatureClass, sName) Or _
                    pWS2.NameExists(esriDatasetType.esriDTTable, sName) Or _
                    (chkMultiRoute.Checked AndAlso pWS2.NameExists(esriDatasetType.esriDTTable, sName & "_M")) Then
                MsgBox("A feature class or table named " & sName & " already exists in this geodatabase.", _
                       MsgBoxStyle.Information, "HEM: Event Table Manager")
                Exit Sub
            End If

            Cursor.Current = Cursors.WaitCursor
            Dim pFC As IFeatureClass = CreateEventObjects(m_pApp, m_pWorkspace, sName, CStr(cboEvtType.SelectedItem), _
                                                          chkMultiRoute.Checked, chkContinuous.Checked)
            Cursor.Current = Cursors.Default
            If pFC Is Nothing Then Exit Sub

            LoadEventTableTree()
            Dim pFound() As TreeNode = tvEFC.Nodes.Find(sName, True)
            If pFound.Length > 0 Then tvEFC.SelectedNode = pFound(0)

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the selected event feature class (and its _M table when it is multi-route) and its
    ''' HEM_EVENT_TABLES row, after the user confirms.
    ''' </summary>
    Private Sub menuDeleteMain_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuDeleteMain.Click
        Try
            If m_pWorkspace Is Nothing Or m_pTableHEM Is Nothing Then Exit Sub
            Dim pNode As TreeNode = tvEFC.SelectedNode
            If pNode Is Nothing OrElse pNode.Parent Is Nothing Then
                MsgBox("Select an event feature class to delete.", MsgBoxStyle.Information, "HEM: Event Table Manager")
                Exit Sub
            End If
            Dim sName As String = pNode.Text
            If MsgBox("Delete the event feature class " & sName & " and its " & c_sTrackTable & " entry?", _
                      MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "HEM: Event Table Manager") <> MsgBoxResult.Yes Then Exit Sub

            Dim pTrackRow As IRow = m_pTableHEM.GetRow(CInt(pNode.Tag))
            Dim iMulti As Integer = pTrackRow.Fields.FindField("MULTIROUTE_YN")
            Dim bMulti As Boolean = False
            If iMulti > -1 AndAlso Not IsDBNull(pTrackRow.Value(iMulti)) Then bMulti = (UCase(CStr(pTrackRow.Value(iMulti))) = "Y")

            Dim pWS2 As IWorkspace2 = m_pWorkspace
            Dim pFWS As IFeatureWorkspace = m_pWorkspace
            Dim pDS As IDataset
            If pWS2.NameExists(esriDatasetType.esriDTFeatureClass, sName) Then
                pDS = pFWS.OpenFeatureClass(sName)
                pDS.Delete()
            End If
            If bMulti AndAlso pWS2.NameExists(esriDatasetType.esriDTTable, sName & "_M") Then
                pDS = pFWS.OpenTable(sName & "_M")
                pDS.Delete()
            End If
            pTrackRow.Delete()

            LoadEventTableTree()

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

End Class
