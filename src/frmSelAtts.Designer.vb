<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelAtts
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
        Me.fraFeat1 = New System.Windows.Forms.GroupBox
        Me.lstFeat1 = New System.Windows.Forms.ListBox
        Me.fraFeat2 = New System.Windows.Forms.GroupBox
        Me.lstFeat2 = New System.Windows.Forms.ListBox
        Me.radFeat1 = New System.Windows.Forms.RadioButton
        Me.radFeat2 = New System.Windows.Forms.RadioButton
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.fraFeat1.SuspendLayout()
        Me.fraFeat2.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraFeat1
        '
        Me.fraFeat1.Controls.Add(Me.lstFeat1)
        Me.fraFeat1.Location = New System.Drawing.Point(4, 9)
        Me.fraFeat1.Name = "fraFeat1"
        Me.fraFeat1.Size = New System.Drawing.Size(192, 271)
        Me.fraFeat1.TabIndex = 0
        Me.fraFeat1.TabStop = False
        Me.fraFeat1.Text = "Feature 1: "
        '
        'lstFeat1
        '
        Me.lstFeat1.FormattingEnabled = True
        Me.lstFeat1.HorizontalScrollbar = True
        Me.lstFeat1.ItemHeight = 14
        Me.lstFeat1.Location = New System.Drawing.Point(8, 17)
        Me.lstFeat1.Name = "lstFeat1"
        Me.lstFeat1.SelectionMode = System.Windows.Forms.SelectionMode.None
        Me.lstFeat1.Size = New System.Drawing.Size(176, 242)
        Me.lstFeat1.TabIndex = 0
        '
        'fraFeat2
        '
        Me.fraFeat2.Controls.Add(Me.lstFeat2)
        Me.fraFeat2.Location = New System.Drawing.Point(200, 9)
        Me.fraFeat2.Name = "fraFeat2"
        Me.fraFeat2.Size = New System.Drawing.Size(192, 271)
        Me.fraFeat2.TabIndex = 1
        Me.fraFeat2.TabStop = False
        Me.fraFeat2.Text = "Feature 2: "
        '
        'lstFeat2
        '
        Me.lstFeat2.FormattingEnabled = True
        Me.lstFeat2.HorizontalScrollbar = True
        Me.lstFeat2.ItemHeight = 14
        Me.lstFeat2.Location = New System.Drawing.Point(8, 17)
        Me.lstFeat2.Name = "lstFeat2"
        Me.lstFeat2.Size = New System.Drawing.Size(176, 242)
        Me.lstFeat2.TabIndex = 0
        '
        'radFeat1
        '
        Me.radFeat1.AutoSize = True
        Me.radFeat1.Location = New System.Drawing.Point(40, 284)
        Me.radFeat1.Name = "radFeat1"
        Me.radFeat1.Size = New System.Drawing.Size(121, 18)
        Me.radFeat1.TabIndex = 2
        Me.radFeat1.TabStop = True
        Me.radFeat1.Text = "Feature 1 Attributes"
        Me.radFeat1.UseVisualStyleBackColor = True
        '
        'radFeat2
        '
        Me.radFeat2.AutoSize = True
        Me.radFeat2.Location = New System.Drawing.Point(240, 284)
        Me.radFeat2.Name = "radFeat2"
        Me.radFeat2.Size = New System.Drawing.Size(121, 18)
        Me.radFeat2.TabIndex = 3
        Me.radFeat2.TabStop = True
        Me.radFeat2.Text = "Feature 2 Attributes"
        Me.radFeat2.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdOK.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.cmdOK.Location = New System.Drawing.Point(128, 312)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(64, 27)
        Me.cmdOK.TabIndex = 4
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.cmdCancel.Location = New System.Drawing.Point(204, 312)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(64, 27)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'frmSelAtts
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(398, 347)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.radFeat2)
        Me.Controls.Add(Me.radFeat1)
        Me.Controls.Add(Me.fraFeat2)
        Me.Controls.Add(Me.fraFeat1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(406, 381)
        Me.Name = "frmSelAtts"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select Attributes for Merge Events"
        Me.fraFeat1.ResumeLayout(False)
        Me.fraFeat2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents fraFeat1 As System.Windows.Forms.GroupBox
    Friend WithEvents lstFeat1 As System.Windows.Forms.ListBox
    Friend WithEvents fraFeat2 As System.Windows.Forms.GroupBox
    Friend WithEvents lstFeat2 As System.Windows.Forms.ListBox
    Friend WithEvents radFeat1 As System.Windows.Forms.RadioButton
    Friend WithEvents radFeat2 As System.Windows.Forms.RadioButton
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class
