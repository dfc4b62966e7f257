<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUpdateToGUID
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUpdateToGUID))
        Me.fraUpdateID = New System.Windows.Forms.GroupBox
        Me.chkPreserveIDs = New System.Windows.Forms.CheckBox
        Me.lstTables = New System.Windows.Forms.CheckedListBox
        Me.lblProg = New System.Windows.Forms.Label
        Me.cmdUnselAll = New System.Windows.Forms.Button
        Me.cmdSelAll = New System.Windows.Forms.Button
        Me.lblTables = New System.Windows.Forms.Label
        Me.lblHEMTab = New System.Windows.Forms.Label
        Me.cmdBrowse = New System.Windows.Forms.Button
        Me.txtHEMTrack = New System.Windows.Forms.TextBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.fraUpdateID.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraUpdateID
        '
        Me.fraUpdateID.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraUpdateID.Controls.Add(Me.chkPreserveIDs)
        Me.fraUpdateID.Controls.Add(Me.lstTables)
        Me.fraUpdateID.Controls.Add(Me.lblProg)
        Me.fraUpdateID.Controls.Add(Me.cmdUnselAll)
        Me.fraUpdateID.Controls.Add(Me.cmdSelAll)
        Me.fraUpdateID.Controls.Add(Me.lblTables)
        Me.fraUpdateID.Controls.Add(Me.lblHEMTab)
        Me.fraUpdateID.Controls.Add(Me.cmdBrowse)
        Me.fraUpdateID.Controls.Add(Me.txtHEMTrack)
        Me.fraUpdateID.Location = New System.Drawing.Point(4, 8)
        Me.fraUpdateID.Name = "fraUpdateID"
        Me.fraUpdateID.Size = New System.Drawing.Size(269, 272)
        Me.fraUpdateID.TabIndex = 0
        Me.fraUpdateID.TabStop = False
        Me.fraUpdateID.Text = "Select Inputs "
        '
        'chkPreserveIDs
        '
        Me.chkPreserveIDs.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkPreserveIDs.AutoSize = True
        Me.chkPreserveIDs.Location = New System.Drawing.Point(20, 228)
        Me.chkPreserveIDs.Name = "chkPreserveIDs"
        Me.chkPreserveIDs.Size = New System.Drawing.Size(159, 18)
        Me.chkPreserveIDs.TabIndex = 9
        Me.chkPreserveIDs.Text = "Preserve Existing ID Values"
        Me.chkPreserveIDs.UseVisualStyleBackColor = True
        '
        'lstTables
        '
        Me.lstTables.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstTables.CheckOnClick = True
        Me.lstTables.FormattingEnabled = True
        Me.lstTables.Location = New System.Drawing.Point(16, 88)
        Me.lstTables.Name = "lstTables"
        Me.lstTables.Size = New System.Drawing.Size(151, 124)
        Me.lstTables.TabIndex = 8
        '
        'lblProg
        '
        Me.lblProg.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblProg.AutoSize = True
        Me.lblProg.Location = New System.Drawing.Point(20, 252)
        Me.lblProg.Name = "lblProg"
        Me.lblProg.Size = New System.Drawing.Size(93, 14)
        Me.lblProg.TabIndex = 7
        Me.lblProg.Text = "Update ID Status: "
        '
        'cmdUnselAll
        '
        Me.cmdUnselAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdUnselAll.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdUnselAll.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdUnselAll.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.cmdUnselAll.Location = New System.Drawing.Point(175, 149)
        Me.cmdUnselAll.Name = "cmdUnselAll"
        Me.cmdUnselAll.Size = New System.Drawing.Size(88, 27)
        Me.cmdUnselAll.TabIndex = 6
        Me.cmdUnselAll.Text = "Unselect All"
        Me.cmdUnselAll.UseVisualStyleBackColor = False
        '
        'cmdSelAll
        '
        Me.cmdSelAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSelAll.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdSelAll.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSelAll.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.cmdSelAll.Location = New System.Drawing.Point(175, 110)
        Me.cmdSelAll.Name = "cmdSelAll"
        Me.cmdSelAll.Size = New System.Drawing.Size(88, 27)
        Me.cmdSelAll.TabIndex = 5
        Me.cmdSelAll.Text = "Select All"
        Me.cmdSelAll.UseVisualStyleBackColor = False
        '
        'lblTables
        '
        Me.lblTables.AutoSize = True
        Me.lblTables.Location = New System.Drawing.Point(16, 71)
        Me.lblTables.Name = "lblTables"
        Me.lblTables.Size = New System.Drawing.Size(126, 14)
        Me.lblTables.TabIndex = 4
        Me.lblTables.Text = "Select Tables for Update"
        '
        'lblHEMTab
        '
        Me.lblHEMTab.AutoSize = True
        Me.lblHEMTab.Location = New System.Drawing.Point(16, 24)
        Me.lblHEMTab.Name = "lblHEMTab"
        Me.lblHEMTab.Size = New System.Drawing.Size(134, 14)
        Me.lblHEMTab.TabIndex = 2
        Me.lblHEMTab.Text = "Select HEM Tracking Table"
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBrowse.Image = CType(resources.GetObject("cmdBrowse.Image"), System.Drawing.Image)
        Me.cmdBrowse.Location = New System.Drawing.Point(231, 39)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(24, 26)
        Me.cmdBrowse.TabIndex = 1
        Me.cmdBrowse.UseVisualStyleBackColor = True
        '
        'txtHEMTrack
        '
        Me.txtHEMTrack.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtHEMTrack.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.txtHEMTrack.Location = New System.Drawing.Point(16, 41)
        Me.txtHEMTrack.Name = "txtHEMTrack"
        Me.txtHEMTrack.ReadOnly = True
        Me.txtHEMTrack.Size = New System.Drawing.Size(211, 20)
        Me.txtHEMTrack.TabIndex = 0
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdOK.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.cmdOK.Location = New System.Drawing.Point(127, 288)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(68, 27)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "Update"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.cmdCancel.Location = New System.Drawing.Point(199, 288)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(68, 27)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'frmUpdateToGUID
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(277, 326)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.fraUpdateID)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(285, 360)
        Me.Name = "frmUpdateToGUID"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Upgrade HEM Event Featureclasses"
        Me.fraUpdateID.ResumeLayout(False)
        Me.fraUpdateID.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents fraUpdateID As System.Windows.Forms.GroupBox
    Friend WithEvents lblTables As System.Windows.Forms.Label
    Friend WithEvents lblHEMTab As System.Windows.Forms.Label
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents txtHEMTrack As System.Windows.Forms.TextBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdUnselAll As System.Windows.Forms.Button
    Friend WithEvents cmdSelAll As System.Windows.Forms.Button
    Friend WithEvents lblProg As System.Windows.Forms.Label
    Friend WithEvents lstTables As System.Windows.Forms.CheckedListBox
    Friend WithEvents chkPreserveIDs As System.Windows.Forms.CheckBox
End Class
