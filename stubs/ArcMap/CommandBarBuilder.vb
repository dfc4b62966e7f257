' The host stand-in program: builds the add-in's toolbars and menus from their definitions, as
' the host does, and polls their commands' Enabled, Checked and Caption.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI

''' <summary>One toolbar, menu or command on a bar: what the definition named, what the host made
''' of it, and its on-screen item.</summary>
Public Class BarItem
    ''' <summary>The ProgID (or CLSID) the definition gave.</summary>
    Public Property ID() As String
    Public Property SubType() As Integer
    ''' <summary>True when the definition starts a new group here (a separator goes before it).</summary>
    Public Property Group() As Boolean
    ''' <summary>The caption read from the command or menu; Nothing when the item failed.</summary>
    Public Property Caption() As String
    ''' <summary>The command item the application's CommandBars handed back (commands only).</summary>
    Public Property CommandItem() As ICommandItem
    ''' <summary>The command (commands only).</summary>
    Public Property Command() As ICommand
    ''' <summary>The menu or toolbar definition (menus and toolbars only).</summary>
    Public Property Definition() As Object
    ''' <summary>An IToolControl's window, shown on the bar in the command's place.</summary>
    Public Property Control() As Control
    ''' <summary>The menu's or toolbar's items.</summary>
    Public ReadOnly Property Items() As New List(Of BarItem)
    ''' <summary>The on-screen item (a ToolStripItem); the toolbar's ToolStrip for a toolbar.</summary>
    Public Property View() As Object
    ''' <summary>Why the item could not be made; Nothing when it was.</summary>
    Public Property [Error]() As Exception
End Class

''' <summary>The host's part of the item definitions IToolBarDef and IMenuDef fill in.</summary>
Friend Class ItemDef
    Implements IItemDef
    Public Property ID() As String Implements IItemDef.ID
    Public Property SubType() As Integer Implements IItemDef.SubType
    Public Property Group() As Boolean Implements IItemDef.Group
End Class

''' <summary>Shows an IToolControl's window on a bar at the window's own size.</summary>
Friend Class ControlHost
    Inherits ToolStripControlHost

    Public Sub New(ByVal c As Control)
        MyBase.New(c)
        AddHandler c.SizeChanged, Sub(sender, e) If Me.Owner IsNot Nothing Then Me.Owner.PerformLayout()
    End Sub

    Public Overrides Function GetPreferredSize(ByVal constrainingSize As Size) As Size
        Return Me.Control.Size
    End Function
End Class

''' <summary>Handed to an IToolControl when its control gets the focus.</summary>
Friend Class CompletionNotify
    Implements ICompletionNotify

    ''' <summary>The control's input is complete: the focus goes back to the map.</summary>
    Public Sub SetComplete() Implements ICompletionNotify.SetComplete
        If Form.ActiveForm IsNot Nothing Then Form.ActiveForm.ActiveControl = Nothing
    End Sub
End Class

