Option Strict Off
Option Explicit On
Partial Class frmLinkFields
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Friend WithEvents fraLinkFields As System.Windows.Forms.GroupBox
	Friend WithEvents lblFromField As System.Windows.Forms.Label
	Friend WithEvents lblToField As System.Windows.Forms.Label
	Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmbFromField As System.Windows.Forms.ComboBox
    Friend WithEvents cmbToField As System.Windows.Forms.ComboBox
	Friend WithEvents cmdCancel As System.Windows.Forms.Button
	Friend WithEvents cmdStopImport As System.Windows.Forms.Button
    Friend WithEvents tipLinkForm As System.Windows.Forms.ToolTip
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.fraLinkFields = New System.Windows.Forms.GroupBox
        Me.cmbToField = New System.Windows.Forms.ComboBox
        Me.cmbFromField = New System.Windows.Forms.ComboBox
        Me.lblToField = New System.Windows.Forms.Label
        Me.lblFromField = New System.Windows.Forms.Label
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdStopImport = New System.Windows.Forms.Button
        Me.tipLinkForm = New System.Windows.Forms.ToolTip(Me.components)
        Me.fraLinkFields.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraLinkFields
        '
        Me.fraLinkFields.Controls.Add(Me.cmbToField)
        Me.fraLinkFields.Controls.Add(Me.cmbFromField)
        Me.fraLinkFields.Controls.Add(Me.lblToField)
        Me.fraLinkFields.Controls.Add(Me.lblFromField)
        Me.fraLinkFields.Location = New System.Drawing.Point(8, 8)
        Me.fraLinkFields.Name = "fraLinkFields"
        Me.fraLinkFields.Size = New System.Drawing.Size(268, 152)
        Me.fraLinkFields.TabIndex = 0
        Me.fraLinkFields.TabStop = False
        Me.fraLinkFields.Text = "Transfer IDs to Event Featureclass"
        '
        'cmbToField
        '
        Me.cmbToField.Location = New System.Drawing.Point(16, 108)
        Me.cmbToField.Name = "cmbToField"
        Me.cmbToField.Size = New System.Drawing.Size(232, 22)
        Me.cmbToField.TabIndex = 3
        '
        'cmbFromField
        '
        Me.cmbFromField.Location = New System.Drawing.Point(16, 48)
        Me.cmbFromField.Name = "cmbFromField"
        Me.cmbFromField.Size = New System.Drawing.Size(232, 22)
        Me.cmbFromField.TabIndex = 2
        '
        'lblToField
        '
        Me.lblToField.Location = New System.Drawing.Point(16, 92)
        Me.lblToField.Name = "lblToField"
        Me.lblToField.Size = New System.Drawing.Size(172, 20)
        Me.lblToField.TabIndex = 1
        Me.lblToField.Text = "Select Field to Calculate IDs Into:"
        '
        'lblFromField
        '
        Me.lblFromField.Location = New System.Drawing.Point(16, 32)
        Me.lblFromField.Name = "lblFromField"
        Me.lblFromField.Size = New System.Drawing.Size(188, 16)
        Me.lblFromField.TabIndex = 0
        Me.lblFromField.Text = "Select Field to Calculate IDs From:"
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdOK.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.cmdOK.Location = New System.Drawing.Point(8, 172)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(68, 24)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "Add ID's"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.cmdCancel.Location = New System.Drawing.Point(84, 172)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(96, 24)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Don't Add IDs"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdStopImport
        '
        Me.cmdStopImport.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdStopImport.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdStopImport.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.cmdStopImport.Location = New System.Drawing.Point(188, 172)
        Me.cmdStopImport.Name = "cmdStopImport"
        Me.cmdStopImport.Size = New System.Drawing.Size(88, 24)
        Me.cmdStopImport.TabIndex = 3
        Me.cmdStopImport.Text = "Stop Import"
        Me.cmdStopImport.UseVisualStyleBackColor = False
        '
        'frmLinkFields
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(284, 205)
        Me.Controls.Add(Me.cmdStopImport)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.fraLinkFields)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLinkFields"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Transfer IDs: Select Link Fields"
        Me.TopMost = True
        Me.fraLinkFields.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
