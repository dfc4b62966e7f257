<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmValidateArea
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
        Me.lblValidate = New System.Windows.Forms.Label
        Me.cmdAccept = New System.Windows.Forms.Button
        Me.cmdReject = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblValidate
        '
        Me.lblValidate.Location = New System.Drawing.Point(12, 12)
        Me.lblValidate.Size = New System.Drawing.Size(360, 96)
        Me.lblValidate.Name = "lblValidate"
        '
        'cmdAccept
        '
        Me.cmdAccept.Location = New System.Drawing.Point(214, 116)
        Me.cmdAccept.Size = New System.Drawing.Size(76, 24)
        Me.cmdAccept.TabIndex = 0
        Me.cmdAccept.Text = "Accept"
        Me.cmdAccept.Name = "cmdAccept"
        '
        'cmdReject
        '
        Me.cmdReject.Location = New System.Drawing.Point(296, 116)
        Me.cmdReject.Size = New System.Drawing.Size(76, 24)
        Me.cmdReject.TabIndex = 1
        Me.cmdReject.Text = "Reject"
        Me.cmdReject.Name = "cmdReject"
        '
        'frmValidateArea
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(384, 148)
        Me.Controls.Add(Me.lblValidate)
        Me.Controls.Add(Me.cmdAccept)
        Me.Controls.Add(Me.cmdReject)
        Me.CancelButton = Me.cmdReject
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmValidateArea"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "HEM: Validate Area Event"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblValidate As System.Windows.Forms.Label
    Friend WithEvents cmdAccept As System.Windows.Forms.Button
    Friend WithEvents cmdReject As System.Windows.Forms.Button
End Class
