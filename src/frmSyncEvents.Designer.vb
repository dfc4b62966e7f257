<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSyncEvents
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents grdEvents As System.Windows.Forms.DataGrid
    Friend WithEvents cmdZoomTo As System.Windows.Forms.Button
    Friend WithEvents cmdAutoMatch As System.Windows.Forms.Button
    Friend WithEvents cmdEditPoints As System.Windows.Forms.Button
    Friend WithEvents cmdPreviewTrace As System.Windows.Forms.Button
    Friend WithEvents cmdAcceptMatch As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.cmdZoomTo = New System.Windows.Forms.Button
        Me.cmdAutoMatch = New System.Windows.Forms.Button
        Me.cmdEditPoints = New System.Windows.Forms.Button
        Me.cmdPreviewTrace = New System.Windows.Forms.Button
        Me.cmdAcceptMatch = New System.Windows.Forms.Button
        Me.grdEvents = New System.Windows.Forms.DataGrid
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.tipSyncForm = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.grdEvents, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdZoomTo
        '
        Me.cmdZoomTo.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdZoomTo.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdZoomTo.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.cmdZoomTo.Location = New System.Drawing.Point(8, 16)
        Me.cmdZoomTo.Name = "cmdZoomTo"
        Me.cmdZoomTo.Size = New System.Drawing.Size(104, 23)
        Me.cmdZoomTo.TabIndex = 1
        Me.cmdZoomTo.Text = "Zoom to Record"
        Me.cmdZoomTo.UseVisualStyleBackColor = False
        '
        'cmdAutoMatch
        '
        Me.cmdAutoMatch.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdAutoMatch.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAutoMatch.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.cmdAutoMatch.Location = New System.Drawing.Point(8, 48)
        Me.cmdAutoMatch.Name = "cmdAutoMatch"
        Me.cmdAutoMatch.Size = New System.Drawing.Size(104, 23)
        Me.cmdAutoMatch.TabIndex = 2
        Me.cmdAutoMatch.Text = "Auto-Match"
        Me.cmdAutoMatch.UseVisualStyleBackColor = False
        '
        'cmdEditPoints
        '
        Me.cmdEditPoints.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdEditPoints.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEditPoints.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.cmdEditPoints.Location = New System.Drawing.Point(8, 80)
        Me.cmdEditPoints.Name = "cmdEditPoints"
        Me.cmdEditPoints.Size = New System.Drawing.Size(104, 23)
        Me.cmdEditPoints.TabIndex = 3
        Me.cmdEditPoints.Text = "Edit Points"
        Me.cmdEditPoints.UseVisualStyleBackColor = False
        '
        'cmdPreviewTrace
        '
        Me.cmdPreviewTrace.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdPreviewTrace.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPreviewTrace.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.cmdPreviewTrace.Location = New System.Drawing.Point(8, 112)
        Me.cmdPreviewTrace.Name = "cmdPreviewTrace"
        Me.cmdPreviewTrace.Size = New System.Drawing.Size(104, 23)
        Me.cmdPreviewTrace.TabIndex = 4
        Me.cmdPreviewTrace.Text = "Preview Trace"
        Me.cmdPreviewTrace.UseVisualStyleBackColor = False
        '
        'cmdAcceptMatch
        '
        Me.cmdAcceptMatch.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdAcceptMatch.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAcceptMatch.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.cmdAcceptMatch.Location = New System.Drawing.Point(8, 144)
        Me.cmdAcceptMatch.Name = "cmdAcceptMatch"
        Me.cmdAcceptMatch.Size = New System.Drawing.Size(104, 23)
        Me.cmdAcceptMatch.TabIndex = 7
        Me.cmdAcceptMatch.Text = "Accept Match"
        Me.cmdAcceptMatch.UseVisualStyleBackColor = False
        '
        'grdEvents
        '
        Me.grdEvents.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.grdEvents.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.grdEvents.DataMember = ""
        Me.grdEvents.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grdEvents.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.grdEvents.Location = New System.Drawing.Point(120, 0)
        Me.grdEvents.Name = "grdEvents"
        Me.grdEvents.PreferredColumnWidth = 100
        Me.grdEvents.Size = New System.Drawing.Size(744, 221)
        Me.grdEvents.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmdZoomTo)
        Me.GroupBox1.Controls.Add(Me.cmdAcceptMatch)
        Me.GroupBox1.Controls.Add(Me.cmdAutoMatch)
        Me.GroupBox1.Controls.Add(Me.cmdEditPoints)
        Me.GroupBox1.Controls.Add(Me.cmdPreviewTrace)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Left
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(120, 221)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        '
        'frmSyncEvents
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(864, 221)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.grdEvents)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "frmSyncEvents"
        Me.Text = "Synchronize Events"
        CType(Me.grdEvents, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tipSyncForm As System.Windows.Forms.ToolTip
End Class
