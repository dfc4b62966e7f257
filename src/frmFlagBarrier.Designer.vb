<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFlagBarrier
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
        Me.fraFlagBarrier = New System.Windows.Forms.GroupBox
        Me.optFlag = New System.Windows.Forms.RadioButton
        Me.optBarrier = New System.Windows.Forms.RadioButton
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'fraFlagBarrier
        '
        Me.fraFlagBarrier.Location = New System.Drawing.Point(8, 8)
        Me.fraFlagBarrier.Size = New System.Drawing.Size(236, 76)
        Me.fraFlagBarrier.TabIndex = 0
        Me.fraFlagBarrier.Text = "Make from the points"
        Me.fraFlagBarrier.Name = "fraFlagBarrier"
        '
        'optFlag
        '
        Me.optFlag.Location = New System.Drawing.Point(12, 20)
        Me.optFlag.Size = New System.Drawing.Size(200, 20)
        Me.optFlag.TabIndex = 0
        Me.optFlag.Text = "Edge flags"
        Me.optFlag.Checked = True
        Me.optFlag.Name = "optFlag"
        Me.fraFlagBarrier.Controls.Add(Me.optFlag)
        '
        'optBarrier
        '
        Me.optBarrier.Location = New System.Drawing.Point(12, 46)
        Me.optBarrier.Size = New System.Drawing.Size(200, 20)
        Me.optBarrier.TabIndex = 1
        Me.optBarrier.Text = "Edge barriers"
        Me.optBarrier.Name = "optBarrier"
        Me.fraFlagBarrier.Controls.Add(Me.optBarrier)
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(86, 92)
        Me.cmdOK.Size = New System.Drawing.Size(76, 24)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "OK"
        Me.cmdOK.Name = "cmdOK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(168, 92)
        Me.cmdCancel.Size = New System.Drawing.Size(76, 24)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.Name = "cmdCancel"
        '
        'frmFlagBarrier
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(252, 124)
        Me.Controls.Add(Me.fraFlagBarrier)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.AcceptButton = Me.cmdOK
        Me.CancelButton = Me.cmdCancel
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFlagBarrier"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "HEM: Flag or Barrier"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents fraFlagBarrier As System.Windows.Forms.GroupBox
    Friend WithEvents optFlag As System.Windows.Forms.RadioButton
    Friend WithEvents optBarrier As System.Windows.Forms.RadioButton
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class
