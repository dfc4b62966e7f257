''' <summary>
''' The HEM options (Edit Tools > Options): shows the HEMConfig.xml settings that the module
''' reads and, on OK, writes them to the file and to the module properties that cache them. The
''' default contact and metadata text is kept by frmMetaDefContInfo, opened from the Metadata tab.
''' </summary>
Public Class frmOptionsTab

    Private Sub frmOptionsTab_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            cboCandidateOpt.Items.Clear()
            cboCandidateOpt.Items.AddRange(New Object() {"EXPLICIT", "JUNCTION", "NEAREST", "SUPPRESS"})
            cboSuppMtd.Items.Clear()
            cboSuppMtd.Items.AddRange(New Object() {"CLOSEST", "TOPOFDOWN"})
            cboMetaReqFields.Items.Clear()
            cboMetaReqFields.Items.AddRange(New Object() {"All Fields Required", "Contact Fields Required", "Process Description Required"})

            ' Points HEMConfigFile at the user's copy (made from the default when missing).
            If Not GetConfigfileLocation() Then
                MsgBox("Error reading HEMConfig.xml file.", MsgBoxStyle.Information, "HEM Configuration")
                cmdOK.Enabled = False
                Exit Sub
            End If

            chkAreaEventsValidate.Checked = ConfigFlag(HEMConfig.AreaEventsValidate)
            chkAllowNullReach.Checked = ConfigFlag(HEMConfig.AreaEventsAllowNullReachcode)
            chkDrawGraphics.Checked = ConfigFlag(HEMConfig.DrawHEMGraphics)
            chkMetadataAutoStart.Checked = ConfigFlag(HEMConfig.MetadataAutoStart)
            chkSrcFtrAutoStart.Checked = ConfigFlag(HEMConfig.ToggleSrcFtrAutoStart)
            chkRouteRound.Checked = ConfigFlag(HEMConfig.RouteLocationRound)
            chkUseDefContInfo.Checked = ConfigFlag(HEMConfig.MetadataUseDefaultContInfo)
            SelectValue(cboCandidateOpt, GetHEMConfigByKey(HEMConfig.RouteLocationCandidateOpt))
            SelectValue(cboSuppMtd, GetHEMConfigByKey(HEMConfig.RouteLocationSuppMtd))
            SelectValue(cboMetaReqFields, GetHEMConfigByKey(HEMConfig.MetadataRequiredFields))
            cboSuppMtd.Enabled = (CStr(cboCandidateOpt.SelectedItem) = "SUPPRESS")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

    ''' <summary>True only for a stored "True" (any case); an empty or other value is False.</summary>
    Private Function ConfigFlag(ByVal sKey As HEMConfig) As Boolean
        Return UCase(Trim(GetHEMConfigByKey(sKey))) = "TRUE"
    End Function

    ''' <summary>Selects the item equal to the stored value, ignoring case; a value not listed is
    ''' added so that it is shown and kept.</summary>
    Private Sub SelectValue(ByVal cbo As ComboBox, ByVal sValue As String)
        sValue = Trim(sValue)
        Dim i As Integer
        For i = 0 To cbo.Items.Count - 1
            If UCase(CStr(cbo.Items(i))) = UCase(sValue) Then
                cbo.SelectedIndex = i
                Exit Sub
            End If
        Next
        If sValue <> "" Then cbo.SelectedIndex = cbo.Items.Add(sValue)
    End Sub

    ''' <summary>The suppress method only applies to the SUPPRESS choice.</summary>
    Private Sub cboCandidateOpt_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCandidateOpt.SelectedIndexChanged
        cboSuppMtd.Enabled = (CStr(cboCandidateOpt.SelectedItem) = "SUPPRESS")
    End Sub

    Private Sub cmdDefContInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDefContInfo.Click
        Try
            Dim frm As New frmMetaDefContInfo
            frm.ShowDialog(Me)
            frm.Dispose()
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

    ''' <summary>
    ''' Each setting is written to HEMConfig.xml and to the module property that caches it, so it
    ''' takes effect in this session. The default file beside the add-in is read-only: nothing is
    ''' saved while it is in use.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            If UseDefaultConfig Then
                MsgBox("HEM is using the default HEMConfig.xml. This file is read-only.  " & vbNewLine & HEMConfigFile, MsgBoxStyle.Information, "HEM Configuration")
                Exit Sub
            End If

            SetHEMConfigByKey(HEMConfig.AreaEventsValidate, chkAreaEventsValidate.Checked.ToString)
            ValidateAreaEvents = chkAreaEventsValidate.Checked
            SetHEMConfigByKey(HEMConfig.AreaEventsAllowNullReachcode, chkAllowNullReach.Checked.ToString)
            AllowNullBlankReach = chkAllowNullReach.Checked
            SetHEMConfigByKey(HEMConfig.DrawHEMGraphics, chkDrawGraphics.Checked.ToString)
            DrawHEMElements = chkDrawGraphics.Checked
            SetHEMConfigByKey(HEMConfig.MetadataAutoStart, chkMetadataAutoStart.Checked.ToString)
            MetadataAutoStart = chkMetadataAutoStart.Checked
            SetHEMConfigByKey(HEMConfig.ToggleSrcFtrAutoStart, chkSrcFtrAutoStart.Checked.ToString)
            ToggleSrcFtrAutoStart = chkSrcFtrAutoStart.Checked
            SetHEMConfigByKey(HEMConfig.RouteLocationRound, chkRouteRound.Checked.ToString)
            RouteLocationRound = chkRouteRound.Checked
            SetHEMConfigByKey(HEMConfig.MetadataUseDefaultContInfo, chkUseDefContInfo.Checked.ToString)
            MetadataUseDefaultContInfo = chkUseDefContInfo.Checked
            If cboCandidateOpt.SelectedIndex >= 0 Then
                SetHEMConfigByKey(HEMConfig.RouteLocationCandidateOpt, CStr(cboCandidateOpt.SelectedItem))
                RouteLocationCandidateOpt = CStr(cboCandidateOpt.SelectedItem)
            End If
            If cboSuppMtd.SelectedIndex >= 0 Then
                SetHEMConfigByKey(HEMConfig.RouteLocationSuppMtd, CStr(cboSuppMtd.SelectedItem))
                RouteLocationSuppMtd = CStr(cboSuppMtd.SelectedItem)
            End If
            If cboMetaReqFields.SelectedIndex >= 0 Then
                SetHEMConfigByKey(HEMConfig.MetadataRequiredFields, CStr(cboMetaReqFields.SelectedItem))
                MetadataReqFields = CStr(cboMetaReqFields.SelectedItem)
            End If

            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

End Class
