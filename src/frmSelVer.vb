' Lets the user pick one geodatabase version name. The caller sets EnumVer, Load resets the
' enumerator and lists every version name, then selects the first one, which fires
' SelectedIndexChanged and fills SelVer. OK only closes when SelVer is not empty. Cancel clears
' SelVer, so the caller can read an empty string as a cancel after the form is disposed.
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geodatabase

Public Class frmSelVer
    Private m_sVer As String
    Private m_pEnumVer As IEnumVersionInfo

    Property EnumVer() As IEnumVersionInfo
        Get
            Return m_pEnumVer
        End Get
        Set(ByVal Value As IEnumVersionInfo)
            m_pEnumVer = Value
        End Set
    End Property
    Property SelVer() As String
        Get
            Return m_sVer
        End Get
        Set(ByVal Value As String)
            m_sVer = Value
        End Set
    End Property
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' An empty string is the value the caller uses to detect a cancel.
        m_sVer = ""
        Me.Hide()
        Me.Dispose()
    End Sub

    Private Sub lstVer_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstVer.SelectedIndexChanged
        m_sVer = Me.lstVer.SelectedItem.ToString
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' This only blocks when the list was empty, because Load otherwise preselects the first
        ' item.
        If m_sVer = "" Then
            MsgBox("Must select one version.", MsgBoxStyle.Information, "HEM: Sync Database")
        Else
            Me.Hide()
            Me.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' EnumVer must be set before the form loads. Reset makes the listing start at the first
    ''' version even if the enumerator was already used.
    ''' </summary>
    Private Sub frmSelVer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim pVerInfo As IVersionInfo

        Try
            m_pEnumVer.Reset()
            pVerInfo = m_pEnumVer.Next
            Do While Not pVerInfo Is Nothing
                Me.lstVer.Items.Add(pVerInfo.VersionName)
                pVerInfo = m_pEnumVer.Next
            Loop

            If Me.lstVer.Items.Count = 0 Then
                Exit Sub
            End If
            ' Selecting index 0 raises SelectedIndexChanged, which copies the first name into
            ' m_sVer.
            Me.lstVer.SelectedIndex = 0
        Catch comExc As System.Runtime.InteropServices.COMException
            showErrorMessage(True, comExc, "COM Error.")
        Catch exc As Exception
            showErrorMessage(True, exc, "HEM Error")
        Finally
        End Try
    End Sub
End Class
