<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRepairCont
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRepairCont))
        Me.fraSetUp = New System.Windows.Forms.GroupBox
        Me.graErrTypes = New System.Windows.Forms.GroupBox
        Me.chkShowRtErrs = New System.Windows.Forms.CheckBox
        Me.radNoEvtData = New System.Windows.Forms.RadioButton
        Me.radOverlaps = New System.Windows.Forms.RadioButton
        Me.radGaps = New System.Windows.Forms.RadioButton
        Me.radAll = New System.Windows.Forms.RadioButton
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmbEvtTabs = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmdSelErrWS = New System.Windows.Forms.Button
        Me.txtCheckWS = New System.Windows.Forms.TextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmdRemoveRow = New System.Windows.Forms.Button
        Me.cmdManualFix = New System.Windows.Forms.Button
        Me.cmdDrawOverlaps = New System.Windows.Forms.Button
        Me.cmdRepGaps = New System.Windows.Forms.Button
        Me.cmdZoom = New System.Windows.Forms.Button
        Me.dgvErrors = New System.Windows.Forms.DataGridView
        Me.OID = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ReachCode = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ErrorType = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Comments = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ctxMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RemoveRow = New System.Windows.Forms.ToolStripMenuItem
        Me.tipRepCont = New System.Windows.Forms.ToolTip(Me.components)
        Me.fraSetUp.SuspendLayout()
        Me.graErrTypes.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.dgvErrors, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ctxMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraSetUp
        '
        Me.fraSetUp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraSetUp.Controls.Add(Me.graErrTypes)
        Me.fraSetUp.Controls.Add(Me.Label2)
        Me.fraSetUp.Controls.Add(Me.cmbEvtTabs)
        Me.fraSetUp.Controls.Add(Me.Label1)
        Me.fraSetUp.Controls.Add(Me.cmdSelErrWS)
        Me.fraSetUp.Controls.Add(Me.txtCheckWS)
        Me.fraSetUp.Location = New System.Drawing.Point(4, 4)
        Me.fraSetUp.Name = "fraSetUp"
        Me.fraSetUp.Size = New System.Drawing.Size(518, 125)
        Me.fraSetUp.TabIndex = 2
        Me.fraSetUp.TabStop = False
        Me.fraSetUp.Text = "Inputs: "
        '
        'graErrTypes
        '
        Me.graErrTypes.Controls.Add(Me.chkShowRtErrs)
        Me.graErrTypes.Controls.Add(Me.radNoEvtData)
        Me.graErrTypes.Controls.Add(Me.radOverlaps)
        Me.graErrTypes.Controls.Add(Me.radGaps)
        Me.graErrTypes.Controls.Add(Me.radAll)
        Me.graErrTypes.Location = New System.Drawing.Point(324, 22)
        Me.graErrTypes.Name = "graErrTypes"
        Me.graErrTypes.Size = New System.Drawing.Size(184, 90)
        Me.graErrTypes.TabIndex = 6
        Me.graErrTypes.TabStop = False
        Me.graErrTypes.Text = "Error Types"
        '
        'chkShowRtErrs
        '
        Me.chkShowRtErrs.AutoSize = True
        Me.chkShowRtErrs.Location = New System.Drawing.Point(60, 34)
        Me.chkShowRtErrs.Name = "chkShowRtErrs"
        Me.chkShowRtErrs.Size = New System.Drawing.Size(107, 18)
        Me.chkShowRtErrs.TabIndex = 4
        Me.chkShowRtErrs.Text = "List Route Errors"
        Me.chkShowRtErrs.UseVisualStyleBackColor = True
        '
        'radNoEvtData
        '
        Me.radNoEvtData.AutoSize = True
        Me.radNoEvtData.Location = New System.Drawing.Point(8, 69)
        Me.radNoEvtData.Name = "radNoEvtData"
        Me.radNoEvtData.Size = New System.Drawing.Size(74, 18)
        Me.radNoEvtData.TabIndex = 3
        Me.radNoEvtData.TabStop = True
        Me.radNoEvtData.Text = "No Events"
        Me.radNoEvtData.UseVisualStyleBackColor = True
        '
        'radOverlaps
        '
        Me.radOverlaps.AutoSize = True
        Me.radOverlaps.Location = New System.Drawing.Point(8, 52)
        Me.radOverlaps.Name = "radOverlaps"
        Me.radOverlaps.Size = New System.Drawing.Size(69, 18)
        Me.radOverlaps.TabIndex = 2
        Me.radOverlaps.TabStop = True
        Me.radOverlaps.Text = "Overlaps"
        Me.radOverlaps.UseVisualStyleBackColor = True
        '
        'radGaps
        '
        Me.radGaps.AutoSize = True
        Me.radGaps.Location = New System.Drawing.Point(8, 34)
        Me.radGaps.Name = "radGaps"
        Me.radGaps.Size = New System.Drawing.Size(51, 18)
        Me.radGaps.TabIndex = 1
        Me.radGaps.TabStop = True
        Me.radGaps.Text = "Gaps"
        Me.radGaps.UseVisualStyleBackColor = True
        '
        'radAll
        '
        Me.radAll.AutoSize = True
        Me.radAll.Location = New System.Drawing.Point(8, 17)
        Me.radAll.Name = "radAll"
        Me.radAll.Size = New System.Drawing.Size(37, 18)
        Me.radAll.TabIndex = 0
        Me.radAll.TabStop = True
        Me.radAll.Text = "All"
        Me.radAll.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(16, 69)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(140, 14)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Select Event Feature Class "
        '
        'cmbEvtTabs
        '
        Me.cmbEvtTabs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbEvtTabs.FormattingEnabled = True
        Me.cmbEvtTabs.Location = New System.Drawing.Point(16, 86)
        Me.cmbEvtTabs.Name = "cmbEvtTabs"
        Me.cmbEvtTabs.Size = New System.Drawing.Size(260, 22)
        Me.cmbEvtTabs.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(185, 14)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Select Continuous Check Workspace"
        '
        'cmdSelErrWS
        '
        Me.cmdSelErrWS.Image = CType(resources.GetObject("cmdSelErrWS.Image"), System.Drawing.Image)
        Me.cmdSelErrWS.Location = New System.Drawing.Point(280, 37)
        Me.cmdSelErrWS.Name = "cmdSelErrWS"
        Me.cmdSelErrWS.Size = New System.Drawing.Size(24, 26)
        Me.cmdSelErrWS.TabIndex = 1
        Me.cmdSelErrWS.UseVisualStyleBackColor = True
        '
        'txtCheckWS
        '
        Me.txtCheckWS.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.txtCheckWS.Location = New System.Drawing.Point(16, 39)
        Me.txtCheckWS.Name = "txtCheckWS"
        Me.txtCheckWS.ReadOnly = True
        Me.txtCheckWS.Size = New System.Drawing.Size(260, 20)
        Me.txtCheckWS.TabIndex = 0
        Me.txtCheckWS.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.cmdRemoveRow)
        Me.GroupBox1.Controls.Add(Me.cmdManualFix)
        Me.GroupBox1.Controls.Add(Me.cmdDrawOverlaps)
        Me.GroupBox1.Controls.Add(Me.cmdRepGaps)
        Me.GroupBox1.Controls.Add(Me.cmdZoom)
        Me.GroupBox1.Controls.Add(Me.dgvErrors)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 134)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(518, 202)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Event Errors:"
        '
        'cmdRemoveRow
        '
        Me.cmdRemoveRow.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdRemoveRow.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRemoveRow.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.cmdRemoveRow.Location = New System.Drawing.Point(8, 152)
        Me.cmdRemoveRow.Name = "cmdRemoveRow"
        Me.cmdRemoveRow.Size = New System.Drawing.Size(96, 25)
        Me.cmdRemoveRow.TabIndex = 11
        Me.cmdRemoveRow.Text = "Remove Row"
        Me.cmdRemoveRow.UseVisualStyleBackColor = False
        '
        'cmdManualFix
        '
        Me.cmdManualFix.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdManualFix.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdManualFix.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.cmdManualFix.Location = New System.Drawing.Point(8, 124)
        Me.cmdManualFix.Name = "cmdManualFix"
        Me.cmdManualFix.Size = New System.Drawing.Size(96, 25)
        Me.cmdManualFix.TabIndex = 10
        Me.cmdManualFix.Text = "Manual Repair"
        Me.cmdManualFix.UseVisualStyleBackColor = False
        '
        'cmdDrawOverlaps
        '
        Me.cmdDrawOverlaps.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdDrawOverlaps.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDrawOverlaps.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.cmdDrawOverlaps.Location = New System.Drawing.Point(8, 56)
        Me.cmdDrawOverlaps.Name = "cmdDrawOverlaps"
        Me.cmdDrawOverlaps.Size = New System.Drawing.Size(96, 25)
        Me.cmdDrawOverlaps.TabIndex = 9
        Me.cmdDrawOverlaps.Text = "Outline Errors"
        Me.cmdDrawOverlaps.UseVisualStyleBackColor = False
        '
        'cmdRepGaps
        '
        Me.cmdRepGaps.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdRepGaps.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRepGaps.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.cmdRepGaps.Location = New System.Drawing.Point(8, 96)
        Me.cmdRepGaps.Name = "cmdRepGaps"
        Me.cmdRepGaps.Size = New System.Drawing.Size(96, 25)
        Me.cmdRepGaps.TabIndex = 8
        Me.cmdRepGaps.Text = "Auto Repair"
        Me.cmdRepGaps.UseVisualStyleBackColor = False
        '
        'cmdZoom
        '
        Me.cmdZoom.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdZoom.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdZoom.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.cmdZoom.Location = New System.Drawing.Point(8, 28)
        Me.cmdZoom.Name = "cmdZoom"
        Me.cmdZoom.Size = New System.Drawing.Size(96, 25)
        Me.cmdZoom.TabIndex = 7
        Me.cmdZoom.Text = "Zoom to Event"
        Me.cmdZoom.UseVisualStyleBackColor = False
        '
        'dgvErrors
        '
        Me.dgvErrors.AllowUserToAddRows = False
        Me.dgvErrors.AllowUserToDeleteRows = False
        Me.dgvErrors.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvErrors.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvErrors.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.OID, Me.ReachCode, Me.ErrorType, Me.Comments})
        Me.dgvErrors.ContextMenuStrip = Me.ctxMenu
        Me.dgvErrors.Location = New System.Drawing.Point(112, 17)
        Me.dgvErrors.MultiSelect = False
        Me.dgvErrors.Name = "dgvErrors"
        Me.dgvErrors.ReadOnly = True
        Me.dgvErrors.RowHeadersWidth = 5
        Me.dgvErrors.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgvErrors.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgvErrors.RowTemplate.Height = 20
        Me.dgvErrors.RowTemplate.ReadOnly = True
        Me.dgvErrors.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvErrors.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvErrors.Size = New System.Drawing.Size(396, 177)
        Me.dgvErrors.TabIndex = 6
        '
        'OID
        '
        Me.OID.HeaderText = "OID"
        Me.OID.Name = "OID"
        Me.OID.ReadOnly = True
        Me.OID.Width = 33
        '
        'ReachCode
        '
        Me.ReachCode.HeaderText = "ReachCode"
        Me.ReachCode.Name = "ReachCode"
        Me.ReachCode.ReadOnly = True
        Me.ReachCode.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        '
        'ErrorType
        '
        Me.ErrorType.HeaderText = "Error Type"
        Me.ErrorType.Name = "ErrorType"
        Me.ErrorType.ReadOnly = True
        Me.ErrorType.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ErrorType.Width = 85
        '
        'Comments
        '
        Me.Comments.HeaderText = "Comments"
        Me.Comments.Name = "Comments"
        Me.Comments.ReadOnly = True
        Me.Comments.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Comments.Width = 500
        '
        'ctxMenu
        '
        Me.ctxMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RemoveRow})
        Me.ctxMenu.Name = "ctxMenu"
        Me.ctxMenu.Size = New System.Drawing.Size(149, 26)
        '
        'RemoveRow
        '
        Me.RemoveRow.Name = "RemoveRow"
        Me.RemoveRow.Size = New System.Drawing.Size(148, 22)
        Me.RemoveRow.Text = "Remove Row"
        '
        'frmRepairCont
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(527, 341)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.fraSetUp)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(523, 375)
        Me.Name = "frmRepairCont"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Repair Continuous Events"
        Me.TopMost = True
        Me.fraSetUp.ResumeLayout(False)
        Me.fraSetUp.PerformLayout()
        Me.graErrTypes.ResumeLayout(False)
        Me.graErrTypes.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.dgvErrors, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ctxMenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents fraSetUp As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdSelErrWS As System.Windows.Forms.Button
    Friend WithEvents txtCheckWS As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbEvtTabs As System.Windows.Forms.ComboBox
    Friend WithEvents graErrTypes As System.Windows.Forms.GroupBox
    Friend WithEvents radNoEvtData As System.Windows.Forms.RadioButton
    Friend WithEvents radOverlaps As System.Windows.Forms.RadioButton
    Friend WithEvents radGaps As System.Windows.Forms.RadioButton
    Friend WithEvents radAll As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents dgvErrors As System.Windows.Forms.DataGridView
    Friend WithEvents cmdZoom As System.Windows.Forms.Button
    Friend WithEvents cmdRepGaps As System.Windows.Forms.Button
    Friend WithEvents cmdDrawOverlaps As System.Windows.Forms.Button
    Friend WithEvents cmdManualFix As System.Windows.Forms.Button
    Friend WithEvents chkShowRtErrs As System.Windows.Forms.CheckBox
    Friend WithEvents tipRepCont As System.Windows.Forms.ToolTip
    Friend WithEvents OID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ReachCode As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ErrorType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Comments As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ctxMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RemoveRow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdRemoveRow As System.Windows.Forms.Button
End Class
