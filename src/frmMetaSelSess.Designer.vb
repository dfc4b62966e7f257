<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMetaSelSess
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
        Me.dgMetaSess = New System.Windows.Forms.DataGridView
        Me.colOID = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colDuuID = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colMeta_ProcessID = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colProcessDescription = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colProcessDate = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colAttributeAccuracyReport = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colLogicalConsistencyReport = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colCompletenessReport = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colHorizPositionalAccuracyReport = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colVertPositionalAccuracyReport = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colMetadataStandardName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colMetadataStandardVersion = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colMetadataDate = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colDataSetCredit = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colContactOrganization = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colAddressType = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colAddress = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colCity = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colStateOrProvince = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colPostalCode = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colContactVoiceTelephone = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colContactInstructions = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colContactEmailAddress = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.cmdSelect = New System.Windows.Forms.Button
        Me.cmdNew = New System.Windows.Forms.Button
        Me.cmdEdit = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        CType(Me.dgMetaSess, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgMetaSess
        '
        Me.dgMetaSess.AllowUserToAddRows = False
        Me.dgMetaSess.AllowUserToDeleteRows = False
        Me.dgMetaSess.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgMetaSess.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgMetaSess.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colOID, Me.colDuuID, Me.colMeta_ProcessID, Me.colProcessDescription, Me.colProcessDate, Me.colAttributeAccuracyReport, Me.colLogicalConsistencyReport, Me.colCompletenessReport, Me.colHorizPositionalAccuracyReport, Me.colVertPositionalAccuracyReport, Me.colMetadataStandardName, Me.colMetadataStandardVersion, Me.colMetadataDate, Me.colDataSetCredit, Me.colContactOrganization, Me.colAddressType, Me.colAddress, Me.colCity, Me.colStateOrProvince, Me.colPostalCode, Me.colContactVoiceTelephone, Me.colContactInstructions, Me.colContactEmailAddress})
        Me.dgMetaSess.Location = New System.Drawing.Point(8, 8)
        Me.dgMetaSess.Name = "dgMetaSess"
        Me.dgMetaSess.ReadOnly = True
        Me.dgMetaSess.RowHeadersWidth = 24
        Me.dgMetaSess.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgMetaSess.Size = New System.Drawing.Size(584, 300)
        Me.dgMetaSess.TabIndex = 0
        '
        'colOID
        '
        Me.colOID.HeaderText = "OID"
        Me.colOID.Name = "colOID"
        Me.colOID.ReadOnly = True
        '
        'colDuuID
        '
        Me.colDuuID.HeaderText = "DuuID"
        Me.colDuuID.Name = "colDuuID"
        Me.colDuuID.ReadOnly = True
        '
        'colMeta_ProcessID
        '
        Me.colMeta_ProcessID.HeaderText = "Meta_ProcessID"
        Me.colMeta_ProcessID.Name = "colMeta_ProcessID"
        Me.colMeta_ProcessID.ReadOnly = True
        '
        'colProcessDescription
        '
        Me.colProcessDescription.HeaderText = "ProcessDescription"
        Me.colProcessDescription.Name = "colProcessDescription"
        Me.colProcessDescription.ReadOnly = True
        '
        'colProcessDate
        '
        Me.colProcessDate.HeaderText = "ProcessDate"
        Me.colProcessDate.Name = "colProcessDate"
        Me.colProcessDate.ReadOnly = True
        '
        'colAttributeAccuracyReport
        '
        Me.colAttributeAccuracyReport.HeaderText = "AttributeAccuracyReport"
        Me.colAttributeAccuracyReport.Name = "colAttributeAccuracyReport"
        Me.colAttributeAccuracyReport.ReadOnly = True
        '
        'colLogicalConsistencyReport
        '
        Me.colLogicalConsistencyReport.HeaderText = "LogicalConsistencyReport"
        Me.colLogicalConsistencyReport.Name = "colLogicalConsistencyReport"
        Me.colLogicalConsistencyReport.ReadOnly = True
        '
        'colCompletenessReport
        '
        Me.colCompletenessReport.HeaderText = "CompletenessReport"
        Me.colCompletenessReport.Name = "colCompletenessReport"
        Me.colCompletenessReport.ReadOnly = True
        '
        'colHorizPositionalAccuracyReport
        '
        Me.colHorizPositionalAccuracyReport.HeaderText = "HorizPositionalAccuracyReport"
        Me.colHorizPositionalAccuracyReport.Name = "colHorizPositionalAccuracyReport"
        Me.colHorizPositionalAccuracyReport.ReadOnly = True
        '
        'colVertPositionalAccuracyReport
        '
        Me.colVertPositionalAccuracyReport.HeaderText = "VertPositionalAccuracyReport"
        Me.colVertPositionalAccuracyReport.Name = "colVertPositionalAccuracyReport"
        Me.colVertPositionalAccuracyReport.ReadOnly = True
        '
        'colMetadataStandardName
        '
        Me.colMetadataStandardName.HeaderText = "MetadataStandardName"
        Me.colMetadataStandardName.Name = "colMetadataStandardName"
        Me.colMetadataStandardName.ReadOnly = True
        '
        'colMetadataStandardVersion
        '
        Me.colMetadataStandardVersion.HeaderText = "MetadataStandardVersion"
        Me.colMetadataStandardVersion.Name = "colMetadataStandardVersion"
        Me.colMetadataStandardVersion.ReadOnly = True
        '
        'colMetadataDate
        '
        Me.colMetadataDate.HeaderText = "MetadataDate"
        Me.colMetadataDate.Name = "colMetadataDate"
        Me.colMetadataDate.ReadOnly = True
        '
        'colDataSetCredit
        '
        Me.colDataSetCredit.HeaderText = "DataSetCredit"
        Me.colDataSetCredit.Name = "colDataSetCredit"
        Me.colDataSetCredit.ReadOnly = True
        '
        'colContactOrganization
        '
        Me.colContactOrganization.HeaderText = "ContactOrganization"
        Me.colContactOrganization.Name = "colContactOrganization"
        Me.colContactOrganization.ReadOnly = True
        '
        'colAddressType
        '
        Me.colAddressType.HeaderText = "AddressType"
        Me.colAddressType.Name = "colAddressType"
        Me.colAddressType.ReadOnly = True
        '
        'colAddress
        '
        Me.colAddress.HeaderText = "Address"
        Me.colAddress.Name = "colAddress"
        Me.colAddress.ReadOnly = True
        '
        'colCity
        '
        Me.colCity.HeaderText = "City"
        Me.colCity.Name = "colCity"
        Me.colCity.ReadOnly = True
        '
        'colStateOrProvince
        '
        Me.colStateOrProvince.HeaderText = "StateOrProvince"
        Me.colStateOrProvince.Name = "colStateOrProvince"
        Me.colStateOrProvince.ReadOnly = True
        '
        'colPostalCode
        '
        Me.colPostalCode.HeaderText = "PostalCode"
        Me.colPostalCode.Name = "colPostalCode"
        Me.colPostalCode.ReadOnly = True
        '
        'colContactVoiceTelephone
        '
        Me.colContactVoiceTelephone.HeaderText = "ContactVoiceTelephone"
        Me.colContactVoiceTelephone.Name = "colContactVoiceTelephone"
        Me.colContactVoiceTelephone.ReadOnly = True
        '
        'colContactInstructions
        '
        Me.colContactInstructions.HeaderText = "ContactInstructions"
        Me.colContactInstructions.Name = "colContactInstructions"
        Me.colContactInstructions.ReadOnly = True
        '
        'colContactEmailAddress
        '
        Me.colContactEmailAddress.HeaderText = "ContactEmailAddress"
        Me.colContactEmailAddress.Name = "colContactEmailAddress"
        Me.colContactEmailAddress.ReadOnly = True
        '
        'cmdSelect
        '
        Me.cmdSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdSelect.Location = New System.Drawing.Point(8, 320)
        Me.cmdSelect.Name = "cmdSelect"
        Me.cmdSelect.Size = New System.Drawing.Size(64, 28)
        Me.cmdSelect.TabIndex = 1
        Me.cmdSelect.Text = "Select"
        Me.cmdSelect.UseVisualStyleBackColor = True
        '
        'cmdNew
        '
        Me.cmdNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdNew.Location = New System.Drawing.Point(80, 320)
        Me.cmdNew.Name = "cmdNew"
        Me.cmdNew.Size = New System.Drawing.Size(64, 28)
        Me.cmdNew.TabIndex = 2
        Me.cmdNew.Text = "New"
        Me.cmdNew.UseVisualStyleBackColor = True
        '
        'cmdEdit
        '
        Me.cmdEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdEdit.Location = New System.Drawing.Point(152, 320)
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.Size = New System.Drawing.Size(64, 28)
        Me.cmdEdit.TabIndex = 3
        Me.cmdEdit.Text = "Edit"
        Me.cmdEdit.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Location = New System.Drawing.Point(528, 320)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(64, 28)
        Me.cmdClose.TabIndex = 4
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'frmMetaSelSess
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(600, 360)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdEdit)
        Me.Controls.Add(Me.cmdNew)
        Me.Controls.Add(Me.cmdSelect)
        Me.Controls.Add(Me.dgMetaSess)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "frmMetaSelSess"
        Me.Text = "Select Metadata Session"
        CType(Me.dgMetaSess, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgMetaSess As System.Windows.Forms.DataGridView
    Friend WithEvents colOID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDuuID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMeta_ProcessID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colProcessDescription As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colProcessDate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAttributeAccuracyReport As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colLogicalConsistencyReport As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCompletenessReport As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colHorizPositionalAccuracyReport As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colVertPositionalAccuracyReport As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMetadataStandardName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMetadataStandardVersion As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMetadataDate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDataSetCredit As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colContactOrganization As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAddressType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAddress As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCity As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colStateOrProvince As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPostalCode As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colContactVoiceTelephone As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colContactInstructions As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colContactEmailAddress As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cmdSelect As System.Windows.Forms.Button
    Friend WithEvents cmdNew As System.Windows.Forms.Button
    Friend WithEvents cmdEdit As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
End Class
