<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmQAQC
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

    Friend WithEvents dgvReview As System.Windows.Forms.DataGridView
    Friend WithEvents colOID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colFeatureClass As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPermID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colReach As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cmdZoomTo As System.Windows.Forms.Button
    Friend WithEvents cmdApprove As System.Windows.Forms.Button
    Friend WithEvents cmdSendBack As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents lblApproved As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.dgvReview = New System.Windows.Forms.DataGridView
        Me.colOID = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colFeatureClass = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colPermID = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colReach = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.cmdZoomTo = New System.Windows.Forms.Button
        Me.cmdApprove = New System.Windows.Forms.Button
        Me.cmdSendBack = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.lblApproved = New System.Windows.Forms.Label
        CType(Me.dgvReview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvReview
        '
        Me.dgvReview.AllowUserToAddRows = False
        Me.dgvReview.AllowUserToDeleteRows = False
        Me.dgvReview.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvReview.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colOID, Me.colFeatureClass, Me.colPermID, Me.colReach})
        Me.dgvReview.Location = New System.Drawing.Point(120, 8)
        Me.dgvReview.MultiSelect = False
        Me.dgvReview.Name = "dgvReview"
        Me.dgvReview.ReadOnly = True
        Me.dgvReview.RowHeadersWidth = 10
        Me.dgvReview.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvReview.Size = New System.Drawing.Size(520, 200)
        Me.dgvReview.TabIndex = 0
        '
        'colOID
        '
        Me.colOID.HeaderText = "OID"
        Me.colOID.Name = "colOID"
        Me.colOID.ReadOnly = True
        '
        'colFeatureClass
        '
        Me.colFeatureClass.HeaderText = "FeatureClass"
        Me.colFeatureClass.Name = "colFeatureClass"
        Me.colFeatureClass.ReadOnly = True
        '
        'colPermID
        '
        Me.colPermID.HeaderText = "Permanent_Identifier"
        Me.colPermID.Name = "colPermID"
        Me.colPermID.ReadOnly = True
        '
        'colReach
        '
        Me.colReach.HeaderText = "ReachCode"
        Me.colReach.Name = "colReach"
        Me.colReach.ReadOnly = True
        '
        'cmdZoomTo
        '
        Me.cmdZoomTo.Location = New System.Drawing.Point(8, 8)
        Me.cmdZoomTo.Name = "cmdZoomTo"
        Me.cmdZoomTo.Size = New System.Drawing.Size(104, 23)
        Me.cmdZoomTo.TabIndex = 1
        Me.cmdZoomTo.Text = "Zoom to Record"
        '
        'cmdApprove
        '
        Me.cmdApprove.Location = New System.Drawing.Point(8, 40)
        Me.cmdApprove.Name = "cmdApprove"
        Me.cmdApprove.Size = New System.Drawing.Size(104, 23)
        Me.cmdApprove.TabIndex = 2
        Me.cmdApprove.Text = "Approve"
        '
        'cmdSendBack
        '
        Me.cmdSendBack.Location = New System.Drawing.Point(8, 72)
        Me.cmdSendBack.Name = "cmdSendBack"
        Me.cmdSendBack.Size = New System.Drawing.Size(104, 23)
        Me.cmdSendBack.TabIndex = 3
        Me.cmdSendBack.Text = "Send Back to Edit"
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(8, 185)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(104, 23)
        Me.cmdClose.TabIndex = 4
        Me.cmdClose.Text = "Close"
        '
        'lblApproved
        '
        Me.lblApproved.Location = New System.Drawing.Point(120, 212)
        Me.lblApproved.Name = "lblApproved"
        Me.lblApproved.Size = New System.Drawing.Size(520, 16)
        Me.lblApproved.TabIndex = 5
        '
        'frmQAQC
        '
        Me.ClientSize = New System.Drawing.Size(648, 234)
        Me.Controls.Add(Me.dgvReview)
        Me.Controls.Add(Me.cmdZoomTo)
        Me.Controls.Add(Me.cmdApprove)
        Me.Controls.Add(Me.cmdSendBack)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.lblApproved)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmQAQC"
        Me.Text = "Batch Synchronize QA/QC"
        CType(Me.dgvReview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
