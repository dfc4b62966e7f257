Partial Class frmMeasureResults
    Inherits System.Windows.Forms.Form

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
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtMilesVal As System.Windows.Forms.Label
    Friend WithEvents txtKMVal As System.Windows.Forms.Label
    Friend WithEvents txtFeetVal As System.Windows.Forms.Label
    Friend WithEvents txtMetersVal As System.Windows.Forms.Label
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents mnuItemConvConst As System.Windows.Forms.MenuItem
    Friend WithEvents mnuItemSurveyFoot As System.Windows.Forms.MenuItem
    Friend WithEvents mnuItemInternational As System.Windows.Forms.MenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtConv As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtMilesVal = New System.Windows.Forms.Label
        Me.txtKMVal = New System.Windows.Forms.Label
        Me.txtFeetVal = New System.Windows.Forms.Label
        Me.txtMetersVal = New System.Windows.Forms.Label
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.mnuItemConvConst = New System.Windows.Forms.MenuItem
        Me.mnuItemSurveyFoot = New System.Windows.Forms.MenuItem
        Me.mnuItemInternational = New System.Windows.Forms.MenuItem
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtConv = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(32, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(43, 14)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Meters:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(44, 40)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(31, 14)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Feet:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.ForeColor = System.Drawing.Color.Black
        Me.Label6.Location = New System.Drawing.Point(13, 64)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(60, 14)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "Kilometers:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.ForeColor = System.Drawing.Color.Black
        Me.Label7.Location = New System.Drawing.Point(40, 88)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(34, 14)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "Miles:"
        '
        'txtMilesVal
        '
        Me.txtMilesVal.AutoSize = True
        Me.txtMilesVal.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMilesVal.ForeColor = System.Drawing.Color.MidnightBlue
        Me.txtMilesVal.Location = New System.Drawing.Point(96, 88)
        Me.txtMilesVal.Name = "txtMilesVal"
        Me.txtMilesVal.Size = New System.Drawing.Size(0, 14)
        Me.txtMilesVal.TabIndex = 12
        Me.txtMilesVal.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtKMVal
        '
        Me.txtKMVal.AutoSize = True
        Me.txtKMVal.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtKMVal.ForeColor = System.Drawing.Color.MidnightBlue
        Me.txtKMVal.Location = New System.Drawing.Point(96, 64)
        Me.txtKMVal.Name = "txtKMVal"
        Me.txtKMVal.Size = New System.Drawing.Size(0, 14)
        Me.txtKMVal.TabIndex = 11
        Me.txtKMVal.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtFeetVal
        '
        Me.txtFeetVal.AutoSize = True
        Me.txtFeetVal.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFeetVal.ForeColor = System.Drawing.Color.MidnightBlue
        Me.txtFeetVal.Location = New System.Drawing.Point(96, 40)
        Me.txtFeetVal.Name = "txtFeetVal"
        Me.txtFeetVal.Size = New System.Drawing.Size(0, 14)
        Me.txtFeetVal.TabIndex = 10
        Me.txtFeetVal.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtMetersVal
        '
        Me.txtMetersVal.AutoSize = True
        Me.txtMetersVal.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMetersVal.ForeColor = System.Drawing.Color.MidnightBlue
        Me.txtMetersVal.Location = New System.Drawing.Point(96, 16)
        Me.txtMetersVal.Name = "txtMetersVal"
        Me.txtMetersVal.Size = New System.Drawing.Size(0, 14)
        Me.txtMetersVal.TabIndex = 9
        Me.txtMetersVal.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuItemConvConst})
        '
        'mnuItemConvConst
        '
        Me.mnuItemConvConst.Index = 0
        Me.mnuItemConvConst.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuItemSurveyFoot, Me.mnuItemInternational})
        Me.mnuItemConvConst.Text = "Conversion Constants"
        '
        'mnuItemSurveyFoot
        '
        Me.mnuItemSurveyFoot.Index = 0
        Me.mnuItemSurveyFoot.RadioCheck = True
        Me.mnuItemSurveyFoot.Text = "US Survey Foot"
        '
        'mnuItemInternational
        '
        Me.mnuItemInternational.Index = 1
        Me.mnuItemInternational.Text = "International Standard"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(9, 128)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 14)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "Conversion:"
        '
        'txtConv
        '
        Me.txtConv.AutoSize = True
        Me.txtConv.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtConv.ForeColor = System.Drawing.Color.MidnightBlue
        Me.txtConv.Location = New System.Drawing.Point(96, 128)
        Me.txtConv.Name = "txtConv"
        Me.txtConv.Size = New System.Drawing.Size(0, 14)
        Me.txtConv.TabIndex = 14
        '
        'frmMeasureResults
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(208, 153)
        Me.Controls.Add(Me.txtConv)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtMilesVal)
        Me.Controls.Add(Me.txtKMVal)
        Me.Controls.Add(Me.txtFeetVal)
        Me.Controls.Add(Me.txtMetersVal)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Black
        Me.Menu = Me.MainMenu1
        Me.Name = "frmMeasureResults"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Measure Results"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
