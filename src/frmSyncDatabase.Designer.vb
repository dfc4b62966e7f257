<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSyncDatabase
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

    Friend WithEvents lblWorkspace As System.Windows.Forms.Label
    Friend WithEvents lblEvtFC As System.Windows.Forms.Label
    Friend WithEvents clstEvtFC As System.Windows.Forms.CheckedListBox
    Friend WithEvents lblSearchTol As System.Windows.Forms.Label
    Friend WithEvents txtSearchTol As System.Windows.Forms.TextBox
    Friend WithEvents cmdSync As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents txtReport As System.Windows.Forms.TextBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblWorkspace = New System.Windows.Forms.Label
        Me.lblEvtFC = New System.Windows.Forms.Label
        Me.clstEvtFC = New System.Windows.Forms.CheckedListBox
        Me.lblSearchTol = New System.Windows.Forms.Label
        Me.txtSearchTol = New System.Windows.Forms.TextBox
        Me.cmdSync = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.txtReport = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'lblWorkspace
        '
        Me.lblWorkspace.Location = New System.Drawing.Point(8, 8)
        Me.lblWorkspace.Name = "lblWorkspace"
        Me.lblWorkspace.Size = New System.Drawing.Size(456, 16)
        Me.lblWorkspace.TabIndex = 0
        '
        'lblEvtFC
        '
        Me.lblEvtFC.Location = New System.Drawing.Point(8, 28)
        Me.lblEvtFC.Name = "lblEvtFC"
        Me.lblEvtFC.Size = New System.Drawing.Size(456, 16)
        Me.lblEvtFC.TabIndex = 1
        Me.lblEvtFC.Text = "Event featureclasses to synchronize:"
        '
        'clstEvtFC
        '
        Me.clstEvtFC.CheckOnClick = True
        Me.clstEvtFC.Location = New System.Drawing.Point(8, 48)
        Me.clstEvtFC.Name = "clstEvtFC"
        Me.clstEvtFC.Size = New System.Drawing.Size(456, 94)
        Me.clstEvtFC.TabIndex = 2
        '
        'lblSearchTol
        '
        Me.lblSearchTol.Location = New System.Drawing.Point(8, 154)
        Me.lblSearchTol.Name = "lblSearchTol"
        Me.lblSearchTol.Size = New System.Drawing.Size(240, 16)
        Me.lblSearchTol.TabIndex = 3
        Me.lblSearchTol.Text = "Search tolerance (map units):"
        '
        'txtSearchTol
        '
        Me.txtSearchTol.Location = New System.Drawing.Point(256, 151)
        Me.txtSearchTol.Name = "txtSearchTol"
        Me.txtSearchTol.Size = New System.Drawing.Size(96, 20)
        Me.txtSearchTol.TabIndex = 4
        '
        'cmdSync
        '
        Me.cmdSync.Location = New System.Drawing.Point(288, 180)
        Me.cmdSync.Name = "cmdSync"
        Me.cmdSync.Size = New System.Drawing.Size(88, 23)
        Me.cmdSync.TabIndex = 5
        Me.cmdSync.Text = "Synchronize"
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(384, 180)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(80, 23)
        Me.cmdClose.TabIndex = 6
        Me.cmdClose.Text = "Close"
        '
        'txtReport
        '
        Me.txtReport.Location = New System.Drawing.Point(8, 212)
        Me.txtReport.Multiline = True
        Me.txtReport.Name = "txtReport"
        Me.txtReport.ReadOnly = True
        Me.txtReport.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtReport.Size = New System.Drawing.Size(456, 160)
        Me.txtReport.TabIndex = 7
        Me.txtReport.WordWrap = False
        '
        'frmSyncDatabase
        '
        Me.ClientSize = New System.Drawing.Size(472, 380)
        Me.Controls.Add(Me.lblWorkspace)
        Me.Controls.Add(Me.lblEvtFC)
        Me.Controls.Add(Me.clstEvtFC)
        Me.Controls.Add(Me.lblSearchTol)
        Me.Controls.Add(Me.txtSearchTol)
        Me.Controls.Add(Me.cmdSync)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.txtReport)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSyncDatabase"
        Me.Text = "Batch Synchronize Events"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
