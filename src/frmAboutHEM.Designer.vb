Partial Public Class frmAboutHEM
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents linkOpenLocalHelp As System.Windows.Forms.LinkLabel
    Friend WithEvents linkVisitHEMWebHelp As System.Windows.Forms.LinkLabel
    Friend WithEvents linkHelpTicket As System.Windows.Forms.LinkLabel
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblVersion = New System.Windows.Forms.Label
        Me.linkOpenLocalHelp = New System.Windows.Forms.LinkLabel
        Me.linkVisitHEMWebHelp = New System.Windows.Forms.LinkLabel
        Me.linkHelpTicket = New System.Windows.Forms.LinkLabel
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(26, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(305, 23)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Hydrography Event Management Tools"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(26, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 23)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Version:"
        '
        'lblVersion
        '
        Me.lblVersion.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVersion.ForeColor = System.Drawing.Color.Black
        Me.lblVersion.Location = New System.Drawing.Point(95, 56)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(64, 23)
        Me.lblVersion.TabIndex = 3
        '
        'linkOpenLocalHelp
        '
        Me.linkOpenLocalHelp.AutoSize = True
        Me.linkOpenLocalHelp.Location = New System.Drawing.Point(26, 124)
        Me.linkOpenLocalHelp.Name = "linkOpenLocalHelp"
        Me.linkOpenLocalHelp.Size = New System.Drawing.Size(266, 14)
        Me.linkOpenLocalHelp.TabIndex = 5
        Me.linkOpenLocalHelp.TabStop = True
        Me.linkOpenLocalHelp.Text = "View the local copy of the user help document"
        '
        'linkVisitHEMWebHelp
        '
        Me.linkVisitHEMWebHelp.AutoSize = True
        Me.linkVisitHEMWebHelp.Location = New System.Drawing.Point(26, 96)
        Me.linkVisitHEMWebHelp.Name = "linkVisitHEMWebHelp"
        Me.linkVisitHEMWebHelp.Size = New System.Drawing.Size(287, 14)
        Me.linkVisitHEMWebHelp.TabIndex = 6
        Me.linkVisitHEMWebHelp.TabStop = True
        Me.linkVisitHEMWebHelp.Text = "View the internet copy of the user help document"
        '
        'linkHelpTicket
        '
        Me.linkHelpTicket.AutoSize = True
        Me.linkHelpTicket.Location = New System.Drawing.Point(26, 154)
        Me.linkHelpTicket.Name = "linkHelpTicket"
        Me.linkHelpTicket.Size = New System.Drawing.Size(128, 14)
        Me.linkHelpTicket.TabIndex = 7
        Me.linkHelpTicket.TabStop = True
        Me.linkHelpTicket.Text = "Request User Support"
        '
        'frmAboutHEM
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(380, 193)
        Me.Controls.Add(Me.linkHelpTicket)
        Me.Controls.Add(Me.linkVisitHEMWebHelp)
        Me.Controls.Add(Me.linkOpenLocalHelp)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "frmAboutHEM"
        Me.Text = "HEM  Help"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
