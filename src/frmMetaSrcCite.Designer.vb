<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMetaSrcCite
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
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.lblSrcDatasetID = New System.Windows.Forms.Label
        Me.txtSrcDatasetID = New System.Windows.Forms.TextBox
        Me.lblTitle = New System.Windows.Forms.Label
        Me.txtTitle = New System.Windows.Forms.TextBox
        Me.lblSrcCiteAbbr = New System.Windows.Forms.Label
        Me.txtSrcCiteAbbr = New System.Windows.Forms.TextBox
        Me.lblOriginator = New System.Windows.Forms.Label
        Me.txtOriginator = New System.Windows.Forms.TextBox
        Me.lblPubDate = New System.Windows.Forms.Label
        Me.txtPubDate = New System.Windows.Forms.TextBox
        Me.lblBegDate = New System.Windows.Forms.Label
        Me.txtBegDate = New System.Windows.Forms.TextBox
        Me.lblEndDate = New System.Windows.Forms.Label
        Me.txtEndDate = New System.Windows.Forms.TextBox
        Me.lblSrcContrib = New System.Windows.Forms.Label
        Me.txtSrcContrib = New System.Windows.Forms.TextBox
        Me.lblScaleDenom = New System.Windows.Forms.Label
        Me.txtScaleDenom = New System.Windows.Forms.TextBox
        Me.lblMediaType = New System.Windows.Forms.Label
        Me.txtMediaType = New System.Windows.Forms.TextBox
        Me.lblCalDate = New System.Windows.Forms.Label
        Me.txtCalDate = New System.Windows.Forms.TextBox
        Me.lblCurrRef = New System.Windows.Forms.Label
        Me.txtCurrRef = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'lblSrcDatasetID
        '
        Me.lblSrcDatasetID.Location = New System.Drawing.Point(8, 15)
        Me.lblSrcDatasetID.Name = "lblSrcDatasetID"
        Me.lblSrcDatasetID.Size = New System.Drawing.Size(136, 16)
        Me.lblSrcDatasetID.Text = "Source Dataset ID:"
        '
        'txtSrcDatasetID
        '
        Me.txtSrcDatasetID.Location = New System.Drawing.Point(148, 12)
        Me.txtSrcDatasetID.Name = "txtSrcDatasetID"
        Me.txtSrcDatasetID.Size = New System.Drawing.Size(256, 20)
        Me.txtSrcDatasetID.TabIndex = 0
        Me.txtSrcDatasetID.Tag = "Source_DatasetID"
        '
        'lblTitle
        '
        Me.lblTitle.Location = New System.Drawing.Point(8, 40)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(136, 16)
        Me.lblTitle.Text = "Title:"
        '
        'txtTitle
        '
        Me.txtTitle.Location = New System.Drawing.Point(148, 37)
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Size = New System.Drawing.Size(256, 20)
        Me.txtTitle.TabIndex = 1
        Me.txtTitle.Tag = "Title"
        '
        'lblSrcCiteAbbr
        '
        Me.lblSrcCiteAbbr.Location = New System.Drawing.Point(8, 65)
        Me.lblSrcCiteAbbr.Name = "lblSrcCiteAbbr"
        Me.lblSrcCiteAbbr.Size = New System.Drawing.Size(136, 16)
        Me.lblSrcCiteAbbr.Text = "Citation Abbreviation:"
        '
        'txtSrcCiteAbbr
        '
        Me.txtSrcCiteAbbr.Location = New System.Drawing.Point(148, 62)
        Me.txtSrcCiteAbbr.Name = "txtSrcCiteAbbr"
        Me.txtSrcCiteAbbr.Size = New System.Drawing.Size(256, 20)
        Me.txtSrcCiteAbbr.TabIndex = 2
        Me.txtSrcCiteAbbr.Tag = "SourceCitationAbbreviation"
        '
        'lblOriginator
        '
        Me.lblOriginator.Location = New System.Drawing.Point(8, 90)
        Me.lblOriginator.Name = "lblOriginator"
        Me.lblOriginator.Size = New System.Drawing.Size(136, 16)
        Me.lblOriginator.Text = "Originator:"
        '
        'txtOriginator
        '
        Me.txtOriginator.Location = New System.Drawing.Point(148, 87)
        Me.txtOriginator.Name = "txtOriginator"
        Me.txtOriginator.Size = New System.Drawing.Size(256, 20)
        Me.txtOriginator.TabIndex = 3
        Me.txtOriginator.Tag = "Originator"
        '
        'lblPubDate
        '
        Me.lblPubDate.Location = New System.Drawing.Point(8, 115)
        Me.lblPubDate.Name = "lblPubDate"
        Me.lblPubDate.Size = New System.Drawing.Size(136, 16)
        Me.lblPubDate.Text = "Publication Date (MM/dd/yyyy):"
        '
        'txtPubDate
        '
        Me.txtPubDate.Location = New System.Drawing.Point(148, 112)
        Me.txtPubDate.Name = "txtPubDate"
        Me.txtPubDate.Size = New System.Drawing.Size(256, 20)
        Me.txtPubDate.TabIndex = 4
        Me.txtPubDate.Tag = "PublicationDate"
        '
        'lblBegDate
        '
        Me.lblBegDate.Location = New System.Drawing.Point(8, 140)
        Me.lblBegDate.Name = "lblBegDate"
        Me.lblBegDate.Size = New System.Drawing.Size(136, 16)
        Me.lblBegDate.Text = "Beginning Date (MM/dd/yyyy):"
        '
        'txtBegDate
        '
        Me.txtBegDate.Location = New System.Drawing.Point(148, 137)
        Me.txtBegDate.Name = "txtBegDate"
        Me.txtBegDate.Size = New System.Drawing.Size(256, 20)
        Me.txtBegDate.TabIndex = 5
        Me.txtBegDate.Tag = "BeginningDate"
        '
        'lblEndDate
        '
        Me.lblEndDate.Location = New System.Drawing.Point(8, 165)
        Me.lblEndDate.Name = "lblEndDate"
        Me.lblEndDate.Size = New System.Drawing.Size(136, 16)
        Me.lblEndDate.Text = "Ending Date (MM/dd/yyyy):"
        '
        'txtEndDate
        '
        Me.txtEndDate.Location = New System.Drawing.Point(148, 162)
        Me.txtEndDate.Name = "txtEndDate"
        Me.txtEndDate.Size = New System.Drawing.Size(256, 20)
        Me.txtEndDate.TabIndex = 6
        Me.txtEndDate.Tag = "EndingDate"
        '
        'lblSrcContrib
        '
        Me.lblSrcContrib.Location = New System.Drawing.Point(8, 190)
        Me.lblSrcContrib.Name = "lblSrcContrib"
        Me.lblSrcContrib.Size = New System.Drawing.Size(136, 16)
        Me.lblSrcContrib.Text = "Source Contribution:"
        '
        'txtSrcContrib
        '
        Me.txtSrcContrib.Location = New System.Drawing.Point(148, 187)
        Me.txtSrcContrib.Name = "txtSrcContrib"
        Me.txtSrcContrib.Size = New System.Drawing.Size(256, 20)
        Me.txtSrcContrib.TabIndex = 7
        Me.txtSrcContrib.Tag = "SourceContribution"
        '
        'lblScaleDenom
        '
        Me.lblScaleDenom.Location = New System.Drawing.Point(8, 215)
        Me.lblScaleDenom.Name = "lblScaleDenom"
        Me.lblScaleDenom.Size = New System.Drawing.Size(136, 16)
        Me.lblScaleDenom.Text = "Scale Denominator:"
        '
        'txtScaleDenom
        '
        Me.txtScaleDenom.Location = New System.Drawing.Point(148, 212)
        Me.txtScaleDenom.Name = "txtScaleDenom"
        Me.txtScaleDenom.Size = New System.Drawing.Size(256, 20)
        Me.txtScaleDenom.TabIndex = 8
        Me.txtScaleDenom.Tag = "SourceScaleDenominator"
        '
        'lblMediaType
        '
        Me.lblMediaType.Location = New System.Drawing.Point(8, 240)
        Me.lblMediaType.Name = "lblMediaType"
        Me.lblMediaType.Size = New System.Drawing.Size(136, 16)
        Me.lblMediaType.Text = "Type of Source Media:"
        '
        'txtMediaType
        '
        Me.txtMediaType.Location = New System.Drawing.Point(148, 237)
        Me.txtMediaType.Name = "txtMediaType"
        Me.txtMediaType.Size = New System.Drawing.Size(256, 20)
        Me.txtMediaType.TabIndex = 9
        Me.txtMediaType.Tag = "TypeofSourceMedia"
        '
        'lblCalDate
        '
        Me.lblCalDate.Location = New System.Drawing.Point(8, 265)
        Me.lblCalDate.Name = "lblCalDate"
        Me.lblCalDate.Size = New System.Drawing.Size(136, 16)
        Me.lblCalDate.Text = "Calendar Date (MM/dd/yyyy):"
        '
        'txtCalDate
        '
        Me.txtCalDate.Location = New System.Drawing.Point(148, 262)
        Me.txtCalDate.Name = "txtCalDate"
        Me.txtCalDate.Size = New System.Drawing.Size(256, 20)
        Me.txtCalDate.TabIndex = 10
        Me.txtCalDate.Tag = "CalendarDate"
        '
        'lblCurrRef
        '
        Me.lblCurrRef.Location = New System.Drawing.Point(8, 290)
        Me.lblCurrRef.Name = "lblCurrRef"
        Me.lblCurrRef.Size = New System.Drawing.Size(136, 16)
        Me.lblCurrRef.Text = "Currentness Reference:"
        '
        'txtCurrRef
        '
        Me.txtCurrRef.Location = New System.Drawing.Point(148, 287)
        Me.txtCurrRef.Name = "txtCurrRef"
        Me.txtCurrRef.Size = New System.Drawing.Size(256, 20)
        Me.txtCurrRef.TabIndex = 11
        Me.txtCurrRef.Tag = "SourceCurrentnessReference"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdOK.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdOK.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.cmdOK.Location = New System.Drawing.Point(136, 322)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(64, 28)
        Me.cmdOK.TabIndex = 12
        Me.cmdOK.Text = "Create"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdCancel.Location = New System.Drawing.Point(216, 322)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(64, 28)
        Me.cmdCancel.TabIndex = 13
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'frmMetaSrcCite
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(416, 363)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.txtSrcDatasetID)
        Me.Controls.Add(Me.lblSrcDatasetID)
        Me.Controls.Add(Me.txtTitle)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.txtSrcCiteAbbr)
        Me.Controls.Add(Me.lblSrcCiteAbbr)
        Me.Controls.Add(Me.txtOriginator)
        Me.Controls.Add(Me.lblOriginator)
        Me.Controls.Add(Me.txtPubDate)
        Me.Controls.Add(Me.lblPubDate)
        Me.Controls.Add(Me.txtBegDate)
        Me.Controls.Add(Me.lblBegDate)
        Me.Controls.Add(Me.txtEndDate)
        Me.Controls.Add(Me.lblEndDate)
        Me.Controls.Add(Me.txtSrcContrib)
        Me.Controls.Add(Me.lblSrcContrib)
        Me.Controls.Add(Me.txtScaleDenom)
        Me.Controls.Add(Me.lblScaleDenom)
        Me.Controls.Add(Me.txtMediaType)
        Me.Controls.Add(Me.lblMediaType)
        Me.Controls.Add(Me.txtCalDate)
        Me.Controls.Add(Me.lblCalDate)
        Me.Controls.Add(Me.txtCurrRef)
        Me.Controls.Add(Me.lblCurrRef)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "frmMetaSrcCite"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Create Source Citation Record"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents lblSrcDatasetID As System.Windows.Forms.Label
    Friend WithEvents txtSrcDatasetID As System.Windows.Forms.TextBox
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents txtTitle As System.Windows.Forms.TextBox
    Friend WithEvents lblSrcCiteAbbr As System.Windows.Forms.Label
    Friend WithEvents txtSrcCiteAbbr As System.Windows.Forms.TextBox
    Friend WithEvents lblOriginator As System.Windows.Forms.Label
    Friend WithEvents txtOriginator As System.Windows.Forms.TextBox
    Friend WithEvents lblPubDate As System.Windows.Forms.Label
    Friend WithEvents txtPubDate As System.Windows.Forms.TextBox
    Friend WithEvents lblBegDate As System.Windows.Forms.Label
    Friend WithEvents txtBegDate As System.Windows.Forms.TextBox
    Friend WithEvents lblEndDate As System.Windows.Forms.Label
    Friend WithEvents txtEndDate As System.Windows.Forms.TextBox
    Friend WithEvents lblSrcContrib As System.Windows.Forms.Label
    Friend WithEvents txtSrcContrib As System.Windows.Forms.TextBox
    Friend WithEvents lblScaleDenom As System.Windows.Forms.Label
    Friend WithEvents txtScaleDenom As System.Windows.Forms.TextBox
    Friend WithEvents lblMediaType As System.Windows.Forms.Label
    Friend WithEvents txtMediaType As System.Windows.Forms.TextBox
    Friend WithEvents lblCalDate As System.Windows.Forms.Label
    Friend WithEvents txtCalDate As System.Windows.Forms.TextBox
    Friend WithEvents lblCurrRef As System.Windows.Forms.Label
    Friend WithEvents txtCurrRef As System.Windows.Forms.TextBox
End Class
