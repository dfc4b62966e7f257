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
        Me.grpNew = New System.Windows.Forms.GroupBox
        Me.lblEvtName = New System.Windows.Forms.Label
        Me.txtEvtName = New System.Windows.Forms.TextBox
        Me.lblEvtType = New System.Windows.Forms.Label
        Me.cboEvtType = New System.Windows.Forms.ComboBox
        Me.chkMultiRoute = New System.Windows.Forms.CheckBox
        Me.chkContinuous = New System.Windows.Forms.CheckBox
        Me.cmdCreate = New System.Windows.Forms.Button
        Me.cmdCancelNew = New System.Windows.Forms.Button
        Me.mnuMain.SuspendLayout()
        Me.grpNew.SuspendLayout()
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
        Me.tvEFC.HideSelection = False
        Me.tvEFC.Location = New System.Drawing.Point(0, 24)
        Me.tvEFC.Name = "tvEFC"
        Me.tvEFC.Size = New System.Drawing.Size(344, 262)
        Me.tvEFC.TabIndex = 1
        '
        'grpNew
        '
        Me.grpNew.Controls.Add(Me.lblEvtName)
        Me.grpNew.Controls.Add(Me.txtEvtName)
        Me.grpNew.Controls.Add(Me.lblEvtType)
        Me.grpNew.Controls.Add(Me.cboEvtType)
        Me.grpNew.Controls.Add(Me.chkMultiRoute)
        Me.grpNew.Controls.Add(Me.chkContinuous)
        Me.grpNew.Controls.Add(Me.cmdCreate)
        Me.grpNew.Controls.Add(Me.cmdCancelNew)
        Me.grpNew.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.grpNew.Location = New System.Drawing.Point(0, 286)
        Me.grpNew.Name = "grpNew"
        Me.grpNew.Size = New System.Drawing.Size(344, 136)
        Me.grpNew.TabIndex = 2
        Me.grpNew.TabStop = False
        Me.grpNew.Text = "New Event Feature Class"
        Me.grpNew.Visible = False
        '
        'lblEvtName
        '
        Me.lblEvtName.Location = New System.Drawing.Point(8, 22)
        Me.lblEvtName.Name = "lblEvtName"
        Me.lblEvtName.Size = New System.Drawing.Size(80, 16)
        Me.lblEvtName.Text = "Name:"
        '
        'txtEvtName
        '
        Me.txtEvtName.Location = New System.Drawing.Point(92, 19)
        Me.txtEvtName.MaxLength = 50
        Me.txtEvtName.Name = "txtEvtName"
        Me.txtEvtName.Size = New System.Drawing.Size(240, 20)
        Me.txtEvtName.TabIndex = 0
        '
        'lblEvtType
        '
        Me.lblEvtType.Location = New System.Drawing.Point(8, 49)
        Me.lblEvtType.Name = "lblEvtType"
        Me.lblEvtType.Size = New System.Drawing.Size(80, 16)
        Me.lblEvtType.Text = "Event type:"
        '
        'cboEvtType
        '
        Me.cboEvtType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboEvtType.Items.AddRange(New Object() {"POINT", "LINE", "AREA", "POINTSONPOINTS"})
        Me.cboEvtType.Location = New System.Drawing.Point(92, 46)
        Me.cboEvtType.Name = "cboEvtType"
        Me.cboEvtType.Size = New System.Drawing.Size(140, 22)
        Me.cboEvtType.TabIndex = 1
        '
        'chkMultiRoute
        '
        Me.chkMultiRoute.Location = New System.Drawing.Point(92, 74)
        Me.chkMultiRoute.Name = "chkMultiRoute"
        Me.chkMultiRoute.Size = New System.Drawing.Size(100, 20)
        Me.chkMultiRoute.TabIndex = 2
        Me.chkMultiRoute.Text = "Multi-route"
        '
        'chkContinuous
        '
        Me.chkContinuous.Location = New System.Drawing.Point(200, 74)
        Me.chkContinuous.Name = "chkContinuous"
        Me.chkContinuous.Size = New System.Drawing.Size(100, 20)
        Me.chkContinuous.TabIndex = 3
        Me.chkContinuous.Text = "Continuous"
        '
        'cmdCreate
        '
        Me.cmdCreate.Location = New System.Drawing.Point(92, 100)
        Me.cmdCreate.Name = "cmdCreate"
        Me.cmdCreate.Size = New System.Drawing.Size(64, 28)
        Me.cmdCreate.TabIndex = 4
        Me.cmdCreate.Text = "Create"
        Me.cmdCreate.UseVisualStyleBackColor = True
        '
        'cmdCancelNew
        '
        Me.cmdCancelNew.Location = New System.Drawing.Point(164, 100)
        Me.cmdCancelNew.Name = "cmdCancelNew"
        Me.cmdCancelNew.Size = New System.Drawing.Size(64, 28)
        Me.cmdCancelNew.TabIndex = 5
        Me.cmdCancelNew.Text = "Cancel"
        Me.cmdCancelNew.UseVisualStyleBackColor = True
        '
        'frmEventTableManager
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(344, 422)
        Me.Controls.Add(Me.tvEFC)
        Me.Controls.Add(Me.grpNew)
        Me.Controls.Add(Me.mnuMain)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MainMenuStrip = Me.mnuMain
        Me.Name = "frmEventTableManager"
        Me.Text = "HEM Event Table Manager"
        Me.mnuMain.ResumeLayout(False)
        Me.mnuMain.PerformLayout()
        Me.grpNew.ResumeLayout(False)
        Me.grpNew.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents mnuMain As System.Windows.Forms.MenuStrip
    Friend WithEvents menuAddNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuDeleteMain As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tvEFC As System.Windows.Forms.TreeView
    Friend WithEvents grpNew As System.Windows.Forms.GroupBox
    Friend WithEvents lblEvtName As System.Windows.Forms.Label
    Friend WithEvents txtEvtName As System.Windows.Forms.TextBox
    Friend WithEvents lblEvtType As System.Windows.Forms.Label
    Friend WithEvents cboEvtType As System.Windows.Forms.ComboBox
    Friend WithEvents chkMultiRoute As System.Windows.Forms.CheckBox
    Friend WithEvents chkContinuous As System.Windows.Forms.CheckBox
    Friend WithEvents cmdCreate As System.Windows.Forms.Button
    Friend WithEvents cmdCancelNew As System.Windows.Forms.Button
End Class
