' Fills a combo box with candidate source feature IDs and stores the one the user picks in the
' shared SrcFeatID value. The candidates come from a text file (one ID per line) or from one
' column of a DBF table, chosen by the shared SrcFeatIDInputType setting. OK and double-click both
' validate through SrcFeatureID, Previous keeps the existing ID, and Cancel clears it and raises
' SrcFeatIDCancel. Every exit only hides the form. Typing autocompletes on KeyUp, and the text is
' matched exactly against the list only when focus leaves the combo.
Option Strict On
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataSourcesFile

Public Class frmSrcFeatID
    Private Sub frmSrcFeatID_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim tbl As ITable
        Dim strSrcFeatID As String
        Dim sr As StreamReader
        Dim fs As FileStream
        Dim icur As ICursor
        Dim fwsp As IFeatureWorkspace
        Dim pSetProp As IPropertySet
        Dim irow As IRow
        Dim iWS As IWorkspaceFactory
        Try
            ' An empty input type leaves the list empty and skips the focus step, though the
            ' Finally block still runs.
            If SrcFeatIDInputType = "" Then
                Exit Sub
            End If
            ' Reset on each load so a Cancel from an earlier showing does not carry over.
            SrcFeatIDCancel = False
            If SrcFeatIDInputType = "TEXT" Then
                'Text file, test localIDs from Text file
                fs = New FileStream(SrcFeatIDWSPath & "\" & SrcFeatIDInputName, FileMode.Open, FileAccess.Read)
                sr = New StreamReader(fs)
                ' Peek returns -1 at end of stream, so each line becomes one item, blank lines
                ' included.
                sr.BaseStream.Seek(0, SeekOrigin.Begin)
                Do While sr.Peek() > -1
                    strSrcFeatID = sr.ReadLine()
                    cboSrcID.Items.Add(strSrcFeatID)
                Loop
                fs.Close()
            ElseIf SrcFeatIDInputType = "DBF" Then
                'DBF file, test localIDs from DBF file.
                iWS = New ShapefileWorkspaceFactory
                pSetProp = New PropertySet
                ' The shapefile workspace is opened on the folder path, and the DBF is then opened
                ' by name inside it.
                pSetProp.SetProperty("DATABASE", SrcFeatIDWSPath)
                fwsp = CType(iWS.Open(pSetProp, 0), IFeatureWorkspace)
                ' Open failures are swallowed so tbl stays Nothing and the message below reports
                ' it instead.
                Try
                    tbl = fwsp.OpenTable(SrcFeatIDInputName)
                Catch ex As Exception
                    'do nothing
                End Try
                If tbl Is Nothing Then
                    MsgBox("No DBF or TXT selected for SourceFeatureID.", MsgBoxStyle.Information, "HEM")
                    Exit Sub
                End If
                If tbl.Fields.FindField(SrcFeatIDFieldName) = -1 Then
                    MsgBox("Table must have field: " & SrcFeatIDFieldName & ". Field not found." & vbCrLf & "Table: " & SrcFeatIDWSPath & "\" & SrcFeatIDInputName, MsgBoxStyle.Information, "HEM: Feature_SourceID")
                    Exit Sub
                End If
                ' A Nothing filter returns every row, and False gives a non-recycling cursor.
                icur = tbl.Search(Nothing, False)
                irow = icur.NextRow()
                Do Until irow Is Nothing
                    ' A value that CStr cannot convert throws to the outer Catch, so later rows
                    ' are not added.
                    strSrcFeatID = CStr(irow.Value(irow.Fields.FindField(SrcFeatIDFieldName)))
                    cboSrcID.Items.Add(strSrcFeatID)
                    irow = icur.NextRow()
                Loop
            Else
                'FG layers, don't test anything
            End If

            'set focus on the "Use Previous" button, not on the source list
            'Otherwise, if user scrolls through list, it selects duplicate
            'features; need to double click on the feature to stop that
            'behavior.
            cmdPrevious.Focus()

        Catch ex As COMException
            ' COMException must be caught before Exception because it derives from it.
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
            ' Finally runs even after the Exit Sub calls inside Try, so the cursor's COM reference
            ' is released on every path.
            If icur IsNot Nothing AndAlso Marshal.IsComObject(icur) Then
                Marshal.ReleaseComObject(icur)
            End If
        End Try
    End Sub
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            SrcFeatureID()
        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try
    End Sub

    Private Sub cboSrcID_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSrcID.DoubleClick
        Try
            SrcFeatureID()
        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try
    End Sub

    Private Sub cmdPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrevious.Click
        Try
            ' Previous refuses to close while the stored ID is blank or only whitespace.
            If SrcFeatID.Trim = "" Then
                MsgBox("No Source_FeatureID currently set.")
                Exit Sub
            End If
            Me.Hide()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub SrcFeatureID()
        Dim strSrcFeatID As String
        Try
            strSrcFeatID = ""
            ' -1 means the text has not been matched to an item. For example, typed text that is
            ' absent from the list prompts, while text that the Leave handler matched is used as
            ' the list item.
            If cboSrcID.SelectedIndex = -1 Then
                strSrcFeatID = cboSrcID.Text
                If strSrcFeatID = "" Then
                    Exit Sub
                End If
                If MsgBox("You are about to add an ID that does not appear in the list. Do you want to continue?", MsgBoxStyle.YesNo, "HEM Source_FeatureID") = MsgBoxResult.No Then
                    Exit Sub
                End If
            Else
                strSrcFeatID = CStr(cboSrcID.SelectedItem)
            End If
            ' A 41-character ID is rejected and a 40-character one is accepted. On rejection the
            ' form stays open and SrcFeatID is unchanged.
            If Len(strSrcFeatID) > 40 Then
                MsgBox("Exceeds 40 character limit.", MsgBoxStyle.Exclamation, "HEM Source_FeatureID")
                Exit Sub
            End If
            ' SrcFeatID is assigned only after every check has passed.
            SrcFeatID = strSrcFeatID
            Me.Hide()
        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try
    End Sub
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            SrcFeatID = ""
            SrcFeatIDCancel = True
            Me.Hide()
        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try
    End Sub
    Private Sub cboSrcID_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSrcID.Enter
        cboSrcID.DroppedDown = True
    End Sub
    Private Sub cboSrcID_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboSrcID.KeyUp
        AutoCompleteCombo_KeyUp(DirectCast(sender, ComboBox), e)
    End Sub
    Private Sub cboSrcID_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSrcID.Leave
        'Matching against the list on every keystroke is very slow,
        'so the exact match is only looked up once, when focus leaves the cbo
        AutoCompleteCombo_Leave(DirectCast(sender, ComboBox))
    End Sub
    Public Sub AutoCompleteCombo_KeyUp(ByVal cbo As ComboBox, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' EXCEPTIONS (to incremental find) ---------------------
        ' Backspace and arrow keys
        Select Case e.KeyCode
            ' Editing and navigation keys skip completion, so backspacing does not re-append the
            ' text just removed.
            Case Keys.Back, Keys.Left, Keys.Right, Keys.Up, Keys.Delete, Keys.Down
                Exit Sub
        End Select ' ----------------------------------------------
        Dim sAfter As String, sFull As String
        Dim szTypedPart As String, iFoundIndex As Integer
        Dim objItem As Object
        ' Save current full text and find prefix in listbox
        szTypedPart = cbo.Text
        ' FindString does a case-insensitive prefix search and returns the first match or -1.
        iFoundIndex = cbo.FindString(szTypedPart)

        If iFoundIndex < 0 Then Exit Sub 'Nothing found

        ' Get matching item, select it and it's text
        objItem = cbo.Items(iFoundIndex)
        sFull = cbo.GetItemText(objItem)
        ' Only the remainder comes from the item, so the typed casing is kept. For example, typing
        ' "ab" against "ABC123" gives "abC123" with "C123" highlighted, so the next keystroke
        ' replaces it.
        sAfter = sFull.Substring(szTypedPart.Length) ' Grab the added prefix
        cbo.Text = szTypedPart & sAfter              ' set new combobox text
        cbo.SelectionStart = szTypedPart.Length      ' Highlight to end
        cbo.SelectionLength = sAfter.Length
    End Sub
    Public Sub AutoCompleteCombo_Leave(ByVal cbo As ComboBox)
        ' FindStringExact ignores case, so "abc123" selects "ABC123" and SrcFeatureID then uses
        ' the item's text. If nothing matches, -1 clears the selection and the text is treated as
        ' a new ID.
        Dim idx As Integer = cbo.FindStringExact(cbo.Text)
        cbo.SelectedIndex = idx
    End Sub
End Class
