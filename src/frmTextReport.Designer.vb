Partial Class frmTextReport
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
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
        Me.fraTextReport = New System.Windows.Forms.GroupBox
        Me.txtTextReport = New System.Windows.Forms.RichTextBox
        Me.cmdClose = New System.Windows.Forms.Button
        Me.cmdSaveText = New System.Windows.Forms.Button
        Me.fraTextReport.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraTextReport
        '
        Me.fraTextReport.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraTextReport.Controls.Add(Me.txtTextReport)
        Me.fraTextReport.Location = New System.Drawing.Point(8, 8)
        Me.fraTextReport.Name = "fraTextReport"
        Me.fraTextReport.Size = New System.Drawing.Size(593, 407)
        Me.fraTextReport.TabIndex = 0
        Me.fraTextReport.TabStop = False
        '
        'txtTextReport
        '
        Me.txtTextReport.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTextReport.Location = New System.Drawing.Point(8, 16)
        Me.txtTextReport.Name = "txtTextReport"
        Me.txtTextReport.Size = New System.Drawing.Size(577, 383)
        Me.txtTextReport.TabIndex = 3
        Me.txtTextReport.Text = "RichTextBox1"
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdClose.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdClose.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.cmdClose.Location = New System.Drawing.Point(318, 431)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(64, 24)
        Me.cmdClose.TabIndex = 4
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'cmdSaveText
        '
        Me.cmdSaveText.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdSaveText.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdSaveText.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSaveText.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.cmdSaveText.Location = New System.Drawing.Point(156, 431)
        Me.cmdSaveText.Name = "cmdSaveText"
        Me.cmdSaveText.Size = New System.Drawing.Size(134, 24)
        Me.cmdSaveText.TabIndex = 3
        Me.cmdSaveText.Text = "Save Report to File"
        Me.cmdSaveText.UseVisualStyleBackColor = False
        '
        'frmTextReport
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(609, 468)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdSaveText)
        Me.Controls.Add(Me.fraTextReport)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTextReport"
        Me.fraTextReport.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents fraTextReport As System.Windows.Forms.GroupBox
    Friend WithEvents txtTextReport As System.Windows.Forms.RichTextBox
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdSaveText As System.Windows.Forms.Button
End Class
