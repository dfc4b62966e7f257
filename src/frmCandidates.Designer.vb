<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCandidates
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents fraCandidates As System.Windows.Forms.GroupBox
    Friend WithEvents lstCandidates As System.Windows.Forms.ListBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdFlashFeat As System.Windows.Forms.Button
    Friend WithEvents lblCandidates As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.fraCandidates = New System.Windows.Forms.GroupBox
        Me.lblCandidates = New System.Windows.Forms.Label
        Me.lstCandidates = New System.Windows.Forms.ListBox
        Me.cmdFlashFeat = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdZoomTo = New System.Windows.Forms.Button
        Me.fraCandidates.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraCandidates
        '
        Me.fraCandidates.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.fraCandidates.Controls.Add(Me.lblCandidates)
        Me.fraCandidates.Controls.Add(Me.lstCandidates)
        Me.fraCandidates.Location = New System.Drawing.Point(0, 0)
        Me.fraCandidates.Name = "fraCandidates"
        Me.fraCandidates.Size = New System.Drawing.Size(356, 232)
        Me.fraCandidates.TabIndex = 1
        Me.fraCandidates.TabStop = False
        Me.fraCandidates.Text = "Select a Candidate: "
        '
        'lblCandidates
        '
        Me.lblCandidates.Location = New System.Drawing.Point(16, 20)
        Me.lblCandidates.Name = "lblCandidates"
        Me.lblCandidates.Size = New System.Drawing.Size(300, 40)
        Me.lblCandidates.TabIndex = 5
        Me.lblCandidates.Text = "More than one feature was within the search tolerance. Please select which geomet" & _
            "ry you would like the input point to snap to."
        '
        'lstCandidates
        '
        Me.lstCandidates.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lstCandidates.HorizontalScrollbar = True
        Me.lstCandidates.ItemHeight = 14
        Me.lstCandidates.Location = New System.Drawing.Point(0, 64)
        Me.lstCandidates.Name = "lstCandidates"
        Me.lstCandidates.Size = New System.Drawing.Size(356, 158)
        Me.lstCandidates.TabIndex = 1
        '
        'cmdFlashFeat
        '
        Me.cmdFlashFeat.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdFlashFeat.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdFlashFeat.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdFlashFeat.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.cmdFlashFeat.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdFlashFeat.Location = New System.Drawing.Point(256, 248)
        Me.cmdFlashFeat.Name = "cmdFlashFeat"
        Me.cmdFlashFeat.Size = New System.Drawing.Size(90, 27)
        Me.cmdFlashFeat.TabIndex = 4
        Me.cmdFlashFeat.Text = "Flash Feature"
        Me.cmdFlashFeat.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.cmdCancel.Location = New System.Drawing.Point(71, 248)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(53, 27)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdOK.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.cmdOK.Location = New System.Drawing.Point(12, 248)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(53, 27)
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'cmdZoomTo
        '
        Me.cmdZoomTo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdZoomTo.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdZoomTo.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdZoomTo.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.cmdZoomTo.Location = New System.Drawing.Point(143, 248)
        Me.cmdZoomTo.Name = "cmdZoomTo"
        Me.cmdZoomTo.Size = New System.Drawing.Size(107, 27)
        Me.cmdZoomTo.TabIndex = 5
        Me.cmdZoomTo.Text = "Zoom to Feature"
        Me.cmdZoomTo.UseVisualStyleBackColor = False
        '
        'frmCandidates
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(356, 287)
        Me.Controls.Add(Me.cmdZoomTo)
        Me.Controls.Add(Me.fraCandidates)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdFlashFeat)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(364, 321)
        Me.Name = "frmCandidates"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Candidate Locations"
        Me.fraCandidates.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdZoomTo As System.Windows.Forms.Button
End Class