''' <summary>
''' Builds toolbars (IToolBarDef) and menus (IMenuDef, BaseMenu) of the add-in for one
''' application. Commands come from the application's CommandBars by ProgID and subtype, so the
''' add-in's own CommandBars.Find calls get the same instances; menus are created from their
''' class and become drop-down menus; an IToolControl's window is shown as its control.
''' </summary>
Public Class CommandBarBuilder
    Private ReadOnly m_app As IApplication
    Private ReadOnly m_registry As AddInRegistry
    Private ReadOnly m_all As New List(Of BarItem)

    ''' <summary>Raised when a command's OnClick (or becoming the current tool) throws.</summary>
    Public Event CommandFailed(ByVal item As BarItem, ByVal ex As Exception)

    Public Sub New(ByVal app As IApplication, ByVal registry As AddInRegistry)
        m_app = app
        m_registry = registry
    End Sub

    ''' <summary>A toolbar for each IToolBarDef registered in the category (MxCommandBars or GxCommandBars).</summary>
    Public Function BuildToolbars(ByVal category As String) As List(Of BarItem)
        Dim bars As New List(Of BarItem)
        For Each t As Type In m_registry.TypesIn(category)
            If GetType(IToolBarDef).IsAssignableFrom(t) Then bars.Add(BuildToolbar(t))
        Next
        Return bars
    End Function

    ''' <summary>A ToolStrip with the toolbar definition's items in order.</summary>
    Public Function BuildToolbar(ByVal t As Type) As BarItem
        Dim bar As New BarItem
        bar.ID = HostClasses.ProgID(t)
        Dim strip As New ToolStrip
        strip.GripStyle = ToolStripGripStyle.Visible
        bar.View = strip
        Try
            Dim pDef As IToolBarDef = CType(Activator.CreateInstance(t), IToolBarDef)
            bar.Definition = pDef
            bar.Caption = pDef.Caption
            strip.Name = pDef.Name
            strip.Text = pDef.Caption
            For i As Integer = 0 To pDef.ItemCount - 1
                Dim d As New ItemDef
                pDef.GetItemInfo(i, d)
                Dim item As BarItem = BuildItem(d, True)
                bar.Items.Add(item)
                If d.Group AndAlso strip.Items.Count > 0 Then strip.Items.Add(New ToolStripSeparator)
                strip.Items.Add(CType(item.View, ToolStripItem))
            Next
        Catch ex As Exception
            bar.Error = ex
            strip.Items.Add(New ToolStripLabel(bar.ID & ": " & Describe(ex)))
        End Try
        Return bar
    End Function

    ''' <summary>A menu item for every class registered in a commands category (MxCommands or
    ''' GxCommands), one per subtype for an ICommandSubType class.</summary>
    Public Function BuildCommandsMenu(ByVal caption As String, ByVal category As String) As BarItem
        Dim menu As New BarItem
        menu.Caption = caption
        Dim view As New ToolStripMenuItem(caption)
        menu.View = view
        For Each t As Type In m_registry.TypesIn(category)
            Dim nSub As Integer = 0
            If GetType(ICommandSubType).IsAssignableFrom(t) Then
                Try
                    nSub = CType(Activator.CreateInstance(t), ICommandSubType).GetCount()
                Catch ex As Exception
                    nSub = 0
                End Try
            End If
            Dim nFrom As Integer = If(nSub > 0, 1, 0)
            For s As Integer = nFrom To nSub
                Dim d As New ItemDef
                d.ID = HostClasses.ProgID(t)
                d.SubType = s
                Dim item As BarItem = BuildItem(d, False)
                menu.Items.Add(item)
                view.DropDownItems.Add(CType(item.View, ToolStripItem))
            Next
        Next
        Return menu
    End Function

    Private Sub FillMenu(ByVal menu As BarItem, ByVal pDef As IMenuDef, ByVal items As ToolStripItemCollection)
        menu.Caption = pDef.Caption
        For i As Integer = 0 To pDef.ItemCount - 1
            Dim d As New ItemDef
            pDef.GetItemInfo(i, d)
            Dim item As BarItem = BuildItem(d, False)
            menu.Items.Add(item)
            If d.Group AndAlso items.Count > 0 Then items.Add(New ToolStripSeparator)
            items.Add(CType(item.View, ToolStripItem))
        Next
    End Sub

    ''' <summary>The item an item definition names: a drop-down menu for a menu class, the control
    ''' for an IToolControl on a toolbar, else a button (toolbar) or menu item (menu).</summary>
    Private Function BuildItem(ByVal d As ItemDef, ByVal onToolbar As Boolean) As BarItem
        Dim item As New BarItem
        item.ID = d.ID
        item.SubType = d.SubType
        item.Group = d.Group
        m_all.Add(item)
        Try
            Dim t As Type = m_registry.TypeOfID(d.ID)
            If t IsNot Nothing AndAlso GetType(IMenuDef).IsAssignableFrom(t) Then
                Dim pMenu As IMenuDef = CType(Activator.CreateInstance(t), IMenuDef)
                item.Definition = pMenu
                Dim drop As ToolStripDropDownItem
                If onToolbar Then drop = New ToolStripDropDownButton Else drop = New ToolStripMenuItem
                item.View = drop
                FillMenu(item, pMenu, drop.DropDownItems)
                drop.Text = item.Caption
                Return item
            End If

            Dim pUID As New UID
            pUID.Value = d.ID
            pUID.SubType = d.SubType
            Dim pCmdItem As ICommandItem = m_app.Document.CommandBars.Find(pUID, False, False)
            If pCmdItem Is Nothing OrElse pCmdItem.Command Is Nothing Then
                Throw New InvalidOperationException("The application's CommandBars found no command " & d.ID)
            End If
            item.CommandItem = pCmdItem
            item.Command = pCmdItem.Command
            item.Caption = item.Command.Caption
            Dim pControl As IToolControl = TryCast(item.Command, IToolControl)
            If onToolbar AndAlso pControl IsNot Nothing Then
                Dim c As Control = Control.FromHandle(New IntPtr(pControl.hWnd))
                If c Is Nothing Then Throw New InvalidOperationException(d.ID & ".hWnd is no window of this process")
                item.Control = c
                ' The control keeps the size its designer gave it.
                Dim host As New ControlHost(c)
                host.ToolTipText = item.Caption
                AddHandler c.Enter, Sub(sender, e) pControl.OnFocus(New CompletionNotify)
                item.View = host
            Else
                Dim view As ToolStripItem
                If onToolbar Then
                    view = New ToolStripButton(item.Caption)
                Else
                    view = New ToolStripMenuItem(item.Caption)
                End If
                view.ToolTipText = item.Command.Tooltip
                AddHandler view.Click, Sub(sender, e) Click(item)
                item.View = view
            End If
        Catch ex As Exception
            item.Error = ex
            Dim view As ToolStripItem
            If onToolbar Then view = New ToolStripLabel(d.ID & " (failed)") Else view = New ToolStripMenuItem(d.ID & " (failed)")
            view.ToolTipText = Describe(ex)
            view.Enabled = False
            item.View = view
        End Try
        Return item
    End Function

    ''' <summary>A click: a tool becomes the application's current tool, a command runs OnClick.</summary>
    Public Sub Click(ByVal item As BarItem)
        Try
            If Not item.Command.Enabled Then Return
            If TypeOf item.Command Is ITool Then
                m_app.CurrentTool = item.CommandItem
            Else
                item.Command.OnClick()
            End If
        Catch ex As Exception
            RaiseEvent CommandFailed(item, ex)
        End Try
    End Sub

    ''' <summary>Reads every command's Enabled, Checked and Caption (and each menu's Caption) into
    ''' its item, as the host does while idle. A getter that throws disables its item.</summary>
    Public Sub Poll()
        Dim pCurrent As ICommandItem = m_app.CurrentTool
        For Each item As BarItem In m_all
            Dim view As ToolStripItem = TryCast(item.View, ToolStripItem)
            If view Is Nothing OrElse item.Error IsNot Nothing Then Continue For
            Try
                If item.Command Is Nothing Then
                    Dim pMenu As IMenuDef = TryCast(item.Definition, IMenuDef)
                    If pMenu IsNot Nothing Then SetText(view, pMenu.Caption)
                    Continue For
                End If
                Dim bEnabled As Boolean = item.Command.Enabled
                Dim bChecked As Boolean = item.Command.Checked OrElse (pCurrent IsNot Nothing AndAlso pCurrent Is item.CommandItem)
                Dim sCaption As String = item.Command.Caption
                item.Caption = sCaption
                If view.Enabled <> bEnabled Then view.Enabled = bEnabled
                If TypeOf view Is ToolStripButton Then
                    Dim b As ToolStripButton = CType(view, ToolStripButton)
                    If b.Checked <> bChecked Then b.Checked = bChecked
                    SetText(view, sCaption)
                ElseIf TypeOf view Is ToolStripMenuItem Then
                    Dim m As ToolStripMenuItem = CType(view, ToolStripMenuItem)
                    If m.Checked <> bChecked Then m.Checked = bChecked
                    SetText(view, sCaption)
                Else
                    view.ToolTipText = sCaption
                End If
            Catch ex As Exception
                If view.Enabled Then view.Enabled = False
            End Try
        Next
    End Sub

    Private Shared Sub SetText(ByVal view As ToolStripItem, ByVal s As String)
        If Not String.Equals(view.Text, s) Then view.Text = s
    End Sub

    ''' <summary>The exception's message, with the innermost cause of a reflection call.</summary>
    Public Shared Function Describe(ByVal ex As Exception) As String
        Do While TypeOf ex Is Reflection.TargetInvocationException AndAlso ex.InnerException IsNot Nothing
            ex = ex.InnerException
        Loop
        Return ex.GetType().Name & ": " & ex.Message
    End Function
End Class
