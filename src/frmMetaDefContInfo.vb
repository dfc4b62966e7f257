''' <summary>
''' Edits the default contact-information and metadata values kept in the HEM configuration store.
''' On load, each text box is filled from GetHEMConfigByKey. On save, each trimmed box value is
''' written back under its matching HEMConfig key with SetHEMConfigByKey, and then the form hides.
''' Clear blanks the boxes but writes nothing until the user saves. Ctrl+E in a metadata box opens a
''' larger editor dialog, and the dialog's result replaces that box's text.
''' </summary>
Public Class frmMetaDefContInfo

    ''' <summary>
    ''' Hide rather than Close keeps this instance alive. Load runs only before the first showing,
    ''' so typed but unsaved values are still in the boxes if the same instance is shown again.
    ''' </summary>
    Private Sub cmdCancel_Click( ByVal sender As System.Object,  ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Hide()
    End Sub

    Private Sub cmdSaveDef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSaveDef.Click

        Try
            Dim strValue As String = ""

            'Save Contact Information tab values

            strValue = Me.txtContOrg.Text.Trim
            ' Keys are written one at a time. If a call throws, the keys written before it stay
            ' saved and the later ones are not. Trim means a box holding only spaces is stored as
            ' an empty string.
            SetHEMConfigByKey(HEMConfig.ContInfoContOrg, strValue)

            strValue = Me.txtAddType.Text.Trim
            SetHEMConfigByKey(HEMConfig.ContInfoAddType, strValue)

            strValue = Me.txtAddress.Text.Trim
            SetHEMConfigByKey(HEMConfig.ContInfoAddress, strValue)

            strValue = Me.txtCity.Text.Trim
            SetHEMConfigByKey(HEMConfig.ContInfoCity, strValue)

            strValue = Me.txtStatProv.Text.Trim
            SetHEMConfigByKey(HEMConfig.ContInfoState, strValue)

            strValue = Me.txtPostalCode.Text.Trim
            SetHEMConfigByKey(HEMConfig.ContInfoPostalCode, strValue)

            strValue = Me.txtTelephone.Text.Trim
            SetHEMConfigByKey(HEMConfig.ContInfoTelephone, strValue)

            strValue = Me.txtContInstr.Text.Trim
            SetHEMConfigByKey(HEMConfig.ContInfoInstructions, strValue)

            strValue = Me.txtContEmail.Text.Trim
            SetHEMConfigByKey(HEMConfig.ContInfoEmail, strValue)

            'Save default metdata values
            strValue = Me.txtProcDesc.Text.Trim
            SetHEMConfigByKey(HEMConfig.MetaProcDesc, strValue)

            strValue = Me.txtAttAccRpt.Text.Trim
            SetHEMConfigByKey(HEMConfig.MetaAttAccRpt, strValue)

            strValue = Me.txtLogConsistRpt.Text.Trim
            SetHEMConfigByKey(HEMConfig.MetaLogicConsistRpt, strValue)

            strValue = Me.txtCompReport.Text.Trim
            SetHEMConfigByKey(HEMConfig.MetaCompleteRpt, strValue)

            strValue = Me.txtHorizPosAccRpt.Text.Trim
            SetHEMConfigByKey(HEMConfig.MetaHorizPosAccRpt, strValue)

            strValue = Me.txtVertPosAccRpt.Text.Trim
            SetHEMConfigByKey(HEMConfig.MetaVertPosAccRpt, strValue)

            strValue = Me.txtMetaName.Text.Trim
            SetHEMConfigByKey(HEMConfig.MetaStandardName, strValue)

            strValue = Me.txtMetaVersion.Text.Trim
            SetHEMConfigByKey(HEMConfig.MetaStandardVersion, strValue)

            strValue = Me.txtDatsetCredit.Text.Trim
            SetHEMConfigByKey(HEMConfig.MetaDatasetCredit, strValue)

            ' Reached only after all eighteen keys are written, so a failed save leaves the form
            ' open for another attempt.
            Me.Hide()

        Catch ex As System.Runtime.InteropServices.COMException
            ' Both handlers report the error and leave the form visible.
            showErrorMessage(True, ex, "COM Error.")
            Return
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally

        End Try

    End Sub

    Private Sub frmMetaDefContInfo_Load( ByVal sender As System.Object,  ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            'Get default Contact Info tab values

            Me.txtContOrg.Text = GetHEMConfigByKey(HEMConfig.ContInfoContOrg)
            Me.txtAddType.Text = GetHEMConfigByKey(HEMConfig.ContInfoAddType)
            Me.txtAddress.Text = GetHEMConfigByKey(HEMConfig.ContInfoAddress)
            Me.txtCity.Text = GetHEMConfigByKey(HEMConfig.ContInfoCity)
            Me.txtStatProv.Text = GetHEMConfigByKey(HEMConfig.ContInfoState)
            Me.txtPostalCode.Text = GetHEMConfigByKey(HEMConfig.ContInfoPostalCode)
            Me.txtTelephone.Text = GetHEMConfigByKey(HEMConfig.ContInfoTelephone)
            Me.txtContInstr.Text = GetHEMConfigByKey(HEMConfig.ContInfoInstructions)
            Me.txtContEmail.Text = GetHEMConfigByKey(HEMConfig.ContInfoEmail)

            'Get default Metdata values
            Me.txtProcDesc.Text = GetHEMConfigByKey(HEMConfig.MetaProcDesc)
            Me.txtAttAccRpt.Text = GetHEMConfigByKey(HEMConfig.MetaAttAccRpt)
            Me.txtLogConsistRpt.Text = GetHEMConfigByKey(HEMConfig.MetaLogicConsistRpt)
            Me.txtCompReport.Text = GetHEMConfigByKey(HEMConfig.MetaCompleteRpt)
            Me.txtHorizPosAccRpt.Text = GetHEMConfigByKey(HEMConfig.MetaHorizPosAccRpt)
            Me.txtVertPosAccRpt.Text = GetHEMConfigByKey(HEMConfig.MetaVertPosAccRpt)
            Me.txtMetaName.Text = GetHEMConfigByKey(HEMConfig.MetaStandardName)
            Me.txtMetaVersion.Text = GetHEMConfigByKey(HEMConfig.MetaStandardVersion)
            Me.txtDatsetCredit.Text = GetHEMConfigByKey(HEMConfig.MetaDatasetCredit)
        Catch ex As System.Runtime.InteropServices.COMException
            showErrorMessage(True, ex, "COM Error.")
            Return
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally

        End Try

    End Sub

    Private Sub cmdClear_Click(ByVal sender As System.Object,  ByVal e As System.EventArgs) Handles cmdClear.Click
        Try
            'Clear the form's textboxes
            Dim ctlField As System.Windows.Forms.Control

            ' Only direct children of the two containers are checked, so a text box nested inside
            ' another panel would not be cleared. Nothing is written to configuration here.
            For Each ctlField In Me.fraContInfo.Controls
                If TypeOf ctlField Is System.Windows.Forms.TextBox Then
                    ctlField.Text = ""
                End If
            Next ctlField

            For Each ctlField In Me.fraDefMetadata.Controls
                If TypeOf ctlField Is System.Windows.Forms.TextBox Then
                    ctlField.Text = ""
                End If
            Next ctlField

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Bound only to the nine metadata boxes, so Ctrl+E and this Tab handling do not apply to the
    ''' contact boxes.
    ''' </summary>
    Private Sub txtProcDesc_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtProcDesc.KeyDown, txtAttAccRpt.KeyDown, txtLogConsistRpt.KeyDown, txtCompReport.KeyDown, txtHorizPosAccRpt.KeyDown, txtVertPosAccRpt.KeyDown, txtMetaVersion.KeyDown, txtMetaName.KeyDown, txtDatsetCredit.KeyDown
        'Ctrl - E allows an editor dialog to pop up for text entry

        Try
            Dim strTextInput As String
            ' SuppressKeyPress stops the E from also being typed into the box once the editor
            ' returns.
            If e.KeyCode = Keys.E And e.Control = True Then
                e.SuppressKeyPress = True
                Dim txtBox As System.Windows.Forms.TextBox = CType(sender, System.Windows.Forms.TextBox)
                strTextInput = GetTextInput(txtBox)
                txtBox.Text = strTextInput
            ElseIf e.KeyCode = Keys.Tab Then
                e.Handled = True
                ' Modifiers must equal Shift exactly to move backward; for example, Ctrl+Shift+Tab
                ' does not match and moves forward.
                If e.Modifiers = Keys.Shift Then
                    Call ProcessTabKey(False)
                Else
                    Call ProcessTabKey(True)
                End If
            End If
        Catch ex As Exception
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Opens the editor dialog modally, seeded with the box's text and length limit, and returns
    ''' either the edited text or the box's original text.
    ''' </summary>
    Private Function GetTextInput(ByVal txtBox As System.Windows.Forms.TextBox) As String
        'Return text from textInput dialog that has the maxLen of the textbox that called the dialog
        'Will return original textbox text if editInput was canceled

        Try
            Dim frmEditInput As New frmTextInput
            Dim strEditText As String = ""
            ' Giving the editor the same MaxLength keeps the returned text within what the calling
            ' box accepts.
            frmEditInput.txtInput.MaxLength = txtBox.MaxLength
            frmEditInput.txtInput.Text = txtBox.Text
            ' The caption combines Tag and the limit. For example, Tag "Process Description" with
            ' MaxLength 500 gives " Process Description   Max Char: 500".
            frmEditInput.fraText.Text = " " & txtBox.Tag & _
            "   Max Char: " & txtBox.MaxLength

            frmEditInput.ShowDialog()

            ' When UseText is False, as after a cancel, the original text is returned, so the
            ' caller writes back an unchanged value.
            If frmEditInput.UseText Then
                strEditText = frmEditInput.InputText
            Else
                strEditText = txtBox.Text
            End If
            ' A form shown with ShowDialog is not disposed when it closes, so it is released here
            ' explicitly.
            frmEditInput.Dispose()
            frmEditInput = Nothing

            Return strEditText
        Catch ex As System.Runtime.InteropServices.COMException
            ' After either handler the function returns Nothing, and assigning Nothing to a
            ' TextBox's Text leaves the box empty.
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally

        End Try
    End Function

End Class
