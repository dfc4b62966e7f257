<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLinkField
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
        Me.fraLinkField = New System.Windows.Forms.GroupBox
        Me.cmdSelect = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.cmbLinkField = New System.Windows.Forms.ComboBox
        Me.fraLinkField.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraLinkField
        '
        Me.fraLinkField.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraLinkField.Controls.Add(Me.cmbLinkField)
        Me.fraLinkField.Location = New System.Drawing.Point(4, 8)
        Me.fraLinkField.Name = "fraLinkField"
        Me.fraLinkField.Size = New System.Drawing.Size(292, 68)
        Me.fraLinkField.TabIndex = 0
        Me.fraLinkField.TabStop = False
        Me.fraLinkField.Text = "Select Field "
        '
        'cmdSelect
        '
        Me.cmdSelect.Location = New System.Drawing.Point(128, 84)
        Me.cmdSelect.Name = "cmdSelect"
        Me.cmdSelect.Size = New System.Drawing.Size(68, 24)
        Me.cmdSelect.TabIndex = 1
        Me.cmdSelect.Text = "Select"
        Me.cmdSelect.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(208, 84)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(68, 24)
        Me.cmdClose.TabIndex = 2
        Me.cmdClose.Text = "Cancel"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'cmbLinkField
        '
        Me.cmbLinkField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLinkField.FormattingEnabled = True
        Me.cmbLinkField.Location = New System.Drawing.Point(16, 24)
        Me.cmbLinkField.Name = "cmbLinkField"
        Me.cmbLinkField.Size = New System.Drawing.Size(256, 22)
        Me.cmbLinkField.TabIndex = 0
        '
        'frmLinkField
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(307, 116)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdSelect)
        Me.Controls.Add(Me.fraLinkField)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "frmLinkField"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Link Field for Target Featureclass"
        Me.fraLinkField.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents fraLinkField As System.Windows.Forms.GroupBox
    Friend WithEvents cmdSelect As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmbLinkField As System.Windows.Forms.ComboBox
End Class
