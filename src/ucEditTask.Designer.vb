<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucEditTask
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.cboEditTask = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'cboEditTask
        '
        Me.cboEditTask.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cboEditTask.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboEditTask.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboEditTask.FormattingEnabled = True
        Me.cboEditTask.Location = New System.Drawing.Point(0, 0)
        Me.cboEditTask.Name = "cboEditTask"
        Me.cboEditTask.Size = New System.Drawing.Size(220, 22)
        Me.cboEditTask.TabIndex = 0
        '
        'ucEditTask
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cboEditTask)
        Me.Name = "ucEditTask"
        Me.Size = New System.Drawing.Size(220, 22)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cboEditTask As System.Windows.Forms.ComboBox
End Class
