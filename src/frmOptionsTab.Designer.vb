<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptionsTab
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tabOptions = New System.Windows.Forms.TabControl
        Me.tabAreaEvents = New System.Windows.Forms.TabPage
        Me.chkAreaEventsValidate = New System.Windows.Forms.CheckBox
        Me.chkAllowNullReach = New System.Windows.Forms.CheckBox
        Me.tabRouteLocation = New System.Windows.Forms.TabPage
        Me.lblCandidateOpt = New System.Windows.Forms.Label
        Me.cboCandidateOpt = New System.Windows.Forms.ComboBox
        Me.lblSuppMtd = New System.Windows.Forms.Label
        Me.cboSuppMtd = New System.Windows.Forms.ComboBox
        Me.chkRouteRound = New System.Windows.Forms.CheckBox
        Me.tabMetadata = New System.Windows.Forms.TabPage
        Me.chkMetadataAutoStart = New System.Windows.Forms.CheckBox
        Me.lblMetaReqFields = New System.Windows.Forms.Label
        Me.cboMetaReqFields = New System.Windows.Forms.ComboBox
        Me.chkUseDefContInfo = New System.Windows.Forms.CheckBox
        Me.cmdDefContInfo = New System.Windows.Forms.Button
        Me.tabGeneral = New System.Windows.Forms.TabPage
        Me.chkDrawGraphics = New System.Windows.Forms.CheckBox
        Me.chkSrcFtrAutoStart = New System.Windows.Forms.CheckBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'tabOptions
        '
        Me.tabOptions.Location = New System.Drawing.Point(8, 8)
        Me.tabOptions.Size = New System.Drawing.Size(388, 170)
        Me.tabOptions.TabIndex = 0
        Me.tabOptions.Name = "tabOptions"
        '
        'tabAreaEvents
        '
        Me.tabAreaEvents.Text = "Area Events"
        Me.tabAreaEvents.TabIndex = 0
        Me.tabAreaEvents.Name = "tabAreaEvents"
        Me.tabOptions.Controls.Add(Me.tabAreaEvents)
        '
        'chkAreaEventsValidate
        '
        Me.chkAreaEventsValidate.Location = New System.Drawing.Point(10, 14)
        Me.chkAreaEventsValidate.Size = New System.Drawing.Size(360, 20)
        Me.chkAreaEventsValidate.TabIndex = 0
        Me.chkAreaEventsValidate.Text = "Validate new area events against their waterbody"
        Me.chkAreaEventsValidate.Name = "chkAreaEventsValidate"
        Me.tabAreaEvents.Controls.Add(Me.chkAreaEventsValidate)
        '
        'chkAllowNullReach
        '
        Me.chkAllowNullReach.Location = New System.Drawing.Point(10, 40)
        Me.chkAllowNullReach.Size = New System.Drawing.Size(360, 20)
        Me.chkAllowNullReach.TabIndex = 1
        Me.chkAllowNullReach.Text = "Allow area events with a null or blank ReachCode"
        Me.chkAllowNullReach.Name = "chkAllowNullReach"
        Me.tabAreaEvents.Controls.Add(Me.chkAllowNullReach)
        '
        'tabRouteLocation
        '
        Me.tabRouteLocation.Text = "Route Location"
        Me.tabRouteLocation.TabIndex = 1
        Me.tabRouteLocation.Name = "tabRouteLocation"
        Me.tabOptions.Controls.Add(Me.tabRouteLocation)
        '
        'lblCandidateOpt
        '
        Me.lblCandidateOpt.Location = New System.Drawing.Point(10, 16)
        Me.lblCandidateOpt.Size = New System.Drawing.Size(170, 16)
        Me.lblCandidateOpt.Text = "Candidate route choice:"
        Me.lblCandidateOpt.Name = "lblCandidateOpt"
        Me.tabRouteLocation.Controls.Add(Me.lblCandidateOpt)
        '
        'cboCandidateOpt
        '
        Me.cboCandidateOpt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCandidateOpt.Location = New System.Drawing.Point(190, 12)
        Me.cboCandidateOpt.Size = New System.Drawing.Size(170, 22)
        Me.cboCandidateOpt.TabIndex = 0
        Me.cboCandidateOpt.Name = "cboCandidateOpt"
        Me.tabRouteLocation.Controls.Add(Me.cboCandidateOpt)
        '
        'lblSuppMtd
        '
        Me.lblSuppMtd.Location = New System.Drawing.Point(10, 46)
        Me.lblSuppMtd.Size = New System.Drawing.Size(170, 16)
        Me.lblSuppMtd.Text = "Suppress method:"
        Me.lblSuppMtd.Name = "lblSuppMtd"
        Me.tabRouteLocation.Controls.Add(Me.lblSuppMtd)
        '
        'cboSuppMtd
        '
        Me.cboSuppMtd.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSuppMtd.Location = New System.Drawing.Point(190, 42)
        Me.cboSuppMtd.Size = New System.Drawing.Size(170, 22)
        Me.cboSuppMtd.TabIndex = 1
        Me.cboSuppMtd.Name = "cboSuppMtd"
        Me.tabRouteLocation.Controls.Add(Me.cboSuppMtd)
        '
        'chkRouteRound
        '
        Me.chkRouteRound.Location = New System.Drawing.Point(10, 76)
        Me.chkRouteRound.Size = New System.Drawing.Size(360, 20)
        Me.chkRouteRound.TabIndex = 2
        Me.chkRouteRound.Text = "Round located measures"
        Me.chkRouteRound.Name = "chkRouteRound"
        Me.tabRouteLocation.Controls.Add(Me.chkRouteRound)
        '
        'tabMetadata
        '
        Me.tabMetadata.Text = "Metadata"
        Me.tabMetadata.TabIndex = 2
        Me.tabMetadata.Name = "tabMetadata"
        Me.tabOptions.Controls.Add(Me.tabMetadata)
        '
        'chkMetadataAutoStart
        '
        Me.chkMetadataAutoStart.Location = New System.Drawing.Point(10, 14)
        Me.chkMetadataAutoStart.Size = New System.Drawing.Size(360, 20)
        Me.chkMetadataAutoStart.TabIndex = 0
        Me.chkMetadataAutoStart.Text = "Start a metadata session when editing starts"
        Me.chkMetadataAutoStart.Name = "chkMetadataAutoStart"
        Me.tabMetadata.Controls.Add(Me.chkMetadataAutoStart)
        '
        'lblMetaReqFields
        '
        Me.lblMetaReqFields.Location = New System.Drawing.Point(10, 44)
        Me.lblMetaReqFields.Size = New System.Drawing.Size(120, 16)
        Me.lblMetaReqFields.Text = "Required fields:"
        Me.lblMetaReqFields.Name = "lblMetaReqFields"
        Me.tabMetadata.Controls.Add(Me.lblMetaReqFields)
        '
        'cboMetaReqFields
        '
        Me.cboMetaReqFields.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMetaReqFields.Location = New System.Drawing.Point(140, 40)
        Me.cboMetaReqFields.Size = New System.Drawing.Size(220, 22)
        Me.cboMetaReqFields.TabIndex = 1
        Me.cboMetaReqFields.Name = "cboMetaReqFields"
        Me.tabMetadata.Controls.Add(Me.cboMetaReqFields)
        '
        'chkUseDefContInfo
        '
        Me.chkUseDefContInfo.Location = New System.Drawing.Point(10, 72)
        Me.chkUseDefContInfo.Size = New System.Drawing.Size(360, 20)
        Me.chkUseDefContInfo.TabIndex = 2
        Me.chkUseDefContInfo.Text = "Use the default contact information"
        Me.chkUseDefContInfo.Name = "chkUseDefContInfo"
        Me.tabMetadata.Controls.Add(Me.chkUseDefContInfo)
        '
        'cmdDefContInfo
        '
        Me.cmdDefContInfo.Location = New System.Drawing.Point(10, 100)
        Me.cmdDefContInfo.Size = New System.Drawing.Size(200, 24)
        Me.cmdDefContInfo.TabIndex = 3
        Me.cmdDefContInfo.Text = "Default Contact Information..."
        Me.cmdDefContInfo.Name = "cmdDefContInfo"
        Me.tabMetadata.Controls.Add(Me.cmdDefContInfo)
        '
        'tabGeneral
        '
        Me.tabGeneral.Text = "General"
        Me.tabGeneral.TabIndex = 3
        Me.tabGeneral.Name = "tabGeneral"
        Me.tabOptions.Controls.Add(Me.tabGeneral)
        '
        'chkDrawGraphics
        '
        Me.chkDrawGraphics.Location = New System.Drawing.Point(10, 14)
        Me.chkDrawGraphics.Size = New System.Drawing.Size(360, 20)
        Me.chkDrawGraphics.TabIndex = 0
        Me.chkDrawGraphics.Text = "Draw HEM graphics on the map"
        Me.chkDrawGraphics.Name = "chkDrawGraphics"
        Me.tabGeneral.Controls.Add(Me.chkDrawGraphics)
        '
        'chkSrcFtrAutoStart
        '
        Me.chkSrcFtrAutoStart.Location = New System.Drawing.Point(10, 40)
        Me.chkSrcFtrAutoStart.Size = New System.Drawing.Size(360, 20)
        Me.chkSrcFtrAutoStart.TabIndex = 1
        Me.chkSrcFtrAutoStart.Text = "Turn on Source_FeatureID entry when editing starts"
        Me.chkSrcFtrAutoStart.Name = "chkSrcFtrAutoStart"
        Me.tabGeneral.Controls.Add(Me.chkSrcFtrAutoStart)
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(234, 186)
        Me.cmdOK.Size = New System.Drawing.Size(76, 24)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "OK"
        Me.cmdOK.Name = "cmdOK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(320, 186)
        Me.cmdCancel.Size = New System.Drawing.Size(76, 24)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.Name = "cmdCancel"
        '
        'frmOptionsTab
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(404, 218)
        Me.Controls.Add(Me.tabOptions)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.AcceptButton = Me.cmdOK
        Me.CancelButton = Me.cmdCancel
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOptionsTab"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "HEM Options"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tabOptions As System.Windows.Forms.TabControl
    Friend WithEvents tabAreaEvents As System.Windows.Forms.TabPage
    Friend WithEvents chkAreaEventsValidate As System.Windows.Forms.CheckBox
    Friend WithEvents chkAllowNullReach As System.Windows.Forms.CheckBox
    Friend WithEvents tabRouteLocation As System.Windows.Forms.TabPage
    Friend WithEvents lblCandidateOpt As System.Windows.Forms.Label
    Friend WithEvents cboCandidateOpt As System.Windows.Forms.ComboBox
    Friend WithEvents lblSuppMtd As System.Windows.Forms.Label
    Friend WithEvents cboSuppMtd As System.Windows.Forms.ComboBox
    Friend WithEvents chkRouteRound As System.Windows.Forms.CheckBox
    Friend WithEvents tabMetadata As System.Windows.Forms.TabPage
    Friend WithEvents chkMetadataAutoStart As System.Windows.Forms.CheckBox
    Friend WithEvents lblMetaReqFields As System.Windows.Forms.Label
    Friend WithEvents cboMetaReqFields As System.Windows.Forms.ComboBox
    Friend WithEvents chkUseDefContInfo As System.Windows.Forms.CheckBox
    Friend WithEvents cmdDefContInfo As System.Windows.Forms.Button
    Friend WithEvents tabGeneral As System.Windows.Forms.TabPage
    Friend WithEvents chkDrawGraphics As System.Windows.Forms.CheckBox
    Friend WithEvents chkSrcFtrAutoStart As System.Windows.Forms.CheckBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class
