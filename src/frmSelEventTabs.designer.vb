Partial Class frmSelEventTabs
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
    Friend WithEvents clstEvtFC As System.Windows.Forms.CheckedListBox
    Friend WithEvents cmdSelectAll As System.Windows.Forms.Button
    Friend WithEvents cmdClearAll As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdDone As System.Windows.Forms.Button
    Friend WithEvents lblPrompt As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents tTip As System.Windows.Forms.ToolTip

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelEventTabs))
        Me.clstEvtFC = New System.Windows.Forms.CheckedListBox
        Me.cmdSelectAll = New System.Windows.Forms.Button
        Me.cmdClearAll = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdDone = New System.Windows.Forms.Button
        Me.lblPrompt = New System.Windows.Forms.Label
        Me.tTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'clstEvtFC
        '
        Me.clstEvtFC.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.clstEvtFC.CheckOnClick = True
        Me.clstEvtFC.HorizontalScrollbar = True
        Me.clstEvtFC.IntegralHeight = False
        Me.clstEvtFC.Location = New System.Drawing.Point(8, 32)
        Me.clstEvtFC.Name = "clstEvtFC"
        Me.clstEvtFC.Size = New System.Drawing.Size(218, 151)
        Me.clstEvtFC.TabIndex = 57
        '
        'cmdSelectAll
        '
        Me.cmdSelectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSelectAll.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSelectAll.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSelectAll.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.cmdSelectAll.Image = CType(resources.GetObject("cmdSelectAll.Image"), System.Drawing.Image)
        Me.cmdSelectAll.Location = New System.Drawing.Point(279, 32)
        Me.cmdSelectAll.Name = "cmdSelectAll"
        Me.cmdSelectAll.Size = New System.Drawing.Size(25, 25)
        Me.cmdSelectAll.TabIndex = 75
        Me.tTip.SetToolTip(Me.cmdSelectAll, "Select All")
        Me.cmdSelectAll.UseVisualStyleBackColor = False
        '
        'cmdClearAll
        '
        Me.cmdClearAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClearAll.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClearAll.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClearAll.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.cmdClearAll.Image = CType(resources.GetObject("cmdClearAll.Image"), System.Drawing.Image)
        Me.cmdClearAll.Location = New System.Drawing.Point(231, 32)
        Me.cmdClearAll.Name = "cmdClearAll"
        Me.cmdClearAll.Size = New System.Drawing.Size(25, 25)
        Me.cmdClearAll.TabIndex = 74
        Me.tTip.SetToolTip(Me.cmdClearAll, "Clear All")
        Me.cmdClearAll.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.cmdCancel.Location = New System.Drawing.Point(231, 96)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(72, 27)
        Me.cmdCancel.TabIndex = 72
        Me.cmdCancel.Text = "Cancel"
        Me.tTip.SetToolTip(Me.cmdCancel, "Cancel")
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdDone
        '
        Me.cmdDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDone.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdDone.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDone.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.cmdDone.Location = New System.Drawing.Point(231, 64)
        Me.cmdDone.Name = "cmdDone"
        Me.cmdDone.Size = New System.Drawing.Size(72, 27)
        Me.cmdDone.TabIndex = 73
        Me.cmdDone.Text = "Return"
        Me.tTip.SetToolTip(Me.cmdDone, "Select Event Featureclasses")
        Me.cmdDone.UseVisualStyleBackColor = False
        '
        'lblPrompt
        '
        Me.lblPrompt.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPrompt.Location = New System.Drawing.Point(8, 8)
        Me.lblPrompt.Name = "lblPrompt"
        Me.lblPrompt.Size = New System.Drawing.Size(288, 16)
        Me.lblPrompt.TabIndex = 76
        Me.lblPrompt.Text = "Label1"
        '
        'frmSelEventTabs
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(319, 195)
        Me.Controls.Add(Me.lblPrompt)
        Me.Controls.Add(Me.cmdSelectAll)
        Me.Controls.Add(Me.cmdClearAll)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdDone)
        Me.Controls.Add(Me.clstEvtFC)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "frmSelEventTabs"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select"
        Me.ResumeLayout(False)

    End Sub
End Class
