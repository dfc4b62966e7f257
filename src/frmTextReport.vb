''' <summary>
''' Displays a text report in txtTextReport and lets the user save it to a text file; Close only
''' hides the form, so it can be shown again with its text. The caller supplies an ArcGIS
''' IApplication through Application. SetRTBTextProp colours and styles every regex match in a
''' RichTextBox.
''' </summary>
Public Class frmTextReport
    Private m_pApp As ESRI.ArcGIS.Framework.IApplication

    Public Sub New()
        InitializeComponent()
        ' cmdSaveText has no Handles clause, so its click handler is attached here, after
        ' InitializeComponent has created the button.
        AddHandler cmdSaveText.Click, AddressOf cmdSaveText_Click_1
    End Sub

    Public Property Application() As ESRI.ArcGIS.Framework.IApplication
        Get
            'return the private m_pApp variable
            Application = m_pApp
        End Get
        Set(ByVal value As ESRI.ArcGIS.Framework.IApplication)
            m_pApp = value
        End Set
    End Property

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click

        Me.Hide()

    End Sub

    ''' <summary>
    ''' "Save Report to File": writes the report text, with Windows line ends, to a file the user
    ''' picks. Cancel writes nothing.
    ''' </summary>
    Private Sub cmdSaveText_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Using pDlg As New SaveFileDialog
                pDlg.Title = "Save Report to File"
                pDlg.Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*"
                pDlg.DefaultExt = "txt"
                pDlg.AddExtension = True
                pDlg.OverwritePrompt = True
                If pDlg.ShowDialog(Me) = DialogResult.OK Then
                    ' Turning every CRLF into LF and then every LF into CRLF gives uniform Windows
                    ' line ends without doubling, so mixed text "a\r\nb\nc" becomes "a\r\nb\r\nc".
                    Dim sText As String = txtTextReport.Text.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
                    System.IO.File.WriteAllText(pDlg.FileName, sText)
                End If
            End Using
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

    Public Sub SetRTBTextProp(ByVal pRTB As RichTextBox, _
                ByVal pTxt As String, ByVal pColor As Color, _
                ByVal bBold As Boolean, ByVal bItalics As Boolean, _
                ByVal bUnderline As Boolean)

        Try

            ' The styled fonts are built once from the box's current font and reused for every
            ' match.
            Dim fBold As New Font(pRTB.Font, FontStyle.Bold)
            Dim fItalics As New Font(pRTB.Font, FontStyle.Italic)
            Dim fUnderline As New Font(pRTB.Font, FontStyle.Underline)

            ' pTxt is a regular-expression pattern, not literal text, and an invalid pattern
            ' throws into the generic handler below.
            Dim exp As New System.Text.RegularExpressions.Regex(pTxt, System.Text.RegularExpressions.RegexOptions.None)
            Dim mc As System.Text.RegularExpressions.MatchCollection = exp.Matches(pRTB.Text)

            For Each m As System.Text.RegularExpressions.Match In mc
                pRTB.Select(m.Index, m.Length)
                If bBold Then pRTB.SelectionFont = fBold
                If bItalics Then pRTB.SelectionFont = fItalics
                If bUnderline Then pRTB.SelectionFont = fUnderline
                ' The colour is applied to each match whatever the style flags.
                pRTB.SelectionColor = pColor
            Next

        Catch COMExcept As System.Runtime.InteropServices.COMException
            showErrorMessage(True, COMExcept, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "MXDRelPathFix Error")
        Finally

        End Try

    End Sub
End Class
