' Form whose three link labels each open a help resource: two web pages opened through the shell's
' default handler, and a compiled help file from the application folder. Each handler marks its
' link visited first, then passes any exception to logError, so no exception leaves the handler.
Partial Public Class frmAboutHEM

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region "Local User Documentation"
    Private Sub linkVisitHEMWebHelp_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkVisitHEMWebHelp.LinkClicked
        Try
            ' Set before the launch, so the link shows as visited even when Process.Start throws.
            linkVisitHEMWebHelp.LinkVisited = True
            System.Diagnostics.Process.Start("http://docs.example/hemtool/HEMToolManual_v24/HEMToolManual_v24.html")
        Catch ex As Exception
            logError(ex)
        End Try
    End Sub

    Private Sub linkOpenLocalHelp_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkOpenLocalHelp.LinkClicked
        Try

            linkOpenLocalHelp.LinkVisited = True
            Dim hemhtml As String = ""
            hemhtml = My.Application.Info.DirectoryPath
            hemhtml = hemhtml & "\HEM.chm"
            ' The help file is looked for only beside the running executable; when it is absent,
            ' nothing opens and nothing is logged.
            If System.IO.File.Exists(hemhtml) Then
                Help.ShowHelp(Nothing, hemhtml, HelpNavigator.TableOfContents)
            End If
        Catch ex As Exception
            logError(ex)
        End Try
    End Sub

    Private Sub linkHelpTicket_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkHelpTicket.LinkClicked
        Try
            linkHelpTicket.LinkVisited = True
            System.Diagnostics.Process.Start("http://spreadsheets.google.com/viewform?formkey=YOUR_FORM_KEY")
        Catch ex As Exception
            logError(ex)
        End Try
    End Sub
#End Region
End Class
