<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportToEvents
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
        Me.lblTarget = New System.Windows.Forms.Label
        Me.lblSrcLayer = New System.Windows.Forms.Label
        Me.cboSrcLayer = New System.Windows.Forms.ComboBox
        Me.lblLinkField = New System.Windows.Forms.Label
        Me.cboLinkField = New System.Windows.Forms.ComboBox
        Me.lblQCWS = New System.Windows.Forms.Label
        Me.txtQCWS = New System.Windows.Forms.TextBox
        Me.cmdQCWS = New System.Windows.Forms.Button
        Me.lblQCName = New System.Windows.Forms.Label
        Me.txtQCName = New System.Windows.Forms.TextBox
        Me.lblStatus = New System.Windows.Forms.Label
        Me.cmdImport = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblTarget
        '
        Me.lblTarget.AutoSize = True
        Me.lblTarget.Location = New System.Drawing.Point(12, 12)
        Me.lblTarget.Name = "lblTarget"
        Me.lblTarget.Size = New System.Drawing.Size(80, 13)
        Me.lblTarget.TabIndex = 0
        Me.lblTarget.Text = "Target Events: "
        '
        'lblSrcLayer
        '
        Me.lblSrcLayer.AutoSize = True
        Me.lblSrcLayer.Location = New System.Drawing.Point(12, 40)
        Me.lblSrcLayer.Name = "lblSrcLayer"
        Me.lblSrcLayer.Size = New System.Drawing.Size(76, 13)
        Me.lblSrcLayer.TabIndex = 1
        Me.lblSrcLayer.Text = "Source Layer:"
        '
        'cboSrcLayer
        '
        Me.cboSrcLayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSrcLayer.Location = New System.Drawing.Point(120, 37)
        Me.cboSrcLayer.Name = "cboSrcLayer"
        Me.cboSrcLayer.Size = New System.Drawing.Size(300, 21)
        Me.cboSrcLayer.TabIndex = 2
        '
        'lblLinkField
        '
        Me.lblLinkField.AutoSize = True
        Me.lblLinkField.Location = New System.Drawing.Point(12, 70)
        Me.lblLinkField.Name = "lblLinkField"
        Me.lblLinkField.Size = New System.Drawing.Size(56, 13)
        Me.lblLinkField.TabIndex = 3
        Me.lblLinkField.Text = "Link Field:"
        '
        'cboLinkField
        '
        Me.cboLinkField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLinkField.Location = New System.Drawing.Point(120, 67)
        Me.cboLinkField.Name = "cboLinkField"
        Me.cboLinkField.Size = New System.Drawing.Size(300, 21)
        Me.cboLinkField.TabIndex = 4
        '
        'lblQCWS
        '
        Me.lblQCWS.AutoSize = True
        Me.lblQCWS.Location = New System.Drawing.Point(12, 100)
        Me.lblQCWS.Name = "lblQCWS"
        Me.lblQCWS.Size = New System.Drawing.Size(82, 13)
        Me.lblQCWS.TabIndex = 5
        Me.lblQCWS.Text = "QC Workspace:"
        '
        'txtQCWS
        '
        Me.txtQCWS.Location = New System.Drawing.Point(120, 97)
        Me.txtQCWS.Name = "txtQCWS"
        Me.txtQCWS.ReadOnly = True
        Me.txtQCWS.Size = New System.Drawing.Size(265, 20)
        Me.txtQCWS.TabIndex = 6
        '
        'cmdQCWS
        '
        Me.cmdQCWS.Location = New System.Drawing.Point(391, 95)
        Me.cmdQCWS.Name = "cmdQCWS"
        Me.cmdQCWS.Size = New System.Drawing.Size(29, 23)
        Me.cmdQCWS.TabIndex = 7
        Me.cmdQCWS.Text = "..."
        Me.cmdQCWS.UseVisualStyleBackColor = True
        '
        'lblQCName
        '
        Me.lblQCName.AutoSize = True
        Me.lblQCName.Location = New System.Drawing.Point(12, 130)
        Me.lblQCName.Name = "lblQCName"
        Me.lblQCName.Size = New System.Drawing.Size(92, 13)
        Me.lblQCName.TabIndex = 8
        Me.lblQCName.Text = "QC Featureclass:"
        '
        'txtQCName
        '
        Me.txtQCName.Location = New System.Drawing.Point(120, 127)
        Me.txtQCName.Name = "txtQCName"
        Me.txtQCName.Size = New System.Drawing.Size(300, 20)
        Me.txtQCName.TabIndex = 9
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(12, 165)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(0, 13)
        Me.lblStatus.TabIndex = 10
        '
        'cmdImport
        '
        Me.cmdImport.Location = New System.Drawing.Point(264, 190)
        Me.cmdImport.Name = "cmdImport"
        Me.cmdImport.Size = New System.Drawing.Size(75, 23)
        Me.cmdImport.TabIndex = 11
        Me.cmdImport.Text = "Import"
        Me.cmdImport.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(345, 190)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(75, 23)
        Me.cmdClose.TabIndex = 12
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'frmImportToEvents
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(432, 225)
        Me.Controls.Add(Me.lblTarget)
        Me.Controls.Add(Me.lblSrcLayer)
        Me.Controls.Add(Me.cboSrcLayer)
        Me.Controls.Add(Me.lblLinkField)
        Me.Controls.Add(Me.cboLinkField)
        Me.Controls.Add(Me.lblQCWS)
        Me.Controls.Add(Me.txtQCWS)
        Me.Controls.Add(Me.cmdQCWS)
        Me.Controls.Add(Me.lblQCName)
        Me.Controls.Add(Me.txtQCName)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.cmdImport)
        Me.Controls.Add(Me.cmdClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmImportToEvents"
        Me.Text = "HEM: Import to Events"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblTarget As System.Windows.Forms.Label
    Friend WithEvents lblSrcLayer As System.Windows.Forms.Label
    Friend WithEvents cboSrcLayer As System.Windows.Forms.ComboBox
    Friend WithEvents lblLinkField As System.Windows.Forms.Label
    Friend WithEvents cboLinkField As System.Windows.Forms.ComboBox
    Friend WithEvents lblQCWS As System.Windows.Forms.Label
    Friend WithEvents txtQCWS As System.Windows.Forms.TextBox
    Friend WithEvents cmdQCWS As System.Windows.Forms.Button
    Friend WithEvents lblQCName As System.Windows.Forms.Label
    Friend WithEvents txtQCName As System.Windows.Forms.TextBox
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents cmdImport As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
End Class
