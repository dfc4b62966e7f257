<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGetSrcFeatIDTab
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
        Me.tabSource = New System.Windows.Forms.TabControl
        Me.tabText = New System.Windows.Forms.TabPage
        Me.lblTextFile = New System.Windows.Forms.Label
        Me.txtTextFile = New System.Windows.Forms.TextBox
        Me.cmdBrowseText = New System.Windows.Forms.Button
        Me.tabDBF = New System.Windows.Forms.TabPage
        Me.lblDBFFile = New System.Windows.Forms.Label
        Me.txtDBFFile = New System.Windows.Forms.TextBox
        Me.cmdBrowseDBF = New System.Windows.Forms.Button
        Me.lblDBFField = New System.Windows.Forms.Label
        Me.cboDBFField = New System.Windows.Forms.ComboBox
        Me.tabLayer = New System.Windows.Forms.TabPage
        Me.lblLayer = New System.Windows.Forms.Label
        Me.cboLayer = New System.Windows.Forms.ComboBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'tabSource
        '
        Me.tabSource.Location = New System.Drawing.Point(8, 8)
        Me.tabSource.Size = New System.Drawing.Size(368, 124)
        Me.tabSource.TabIndex = 0
        Me.tabSource.Name = "tabSource"
        '
        'tabText
        '
        Me.tabText.Text = "Text File"
        Me.tabText.TabIndex = 0
        Me.tabText.Name = "tabText"
        Me.tabSource.Controls.Add(Me.tabText)
        '
        'lblTextFile
        '
        Me.lblTextFile.Location = New System.Drawing.Point(8, 12)
        Me.lblTextFile.Size = New System.Drawing.Size(340, 16)
        Me.lblTextFile.Text = "Text file with one Source_FeatureID per line:"
        Me.lblTextFile.Name = "lblTextFile"
        Me.tabText.Controls.Add(Me.lblTextFile)
        '
        'txtTextFile
        '
        Me.txtTextFile.Location = New System.Drawing.Point(8, 32)
        Me.txtTextFile.Size = New System.Drawing.Size(260, 20)
        Me.txtTextFile.TabIndex = 0
        Me.txtTextFile.Name = "txtTextFile"
        Me.tabText.Controls.Add(Me.txtTextFile)
        '
        'cmdBrowseText
        '
        Me.cmdBrowseText.Location = New System.Drawing.Point(274, 30)
        Me.cmdBrowseText.Size = New System.Drawing.Size(76, 24)
        Me.cmdBrowseText.TabIndex = 1
        Me.cmdBrowseText.Text = "Browse..."
        Me.cmdBrowseText.Name = "cmdBrowseText"
        Me.tabText.Controls.Add(Me.cmdBrowseText)
        '
        'tabDBF
        '
        Me.tabDBF.Text = "DBF Table"
        Me.tabDBF.TabIndex = 1
        Me.tabDBF.Name = "tabDBF"
        Me.tabSource.Controls.Add(Me.tabDBF)
        '
        'lblDBFFile
        '
        Me.lblDBFFile.Location = New System.Drawing.Point(8, 12)
        Me.lblDBFFile.Size = New System.Drawing.Size(340, 16)
        Me.lblDBFFile.Text = "dBASE table:"
        Me.lblDBFFile.Name = "lblDBFFile"
        Me.tabDBF.Controls.Add(Me.lblDBFFile)
        '
        'txtDBFFile
        '
        Me.txtDBFFile.Location = New System.Drawing.Point(8, 32)
        Me.txtDBFFile.Size = New System.Drawing.Size(260, 20)
        Me.txtDBFFile.TabIndex = 0
        Me.txtDBFFile.Name = "txtDBFFile"
        Me.tabDBF.Controls.Add(Me.txtDBFFile)
        '
        'cmdBrowseDBF
        '
        Me.cmdBrowseDBF.Location = New System.Drawing.Point(274, 30)
        Me.cmdBrowseDBF.Size = New System.Drawing.Size(76, 24)
        Me.cmdBrowseDBF.TabIndex = 1
        Me.cmdBrowseDBF.Text = "Browse..."
        Me.cmdBrowseDBF.Name = "cmdBrowseDBF"
        Me.tabDBF.Controls.Add(Me.cmdBrowseDBF)
        '
        'lblDBFField
        '
        Me.lblDBFField.Location = New System.Drawing.Point(8, 62)
        Me.lblDBFField.Size = New System.Drawing.Size(340, 16)
        Me.lblDBFField.Text = "Field holding the Source_FeatureIDs:"
        Me.lblDBFField.Name = "lblDBFField"
        Me.tabDBF.Controls.Add(Me.lblDBFField)
        '
        'cboDBFField
        '
        Me.cboDBFField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDBFField.Location = New System.Drawing.Point(8, 80)
        Me.cboDBFField.Size = New System.Drawing.Size(260, 22)
        Me.cboDBFField.TabIndex = 2
        Me.cboDBFField.Name = "cboDBFField"
        Me.tabDBF.Controls.Add(Me.cboDBFField)
        '
        'tabLayer
        '
        Me.tabLayer.Text = "Layer"
        Me.tabLayer.TabIndex = 2
        Me.tabLayer.Name = "tabLayer"
        Me.tabSource.Controls.Add(Me.tabLayer)
        '
        'lblLayer
        '
        Me.lblLayer.Location = New System.Drawing.Point(8, 12)
        Me.lblLayer.Size = New System.Drawing.Size(340, 16)
        Me.lblLayer.Text = "Source layer (IDs are typed for each event):"
        Me.lblLayer.Name = "lblLayer"
        Me.tabLayer.Controls.Add(Me.lblLayer)
        '
        'cboLayer
        '
        Me.cboLayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLayer.Location = New System.Drawing.Point(8, 32)
        Me.cboLayer.Size = New System.Drawing.Size(260, 22)
        Me.cboLayer.TabIndex = 0
        Me.cboLayer.Name = "cboLayer"
        Me.tabLayer.Controls.Add(Me.cboLayer)
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(214, 140)
        Me.cmdOK.Size = New System.Drawing.Size(76, 24)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "OK"
        Me.cmdOK.Name = "cmdOK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(300, 140)
        Me.cmdCancel.Size = New System.Drawing.Size(76, 24)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.Name = "cmdCancel"
        '
        'frmGetSrcFeatIDTab
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(384, 172)
        Me.Controls.Add(Me.tabSource)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.AcceptButton = Me.cmdOK
        Me.CancelButton = Me.cmdCancel
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmGetSrcFeatIDTab"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "HEM: Source_FeatureID Source"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tabSource As System.Windows.Forms.TabControl
    Friend WithEvents tabText As System.Windows.Forms.TabPage
    Friend WithEvents lblTextFile As System.Windows.Forms.Label
    Friend WithEvents txtTextFile As System.Windows.Forms.TextBox
    Friend WithEvents cmdBrowseText As System.Windows.Forms.Button
    Friend WithEvents tabDBF As System.Windows.Forms.TabPage
    Friend WithEvents lblDBFFile As System.Windows.Forms.Label
    Friend WithEvents txtDBFFile As System.Windows.Forms.TextBox
    Friend WithEvents cmdBrowseDBF As System.Windows.Forms.Button
    Friend WithEvents lblDBFField As System.Windows.Forms.Label
    Friend WithEvents cboDBFField As System.Windows.Forms.ComboBox
    Friend WithEvents tabLayer As System.Windows.Forms.TabPage
    Friend WithEvents lblLayer As System.Windows.Forms.Label
    Friend WithEvents cboLayer As System.Windows.Forms.ComboBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class
