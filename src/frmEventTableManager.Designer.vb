<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEventTableManager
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
        Me.mnuMain = New System.Windows.Forms.MenuStrip
        Me.menuAddNew = New System.Windows.Forms.ToolStripMenuItem
        Me.menuDeleteMain = New System.Windows.Forms.ToolStripMenuItem
        Me.tvEFC = New System.Windows.Forms.TreeView
        Me.mnuMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnuMain
        '
        Me.mnuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuAddNew, Me.menuDeleteMain})
        Me.mnuMain.Location = New System.Drawing.Point(0, 0)
        Me.mnuMain.Name = "mnuMain"
        Me.mnuMain.Size = New System.Drawing.Size(344, 24)
        Me.mnuMain.TabIndex = 0
        '
        'menuAddNew
        '
        Me.menuAddNew.Name = "menuAddNew"
        Me.menuAddNew.Size = New System.Drawing.Size(64, 20)
        Me.menuAddNew.Text = "Add New"
        '
        'menuDeleteMain
        '
        Me.menuDeleteMain.Name = "menuDeleteMain"
        Me.menuDeleteMain.Size = New System.Drawing.Size(52, 20)
        Me.menuDeleteMain.Text = "Delete"
        '
        'tvEFC
        '
        Me.tvEFC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvEFC.Location = New System.Drawing.Point(0, 24)
        Me.tvEFC.Name = "tvEFC"
        Me.tvEFC.Size = New System.Drawing.Size(344, 398)
        Me.tvEFC.TabIndex = 1
        '
        'frmEventTableManager
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(344, 422)
        Me.Controls.Add(Me.tvEFC)
        Me.Controls.Add(Me.mnuMain)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MainMenuStrip = Me.mnuMain
        Me.Name = "frmEventTableManager"
        Me.Text = "HEM Event Table Manager"
        Me.mnuMain.ResumeLayout(False)
        Me.mnuMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents mnuMain As System.Windows.Forms.MenuStrip
    Friend WithEvents menuAddNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuDeleteMain As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tvEFC As System.Windows.Forms.TreeView
End Class
