<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportToEventsQC
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImportToEventsQC))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.cmdClose = New System.Windows.Forms.Button
        Me.tabctrlImportQC = New System.Windows.Forms.TabControl
        Me.tabQCInputs = New System.Windows.Forms.TabPage
        Me.lblStep1 = New System.Windows.Forms.Label
        Me.cmdNext = New System.Windows.Forms.Button
        Me.fraThresholds = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtCAC = New System.Windows.Forms.TextBox
        Me.lblCAC = New System.Windows.Forms.Label
        Me.lblLineExp = New System.Windows.Forms.Label
        Me.lblAreaExp = New System.Windows.Forms.Label
        Me.lblDistExp = New System.Windows.Forms.Label
        Me.txtARea = New System.Windows.Forms.TextBox
        Me.txtLength = New System.Windows.Forms.TextBox
        Me.txtDistance = New System.Windows.Forms.TextBox
        Me.lblArea = New System.Windows.Forms.Label
        Me.lblLength = New System.Windows.Forms.Label
        Me.lblDist = New System.Windows.Forms.Label
        Me.fraQCWS = New System.Windows.Forms.GroupBox
        Me.lblQCWksp = New System.Windows.Forms.Label
        Me.cmdAddDataToMap = New System.Windows.Forms.Button
        Me.txtQCWS = New System.Windows.Forms.TextBox
        Me.cmdQCDB = New System.Windows.Forms.Button
        Me.lblQCWS = New System.Windows.Forms.Label
        Me.tabReview = New System.Windows.Forms.TabPage
        Me.lblStep2 = New System.Windows.Forms.Label
        Me.fraReview = New System.Windows.Forms.GroupBox
        Me.lblApproved = New System.Windows.Forms.Label
        Me.cmdZoomTo = New System.Windows.Forms.Button
        Me.cmdFlash = New System.Windows.Forms.Button
        Me.cmdPrevEvt = New System.Windows.Forms.Button
        Me.cmdNextEvt = New System.Windows.Forms.Button
        Me.dgvReview = New System.Windows.Forms.DataGridView
        Me.colOID = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colReach = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colSucc = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colDist = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colPerChg = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colCAC = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colApproved = New System.Windows.Forms.DataGridViewButtonColumn
        Me.chkShowApproved = New System.Windows.Forms.CheckBox
        Me.cmdPrev = New System.Windows.Forms.Button
        Me.cmdNext2 = New System.Windows.Forms.Button
        Me.tabApply = New System.Windows.Forms.TabPage
        Me.fraApply = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblCurrFC = New System.Windows.Forms.Label
        Me.lblApply = New System.Windows.Forms.Label
        Me.cmdPrev2 = New System.Windows.Forms.Button
        Me.fraProg = New System.Windows.Forms.GroupBox
        Me.lblApplyStatus = New System.Windows.Forms.Label
        Me.prgApply = New System.Windows.Forms.ProgressBar
        Me.cmdApply = New System.Windows.Forms.Button
        Me.lblCurrWS2 = New System.Windows.Forms.Label
        Me.tabctrlImportQC.SuspendLayout()
        Me.tabQCInputs.SuspendLayout()
        Me.fraThresholds.SuspendLayout()
        Me.fraQCWS.SuspendLayout()
        Me.tabReview.SuspendLayout()
        Me.fraReview.SuspendLayout()
        CType(Me.dgvReview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabApply.SuspendLayout()
        Me.fraApply.SuspendLayout()
        Me.fraProg.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdClose.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.cmdClose.Location = New System.Drawing.Point(541, 401)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(84, 29)
        Me.cmdClose.TabIndex = 2
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'tabctrlImportQC
        '
        Me.tabctrlImportQC.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabctrlImportQC.Controls.Add(Me.tabQCInputs)
        Me.tabctrlImportQC.Controls.Add(Me.tabReview)
        Me.tabctrlImportQC.Controls.Add(Me.tabApply)
        Me.tabctrlImportQC.Location = New System.Drawing.Point(12, 13)
        Me.tabctrlImportQC.Name = "tabctrlImportQC"
        Me.tabctrlImportQC.SelectedIndex = 0
        Me.tabctrlImportQC.Size = New System.Drawing.Size(629, 373)
        Me.tabctrlImportQC.TabIndex = 3
        '
        'tabQCInputs
        '
        Me.tabQCInputs.Controls.Add(Me.lblStep1)
        Me.tabQCInputs.Controls.Add(Me.cmdNext)
        Me.tabQCInputs.Controls.Add(Me.fraThresholds)
        Me.tabQCInputs.Controls.Add(Me.fraQCWS)
        Me.tabQCInputs.Location = New System.Drawing.Point(4, 23)
        Me.tabQCInputs.Name = "tabQCInputs"
        Me.tabQCInputs.Padding = New System.Windows.Forms.Padding(3)
        Me.tabQCInputs.Size = New System.Drawing.Size(621, 346)
        Me.tabQCInputs.TabIndex = 0
        Me.tabQCInputs.Text = "Inputs"
        Me.tabQCInputs.UseVisualStyleBackColor = True
        '
        'lblStep1
        '
        Me.lblStep1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblStep1.AutoSize = True
        Me.lblStep1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStep1.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.lblStep1.Location = New System.Drawing.Point(36, 309)
        Me.lblStep1.Name = "lblStep1"
        Me.lblStep1.Size = New System.Drawing.Size(344, 15)
        Me.lblStep1.TabIndex = 5
        Me.lblStep1.Text = "Step 1: Input featureclass and spatial thresholds for review."
        '
        'cmdNext
        '
        Me.cmdNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdNext.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdNext.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNext.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.cmdNext.Location = New System.Drawing.Point(504, 306)
        Me.cmdNext.Name = "cmdNext"
        Me.cmdNext.Size = New System.Drawing.Size(88, 29)
        Me.cmdNext.TabIndex = 4
        Me.cmdNext.Text = "Review >>"
        Me.cmdNext.UseVisualStyleBackColor = False
        '
        'fraThresholds
        '
        Me.fraThresholds.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraThresholds.Controls.Add(Me.Label1)
        Me.fraThresholds.Controls.Add(Me.txtCAC)
        Me.fraThresholds.Controls.Add(Me.lblCAC)
        Me.fraThresholds.Controls.Add(Me.lblLineExp)
        Me.fraThresholds.Controls.Add(Me.lblAreaExp)
        Me.fraThresholds.Controls.Add(Me.lblDistExp)
        Me.fraThresholds.Controls.Add(Me.txtARea)
        Me.fraThresholds.Controls.Add(Me.txtLength)
        Me.fraThresholds.Controls.Add(Me.txtDistance)
        Me.fraThresholds.Controls.Add(Me.lblArea)
        Me.fraThresholds.Controls.Add(Me.lblLength)
        Me.fraThresholds.Controls.Add(Me.lblDist)
        Me.fraThresholds.Location = New System.Drawing.Point(16, 134)
        Me.fraThresholds.Name = "fraThresholds"
        Me.fraThresholds.Size = New System.Drawing.Size(588, 163)
        Me.fraThresholds.TabIndex = 3
        Me.fraThresholds.TabStop = False
        Me.fraThresholds.Text = "Spatial Thresholds"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(300, 125)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(202, 28)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Auto-approve features above threshold." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Range: 0-1 where 1 is an exact " & _
            "match"
        '
        'txtCAC
        '
        Me.txtCAC.Location = New System.Drawing.Point(184, 121)
        Me.txtCAC.Name = "txtCAC"
        Me.txtCAC.Size = New System.Drawing.Size(108, 20)
        Me.txtCAC.TabIndex = 5
        Me.txtCAC.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblCAC
        '
        Me.lblCAC.AutoSize = True
        Me.lblCAC.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCAC.Location = New System.Drawing.Point(24, 125)
        Me.lblCAC.Name = "lblCAC"
        Me.lblCAC.Size = New System.Drawing.Size(161, 14)
        Me.lblCAC.TabIndex = 9
        Me.lblCAC.Text = "Coeff of Area Correspondence:"
        '
        'lblLineExp
        '
        Me.lblLineExp.AutoSize = True
        Me.lblLineExp.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLineExp.Location = New System.Drawing.Point(300, 60)
        Me.lblLineExp.Name = "lblLineExp"
        Me.lblLineExp.Size = New System.Drawing.Size(200, 14)
        Me.lblLineExp.TabIndex = 8
        Me.lblLineExp.Text = "Auto-approve features under threshold."
        '
        'lblAreaExp
        '
        Me.lblAreaExp.AutoSize = True
        Me.lblAreaExp.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAreaExp.Location = New System.Drawing.Point(300, 93)
        Me.lblAreaExp.Name = "lblAreaExp"
        Me.lblAreaExp.Size = New System.Drawing.Size(200, 14)
        Me.lblAreaExp.TabIndex = 7
        Me.lblAreaExp.Text = "Auto-approve features under threshold."
        '
        'lblDistExp
        '
        Me.lblDistExp.AutoSize = True
        Me.lblDistExp.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDistExp.Location = New System.Drawing.Point(300, 28)
        Me.lblDistExp.Name = "lblDistExp"
        Me.lblDistExp.Size = New System.Drawing.Size(200, 14)
        Me.lblDistExp.TabIndex = 6
        Me.lblDistExp.Text = "Auto-approve features under threshold."
        '
        'txtARea
        '
        Me.txtARea.Location = New System.Drawing.Point(184, 88)
        Me.txtARea.Name = "txtARea"
        Me.txtARea.Size = New System.Drawing.Size(108, 20)
        Me.txtARea.TabIndex = 4
        Me.txtARea.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtLength
        '
        Me.txtLength.Location = New System.Drawing.Point(184, 56)
        Me.txtLength.Name = "txtLength"
        Me.txtLength.Size = New System.Drawing.Size(108, 20)
        Me.txtLength.TabIndex = 3
        Me.txtLength.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtDistance
        '
        Me.txtDistance.Location = New System.Drawing.Point(184, 24)
        Me.txtDistance.Name = "txtDistance"
        Me.txtDistance.Size = New System.Drawing.Size(108, 20)
        Me.txtDistance.TabIndex = 2
        Me.txtDistance.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblArea
        '
        Me.lblArea.AutoSize = True
        Me.lblArea.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblArea.Location = New System.Drawing.Point(24, 93)
        Me.lblArea.Name = "lblArea"
        Me.lblArea.Size = New System.Drawing.Size(90, 14)
        Me.lblArea.TabIndex = 2
        Me.lblArea.Text = "Area % Change: "
        '
        'lblLength
        '
        Me.lblLength.AutoSize = True
        Me.lblLength.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLength.Location = New System.Drawing.Point(24, 60)
        Me.lblLength.Name = "lblLength"
        Me.lblLength.Size = New System.Drawing.Size(99, 14)
        Me.lblLength.TabIndex = 1
        Me.lblLength.Text = "Length % Change: "
        '
        'lblDist
        '
        Me.lblDist.AutoSize = True
        Me.lblDist.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDist.Location = New System.Drawing.Point(24, 28)
        Me.lblDist.Name = "lblDist"
        Me.lblDist.Size = New System.Drawing.Size(99, 14)
        Me.lblDist.TabIndex = 0
        Me.lblDist.Text = "Distance (Meters) :"
        '
        'fraQCWS
        '
        Me.fraQCWS.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraQCWS.Controls.Add(Me.lblQCWksp)
        Me.fraQCWS.Controls.Add(Me.cmdAddDataToMap)
        Me.fraQCWS.Controls.Add(Me.txtQCWS)
        Me.fraQCWS.Controls.Add(Me.cmdQCDB)
        Me.fraQCWS.Controls.Add(Me.lblQCWS)
        Me.fraQCWS.Location = New System.Drawing.Point(12, 22)
        Me.fraQCWS.Name = "fraQCWS"
        Me.fraQCWS.Size = New System.Drawing.Size(593, 103)
        Me.fraQCWS.TabIndex = 2
        Me.fraQCWS.TabStop = False
        Me.fraQCWS.Text = "QC Featureclass"
        '
        'lblQCWksp
        '
        Me.lblQCWksp.AutoSize = True
        Me.lblQCWksp.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblQCWksp.Location = New System.Drawing.Point(28, 78)
        Me.lblQCWksp.Name = "lblQCWksp"
        Me.lblQCWksp.Size = New System.Drawing.Size(68, 14)
        Me.lblQCWksp.TabIndex = 19
        Me.lblQCWksp.Text = "Workspace: "
        '
        'cmdAddDataToMap
        '
        Me.cmdAddDataToMap.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAddDataToMap.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdAddDataToMap.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAddDataToMap.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.cmdAddDataToMap.Location = New System.Drawing.Point(475, 33)
        Me.cmdAddDataToMap.Name = "cmdAddDataToMap"
        Me.cmdAddDataToMap.Size = New System.Drawing.Size(86, 29)
        Me.cmdAddDataToMap.TabIndex = 1
        Me.cmdAddDataToMap.Text = "Add to Map"
        Me.cmdAddDataToMap.UseVisualStyleBackColor = False
        '
        'txtQCWS
        '
        Me.txtQCWS.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtQCWS.BackColor = System.Drawing.Color.White
        Me.txtQCWS.Location = New System.Drawing.Point(28, 37)
        Me.txtQCWS.Name = "txtQCWS"
        Me.txtQCWS.ReadOnly = True
        Me.txtQCWS.Size = New System.Drawing.Size(383, 20)
        Me.txtQCWS.TabIndex = 1
        Me.txtQCWS.TabStop = False
        '
        'cmdQCDB
        '
        Me.cmdQCDB.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdQCDB.Image = CType(resources.GetObject("cmdQCDB.Image"), System.Drawing.Image)
        Me.cmdQCDB.Location = New System.Drawing.Point(419, 35)
        Me.cmdQCDB.Name = "cmdQCDB"
        Me.cmdQCDB.Size = New System.Drawing.Size(25, 25)
        Me.cmdQCDB.TabIndex = 18
        Me.cmdQCDB.TabStop = False
        Me.cmdQCDB.UseVisualStyleBackColor = True
        '
        'lblQCWS
        '
        Me.lblQCWS.AutoSize = True
        Me.lblQCWS.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblQCWS.Location = New System.Drawing.Point(28, 18)
        Me.lblQCWS.Name = "lblQCWS"
        Me.lblQCWS.Size = New System.Drawing.Size(195, 14)
        Me.lblQCWS.TabIndex = 16
        Me.lblQCWS.Text = "Select featureclass for QA/QC review."
        '
        'tabReview
        '
        Me.tabReview.Controls.Add(Me.lblStep2)
        Me.tabReview.Controls.Add(Me.fraReview)
        Me.tabReview.Controls.Add(Me.cmdPrev)
        Me.tabReview.Controls.Add(Me.cmdNext2)
        Me.tabReview.Location = New System.Drawing.Point(4, 23)
        Me.tabReview.Name = "tabReview"
        Me.tabReview.Padding = New System.Windows.Forms.Padding(3)
        Me.tabReview.Size = New System.Drawing.Size(621, 346)
        Me.tabReview.TabIndex = 1
        Me.tabReview.Text = "Review"
        Me.tabReview.UseVisualStyleBackColor = True
        '
        'lblStep2
        '
        Me.lblStep2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblStep2.AutoSize = True
        Me.lblStep2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStep2.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.lblStep2.Location = New System.Drawing.Point(24, 304)
        Me.lblStep2.Name = "lblStep2"
        Me.lblStep2.Size = New System.Drawing.Size(301, 15)
        Me.lblStep2.TabIndex = 7
        Me.lblStep2.Text = "Step 2:  Review, edit and approve imported features."
        '
        'fraReview
        '
        Me.fraReview.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraReview.Controls.Add(Me.lblApproved)
        Me.fraReview.Controls.Add(Me.cmdZoomTo)
        Me.fraReview.Controls.Add(Me.cmdFlash)
        Me.fraReview.Controls.Add(Me.cmdPrevEvt)
        Me.fraReview.Controls.Add(Me.cmdNextEvt)
        Me.fraReview.Controls.Add(Me.dgvReview)
        Me.fraReview.Controls.Add(Me.chkShowApproved)
        Me.fraReview.Location = New System.Drawing.Point(12, 17)
        Me.fraReview.Name = "fraReview"
        Me.fraReview.Size = New System.Drawing.Size(597, 266)
        Me.fraReview.TabIndex = 6
        Me.fraReview.TabStop = False
        Me.fraReview.Text = "Review and Edit"
        '
        'lblApproved
        '
        Me.lblApproved.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblApproved.AutoSize = True
        Me.lblApproved.Location = New System.Drawing.Point(325, 242)
        Me.lblApproved.Name = "lblApproved"
        Me.lblApproved.Size = New System.Drawing.Size(61, 14)
        Me.lblApproved.TabIndex = 11
        Me.lblApproved.Text = "Approved: "
        '
        'cmdZoomTo
        '
        Me.cmdZoomTo.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdZoomTo.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdZoomTo.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.cmdZoomTo.Location = New System.Drawing.Point(16, 159)
        Me.cmdZoomTo.Name = "cmdZoomTo"
        Me.cmdZoomTo.Size = New System.Drawing.Size(64, 29)
        Me.cmdZoomTo.TabIndex = 10
        Me.cmdZoomTo.Text = "Zoom"
        Me.cmdZoomTo.UseVisualStyleBackColor = False
        '
        'cmdFlash
        '
        Me.cmdFlash.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdFlash.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdFlash.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.cmdFlash.Location = New System.Drawing.Point(16, 123)
        Me.cmdFlash.Name = "cmdFlash"
        Me.cmdFlash.Size = New System.Drawing.Size(64, 29)
        Me.cmdFlash.TabIndex = 9
        Me.cmdFlash.Text = "Flash"
        Me.cmdFlash.UseVisualStyleBackColor = False
        '
        'cmdPrevEvt
        '
        Me.cmdPrevEvt.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdPrevEvt.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPrevEvt.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.cmdPrevEvt.Location = New System.Drawing.Point(16, 48)
        Me.cmdPrevEvt.Name = "cmdPrevEvt"
        Me.cmdPrevEvt.Size = New System.Drawing.Size(64, 29)
        Me.cmdPrevEvt.TabIndex = 8
        Me.cmdPrevEvt.Text = "Previous"
        Me.cmdPrevEvt.UseVisualStyleBackColor = False
        '
        'cmdNextEvt
        '
        Me.cmdNextEvt.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdNextEvt.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNextEvt.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.cmdNextEvt.Location = New System.Drawing.Point(16, 85)
        Me.cmdNextEvt.Name = "cmdNextEvt"
        Me.cmdNextEvt.Size = New System.Drawing.Size(64, 29)
        Me.cmdNextEvt.TabIndex = 7
        Me.cmdNextEvt.Text = "Next"
        Me.cmdNextEvt.UseVisualStyleBackColor = False
        '
        'dgvReview
        '
        Me.dgvReview.AllowUserToAddRows = False
        Me.dgvReview.AllowUserToDeleteRows = False
        Me.dgvReview.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvReview.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvReview.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvReview.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colOID, Me.colReach, Me.colSucc, Me.colDist, Me.colPerChg, Me.colCAC, Me.colApproved})
        Me.dgvReview.Location = New System.Drawing.Point(92, 30)
        Me.dgvReview.MultiSelect = False
        Me.dgvReview.Name = "dgvReview"
        Me.dgvReview.ReadOnly = True
        Me.dgvReview.RowHeadersWidth = 10
        Me.dgvReview.RowTemplate.Height = 20
        Me.dgvReview.RowTemplate.ReadOnly = True
        Me.dgvReview.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvReview.Size = New System.Drawing.Size(492, 195)
        Me.dgvReview.TabIndex = 1
        '
        'colOID
        '
        Me.colOID.HeaderText = "OID"
        Me.colOID.MaxInputLength = 50
        Me.colOID.Name = "colOID"
        Me.colOID.ReadOnly = True
        '
        'colReach
        '
        Me.colReach.HeaderText = "Reachcode"
        Me.colReach.Name = "colReach"
        Me.colReach.ReadOnly = True
        '
        'colSucc
        '
        Me.colSucc.HeaderText = "Success"
        Me.colSucc.MaxInputLength = 3
        Me.colSucc.Name = "colSucc"
        Me.colSucc.ReadOnly = True
        '
        'colDist
        '
        Me.colDist.HeaderText = "MaxDist"
        Me.colDist.Name = "colDist"
        Me.colDist.ReadOnly = True
        '
        'colPerChg
        '
        Me.colPerChg.HeaderText = "%Chg"
        Me.colPerChg.Name = "colPerChg"
        Me.colPerChg.ReadOnly = True
        '
        'colCAC
        '
        Me.colCAC.HeaderText = "CAC"
        Me.colCAC.Name = "colCAC"
        Me.colCAC.ReadOnly = True
        '
        'colApproved
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.ButtonFace
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.ActiveCaption
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.White
        Me.colApproved.DefaultCellStyle = DataGridViewCellStyle1
        Me.colApproved.HeaderText = "Approved"
        Me.colApproved.Name = "colApproved"
        Me.colApproved.ReadOnly = True
        Me.colApproved.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colApproved.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colApproved.ToolTipText = "Approve Imported Record"
        '
        'chkShowApproved
        '
        Me.chkShowApproved.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkShowApproved.AutoSize = True
        Me.chkShowApproved.Location = New System.Drawing.Point(128, 238)
        Me.chkShowApproved.Name = "chkShowApproved"
        Me.chkShowApproved.Size = New System.Drawing.Size(151, 18)
        Me.chkShowApproved.TabIndex = 0
        Me.chkShowApproved.Text = "Show approved features."
        Me.chkShowApproved.UseVisualStyleBackColor = True
        '
        'cmdPrev
        '
        Me.cmdPrev.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPrev.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdPrev.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPrev.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.cmdPrev.Location = New System.Drawing.Point(385, 302)
        Me.cmdPrev.Name = "cmdPrev"
        Me.cmdPrev.Size = New System.Drawing.Size(79, 29)
        Me.cmdPrev.TabIndex = 5
        Me.cmdPrev.Text = "<< Inputs"
        Me.cmdPrev.UseVisualStyleBackColor = False
        '
        'cmdNext2
        '
        Me.cmdNext2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdNext2.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdNext2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNext2.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.cmdNext2.Location = New System.Drawing.Point(469, 302)
        Me.cmdNext2.Name = "cmdNext2"
        Me.cmdNext2.Size = New System.Drawing.Size(135, 29)
        Me.cmdNext2.TabIndex = 4
        Me.cmdNext2.Text = "Apply to Base Data >>"
        Me.cmdNext2.UseVisualStyleBackColor = False
        '
        'tabApply
        '
        Me.tabApply.Controls.Add(Me.fraApply)
        Me.tabApply.Location = New System.Drawing.Point(4, 23)
        Me.tabApply.Name = "tabApply"
        Me.tabApply.Size = New System.Drawing.Size(621, 346)
        Me.tabApply.TabIndex = 2
        Me.tabApply.Text = "Apply"
        Me.tabApply.UseVisualStyleBackColor = True
        '
        'fraApply
        '
        Me.fraApply.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraApply.Controls.Add(Me.Label2)
        Me.fraApply.Controls.Add(Me.lblCurrFC)
        Me.fraApply.Controls.Add(Me.lblApply)
        Me.fraApply.Controls.Add(Me.cmdPrev2)
        Me.fraApply.Controls.Add(Me.fraProg)
        Me.fraApply.Controls.Add(Me.cmdApply)
        Me.fraApply.Controls.Add(Me.lblCurrWS2)
        Me.fraApply.Location = New System.Drawing.Point(8, 13)
        Me.fraApply.Name = "fraApply"
        Me.fraApply.Size = New System.Drawing.Size(602, 316)
        Me.fraApply.TabIndex = 1
        Me.fraApply.TabStop = False
        Me.fraApply.Text = "Apply Changes to Database "
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label2.Location = New System.Drawing.Point(28, 280)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(287, 15)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Step 3:  Apply approved events to base HEM table."
        '
        'lblCurrFC
        '
        Me.lblCurrFC.AutoSize = True
        Me.lblCurrFC.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurrFC.Location = New System.Drawing.Point(20, 56)
        Me.lblCurrFC.Name = "lblCurrFC"
        Me.lblCurrFC.Size = New System.Drawing.Size(103, 14)
        Me.lblCurrFC.TabIndex = 7
        Me.lblCurrFC.Text = "QC Featureclass: "
        '
        'lblApply
        '
        Me.lblApply.AutoSize = True
        Me.lblApply.Location = New System.Drawing.Point(152, 82)
        Me.lblApply.Name = "lblApply"
        Me.lblApply.Size = New System.Drawing.Size(292, 42)
        Me.lblApply.TabIndex = 6
        Me.lblApply.Text = "1. Start edit session on target workspace." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "2. Set HEM task and target." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "3. Click button to" & _
            " apply approved events to the base table.  "
        '
        'cmdPrev2
        '
        Me.cmdPrev2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPrev2.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdPrev2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPrev2.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.cmdPrev2.Location = New System.Drawing.Point(444, 272)
        Me.cmdPrev2.Name = "cmdPrev2"
        Me.cmdPrev2.Size = New System.Drawing.Size(116, 29)
        Me.cmdPrev2.TabIndex = 5
        Me.cmdPrev2.Text = "<< Review QA/QC"
        Me.cmdPrev2.UseVisualStyleBackColor = False
        '
        'fraProg
        '
        Me.fraProg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraProg.Controls.Add(Me.lblApplyStatus)
        Me.fraProg.Controls.Add(Me.prgApply)
        Me.fraProg.Location = New System.Drawing.Point(16, 181)
        Me.fraProg.Name = "fraProg"
        Me.fraProg.Size = New System.Drawing.Size(562, 78)
        Me.fraProg.TabIndex = 4
        Me.fraProg.TabStop = False
        Me.fraProg.Text = "Progress "
        '
        'lblApplyStatus
        '
        Me.lblApplyStatus.AutoSize = True
        Me.lblApplyStatus.Location = New System.Drawing.Point(24, 22)
        Me.lblApplyStatus.Name = "lblApplyStatus"
        Me.lblApplyStatus.Size = New System.Drawing.Size(41, 14)
        Me.lblApplyStatus.TabIndex = 2
        Me.lblApplyStatus.Text = "Status:"
        '
        'prgApply
        '
        Me.prgApply.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.prgApply.Location = New System.Drawing.Point(28, 45)
        Me.prgApply.Name = "prgApply"
        Me.prgApply.Size = New System.Drawing.Size(510, 14)
        Me.prgApply.TabIndex = 3
        '
        'cmdApply
        '
        Me.cmdApply.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdApply.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdApply.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.cmdApply.Location = New System.Drawing.Point(164, 134)
        Me.cmdApply.Name = "cmdApply"
        Me.cmdApply.Size = New System.Drawing.Size(232, 31)
        Me.cmdApply.TabIndex = 1
        Me.cmdApply.Text = "Apply Imported Features to HEM"
        Me.cmdApply.UseVisualStyleBackColor = False
        '
        'lblCurrWS2
        '
        Me.lblCurrWS2.AutoSize = True
        Me.lblCurrWS2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurrWS2.Location = New System.Drawing.Point(20, 30)
        Me.lblCurrWS2.Name = "lblCurrWS2"
        Me.lblCurrWS2.Size = New System.Drawing.Size(94, 14)
        Me.lblCurrWS2.TabIndex = 0
        Me.lblCurrWS2.Text = "QC Workspace: "
        '
        'frmImportToEventsQC
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(654, 447)
        Me.Controls.Add(Me.tabctrlImportQC)
        Me.Controls.Add(Me.cmdClose)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinimumSize = New System.Drawing.Size(662, 481)
        Me.Name = "frmImportToEventsQC"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.[Show]
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Import Features to Events: QA/QC "
        Me.tabctrlImportQC.ResumeLayout(False)
        Me.tabQCInputs.ResumeLayout(False)
        Me.tabQCInputs.PerformLayout()
        Me.fraThresholds.ResumeLayout(False)
        Me.fraThresholds.PerformLayout()
        Me.fraQCWS.ResumeLayout(False)
        Me.fraQCWS.PerformLayout()
        Me.tabReview.ResumeLayout(False)
        Me.tabReview.PerformLayout()
        Me.fraReview.ResumeLayout(False)
        Me.fraReview.PerformLayout()
        CType(Me.dgvReview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabApply.ResumeLayout(False)
        Me.fraApply.ResumeLayout(False)
        Me.fraApply.PerformLayout()
        Me.fraProg.ResumeLayout(False)
        Me.fraProg.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents tabctrlImportQC As System.Windows.Forms.TabControl
    Friend WithEvents tabQCInputs As System.Windows.Forms.TabPage
    Friend WithEvents tabReview As System.Windows.Forms.TabPage
    Friend WithEvents tabApply As System.Windows.Forms.TabPage
    Friend WithEvents fraQCWS As System.Windows.Forms.GroupBox
    Friend WithEvents cmdAddDataToMap As System.Windows.Forms.Button
    Friend WithEvents txtQCWS As System.Windows.Forms.TextBox
    Friend WithEvents cmdQCDB As System.Windows.Forms.Button
    Friend WithEvents lblQCWS As System.Windows.Forms.Label
    Friend WithEvents fraThresholds As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtCAC As System.Windows.Forms.TextBox
    Friend WithEvents lblCAC As System.Windows.Forms.Label
    Friend WithEvents lblLineExp As System.Windows.Forms.Label
    Friend WithEvents lblAreaExp As System.Windows.Forms.Label
    Friend WithEvents lblDistExp As System.Windows.Forms.Label
    Friend WithEvents txtARea As System.Windows.Forms.TextBox
    Friend WithEvents txtLength As System.Windows.Forms.TextBox
    Friend WithEvents txtDistance As System.Windows.Forms.TextBox
    Friend WithEvents lblArea As System.Windows.Forms.Label
    Friend WithEvents lblLength As System.Windows.Forms.Label
    Friend WithEvents lblDist As System.Windows.Forms.Label
    Friend WithEvents lblQCWksp As System.Windows.Forms.Label
    Friend WithEvents cmdNext As System.Windows.Forms.Button
    Friend WithEvents cmdPrev As System.Windows.Forms.Button
    Friend WithEvents cmdNext2 As System.Windows.Forms.Button
    Friend WithEvents fraReview As System.Windows.Forms.GroupBox
    Friend WithEvents chkShowApproved As System.Windows.Forms.CheckBox
    Friend WithEvents lblStep1 As System.Windows.Forms.Label
    Friend WithEvents dgvReview As System.Windows.Forms.DataGridView
    Private WithEvents lblStep2 As System.Windows.Forms.Label
    Friend WithEvents cmdZoomTo As System.Windows.Forms.Button
    Friend WithEvents cmdFlash As System.Windows.Forms.Button
    Friend WithEvents cmdPrevEvt As System.Windows.Forms.Button
    Friend WithEvents cmdNextEvt As System.Windows.Forms.Button
    Friend WithEvents fraApply As System.Windows.Forms.GroupBox
    Friend WithEvents lblApply As System.Windows.Forms.Label
    Friend WithEvents cmdPrev2 As System.Windows.Forms.Button
    Friend WithEvents fraProg As System.Windows.Forms.GroupBox
    Friend WithEvents lblApplyStatus As System.Windows.Forms.Label
    Friend WithEvents prgApply As System.Windows.Forms.ProgressBar
    Friend WithEvents cmdApply As System.Windows.Forms.Button
    Friend WithEvents lblCurrWS2 As System.Windows.Forms.Label
    Friend WithEvents lblCurrFC As System.Windows.Forms.Label
    Private WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents colOID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colReach As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSucc As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDist As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPerChg As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCAC As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colApproved As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents lblApproved As System.Windows.Forms.Label
End Class
