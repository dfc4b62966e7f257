' The host stand-in program: its main window (toolbars, Commands and Editor menus, layer list,
' map panel, status bar), for ArcMap or ArcCatalog.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase

''' <summary>
''' The host window. The toolbars and menus are built by a CommandBarBuilder; a timer polls the
''' commands (Enabled, Checked, Caption) and the status bar message, and redraws the map.
''' </summary>
Public Class MainForm
    Inherits Form

    Private ReadOnly m_app As IApplication
    Private ReadOnly m_builder As CommandBarBuilder
    Private ReadOnly m_editor As IEditor
    Private ReadOnly m_workspace As IWorkspace
    Private ReadOnly m_status As New ToolStripStatusLabel
    Private ReadOnly m_error As New ToolStripStatusLabel
    Private ReadOnly m_timer As New Timer
    Private m_map As MapPanel
    Private m_layers As ListBox
    Private m_bars As New List(Of BarItem)
    Private m_editItems As ToolStripMenuItem()
    Private m_lastError As String

    ''' <summary>The window for an application whose add-in items are built by the builder. The
    ''' editor (ArcMap only) gets the Editor menu; the map's layers get the list and the map panel.</summary>
    Public Sub New(ByVal app As IApplication, ByVal builder As CommandBarBuilder, ByVal catalog As Boolean, ByVal workspace As IWorkspace, ByVal editor As IEditor)
        m_app = app
        m_builder = builder
        m_editor = editor
        m_workspace = workspace
        AddHandler m_builder.CommandFailed, Sub(item, ex) ReportError(If(item.Caption, item.ID), ex)

        Me.Text = If(catalog, "ArcCatalog (host stand-in)", "ArcMap (host stand-in)") & " - " & workspace.PathName
        Me.Size = New Size(1200, 800)
        Me.StartPosition = FormStartPosition.Manual
        Me.Location = New System.Drawing.Point(10, 10)

        ' The window's parts, docked in reverse order of appearance.
        Dim split As New SplitContainer
        split.Dock = DockStyle.Fill
        split.FixedPanel = FixedPanel.Panel1
        Me.Controls.Add(split)
        AddHandler Me.Load, Sub(s, e) split.SplitterDistance = 220

        ' Toolbars registered as command bars, each on its own rows (items wrap to the width).
        m_bars = m_builder.BuildToolbars(If(catalog, "GxCommandBars", "MxCommandBars"))
        For i As Integer = m_bars.Count - 1 To 0 Step -1
            Dim strip As ToolStrip = CType(m_bars(i).View, ToolStrip)
            strip.Dock = DockStyle.Top
            strip.LayoutStyle = ToolStripLayoutStyle.Flow
            strip.GripStyle = ToolStripGripStyle.Hidden
            Me.Controls.Add(strip)
        Next

        Dim menu As New MenuStrip
        menu.Dock = DockStyle.Top
        Me.Controls.Add(menu)
        Me.MainMenuStrip = menu

        Dim status As New StatusStrip
        m_status.Spring = True
        m_status.Text = " "
        m_status.TextAlign = ContentAlignment.MiddleLeft
        m_error.ForeColor = Color.DarkRed
        status.Items.Add(m_status)
        status.Items.Add(m_error)
        Me.Controls.Add(status)

        ' Menus: Commands (every class registered as a command), Editor (ArcMap).
        Dim cmds As BarItem = m_builder.BuildCommandsMenu("Commands", If(catalog, "GxCommands", "MxCommands"))
        menu.Items.Add(CType(cmds.View, ToolStripItem))
        If m_editor IsNot Nothing Then menu.Items.Add(EditorMenu())

        If catalog Then
            ' The catalog tree: the opened workspace, selected; its contents beside it.
            Dim tree As New ListBox
            tree.Dock = DockStyle.Fill
            tree.Items.Add(workspace.PathName)
            tree.SelectedIndex = 0
            split.Panel1.Controls.Add(tree)
            Dim contents As New ListBox
            contents.Dock = DockStyle.Fill
            Dim pNames As IEnumDatasetName = workspace.DatasetNames(esriDatasetType.esriDTFeatureDataset)
            Dim pName As IDatasetName = pNames.Next()
            Do While pName IsNot Nothing
                contents.Items.Add(pName.Name)
                Dim pSubsets As IEnumDatasetName = pName.SubsetNames
                Dim pSubset As IDatasetName = pSubsets.Next()
                Do While pSubset IsNot Nothing
                    contents.Items.Add("    " & pSubset.Name)
                    pSubset = pSubsets.Next()
                Loop
                pName = pNames.Next()
            Loop
            For Each dt As esriDatasetType In New esriDatasetType() {esriDatasetType.esriDTFeatureClass, esriDatasetType.esriDTTable}
                Dim pEnum As IEnumDataset = workspace.Datasets(dt)
                Dim pDataset As IDataset = pEnum.Next()
                Do While pDataset IsNot Nothing
                    contents.Items.Add(pDataset.Name)
                    pDataset = pEnum.Next()
                Loop
            Next
            split.Panel2.Controls.Add(contents)
        Else
            ' The table of contents: the workspace (its source view), then the layers.
            Dim pDoc As IMxDocument = CType(m_app.Document, IMxDocument)
            m_layers = New ListBox
            m_layers.Name = "Layers"
            m_layers.Dock = DockStyle.Fill
            m_layers.DisplayMember = "Name"
            m_layers.Items.Add(workspace)
            Dim pEnum As IEnumLayer = pDoc.FocusMap.Layers(Nothing, True)
            Dim pLayer As ILayer = pEnum.Next()
            Do While pLayer IsNot Nothing
                m_layers.Items.Add(pLayer)
                pLayer = pEnum.Next()
            Loop
            AddHandler m_layers.SelectedIndexChanged, AddressOf LayerSelected
            split.Panel1.Controls.Add(m_layers)
            m_map = New MapPanel(m_app, pDoc.FocusMap)
            m_map.Dock = DockStyle.Fill
            AddHandler m_map.ToolFailed, Sub(ex) ReportError("Current tool", ex)
            split.Panel2.Controls.Add(m_map)
        End If

        m_timer.Interval = 500
        AddHandler m_timer.Tick, AddressOf Poll
        m_timer.Start()
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        m_timer.Stop()
        MyBase.OnFormClosed(e)
    End Sub

    ''' <summary>The host's idle work: poll the commands and the status bar, redraw the map.</summary>
    Private Sub Poll(ByVal sender As Object, ByVal e As EventArgs)
        EnableFormsLeftDisabled()
        m_builder.Poll()
        Try
            Dim s As String = m_app.StatusBar.Message(0)
            If String.IsNullOrEmpty(s) Then s = " "
            If m_status.Text <> s Then m_status.Text = s
        Catch ex As Exception
        End Try
        If m_editor IsNot Nothing AndAlso m_editItems IsNot Nothing Then
            Try
                Dim bEditing As Boolean = m_editor.EditState <> esriEditState.esriStateNotEditing
                m_editItems(0).Enabled = Not bEditing
                m_editItems(1).Enabled = bEditing
                m_editItems(2).Enabled = bEditing
            Catch ex As Exception
            End Try
        End If
        If m_map IsNot Nothing Then m_map.Invalidate()
    End Sub

    ''' <summary>A modal dialog that the add-in hides (rather than closes) leaves the forms under it
    ''' disabled under Mono: each open form comes back once no modal dialog opened after it is shown.</summary>
    Private Shared Sub EnableFormsLeftDisabled()
        Dim lForms As New List(Of Form)
        For Each f As Form In Application.OpenForms
            lForms.Add(f)
        Next
        Dim bModalAbove As Boolean = False
        For i As Integer = lForms.Count - 1 To 0 Step -1
            If Not bModalAbove AndAlso Not lForms(i).Enabled Then lForms(i).Enabled = True
            If lForms(i).Modal AndAlso lForms(i).Visible Then bModalAbove = True
        Next
    End Sub

    ''' <summary>Selecting a layer or the workspace in the list makes it the document's selected item.</summary>
    Private Sub LayerSelected(ByVal sender As Object, ByVal e As EventArgs)
        Try
            CType(m_app.Document, MxDocument).SelectedItem = m_layers.SelectedItem
        Catch ex As Exception
            ReportError("Selected layer", ex)
        End Try
    End Sub

    ''' <summary>Editor > Start Editing (the opened workspace), Save Edits, Stop Editing.</summary>
    Private Function EditorMenu() As ToolStripMenuItem
        Dim menu As New ToolStripMenuItem("Editor")
        Dim start As New ToolStripMenuItem("Start Editing", Nothing, Sub(s, e) EditorCall("Start Editing", Sub() m_editor.StartEditing(m_workspace)))
        Dim save As New ToolStripMenuItem("Save Edits", Nothing, Sub(s, e) EditorCall("Save Edits", AddressOf SaveEdits))
        Dim [stop] As New ToolStripMenuItem("Stop Editing", Nothing, Sub(s, e) EditorCall("Stop Editing", AddressOf StopEditing))
        m_editItems = New ToolStripMenuItem() {start, save, [stop]}
        menu.DropDownItems.AddRange(m_editItems)
        ' Task: what the editor does with a finished sketch.
        Dim task As New ToolStripMenuItem("Task")
        For Each sTask As String In New String() {"Create New Feature", "Cut Polygon Features"}
            Dim sName As String = sTask
            Dim item As New ToolStripMenuItem(sName, Nothing, Sub(s, e) EditorCall("Task", Sub() CType(m_editor, ESRI.ArcGIS.Editor.Editor).CurrentTaskName = sName))
            task.DropDownItems.Add(item)
        Next
        AddHandler task.DropDownOpening, Sub()
                                             For Each item As ToolStripMenuItem In task.DropDownItems
                                                 item.Checked = (item.Text = CType(m_editor, ESRI.ArcGIS.Editor.Editor).CurrentTaskName)
                                             Next
                                         End Sub
        menu.DropDownItems.Add(New ToolStripSeparator())
        menu.DropDownItems.Add(task)
        Return menu
    End Function

    Private Sub EditorCall(ByVal what As String, ByVal action As Action)
        Try
            action()
        Catch ex As Exception
            ReportError(what, ex)
        End Try
        If m_map IsNot Nothing Then m_map.Invalidate()
    End Sub

    ''' <summary>Saves the session's edits and goes on editing.</summary>
    Private Sub SaveEdits()
        CType(m_editor, ESRI.ArcGIS.Editor.Editor).SaveEdits()
    End Sub

    ''' <summary>Stops editing, asking first whether to save the edits, as the host does.</summary>
    Private Sub StopEditing()
        Select Case MessageBox.Show(Me, "Do you want to save your edits?", "Stop Editing", MessageBoxButtons.YesNoCancel)
            Case DialogResult.Yes
                m_editor.StopEditing(True)
            Case DialogResult.No
                m_editor.StopEditing(False)
        End Select
    End Sub

    ''' <summary>Shows a failure on the status bar and writes it to the error output (a failure
    ''' repeated at once, as a tool failing on every mouse move, is written once).</summary>
    Public Sub ReportError(ByVal what As String, ByVal ex As Exception)
        Dim s As String = what & ": " & CommandBarBuilder.Describe(ex)
        Dim sDetail As String = ex.ToString()
        If sDetail = m_lastError Then Return
        m_lastError = sDetail
        m_error.Text = s
        Console.Error.WriteLine(s)
        Console.Error.WriteLine(sDetail)
    End Sub
End Class
