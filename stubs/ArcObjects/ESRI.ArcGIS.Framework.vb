' Stand-in for the ArcGIS host's ESRI.ArcGIS.Framework library (not the host's code).
Namespace ESRI.ArcGIS.Framework

    ''' <summary>The host application (ArcMap or ArcCatalog) a command is created in.</summary>
    Public Interface IApplication
        ReadOnly Property Document() As IDocument
        ReadOnly Property StatusBar() As IStatusBar
        Property CurrentTool() As ICommandItem
        ReadOnly Property hWnd() As Integer
        Function FindExtensionByCLSID(ByVal extensionCLSID As ESRI.ArcGIS.esriSystem.IUID) As ESRI.ArcGIS.esriSystem.IExtension
        Function FindExtensionByName(ByVal extensionName As String) As ESRI.ArcGIS.esriSystem.IExtension
    End Interface

    ''' <summary>The application's document; holds the command bars.</summary>
    Public Interface IDocument
        ReadOnly Property CommandBars() As ICommandBars
    End Interface

    Public Interface IStatusBar
        Property Message(ByVal pane As Integer) As String
    End Interface

    Public Interface ICommandItem
        ReadOnly Property Command() As ESRI.ArcGIS.SystemUI.ICommand
        Sub Execute()
    End Interface

    Public Interface ICommandBar
        Function Add(ByVal identifier As Object, Optional ByVal index As Object = Nothing) As ICommandItem
        Function Popup(Optional ByVal x As Integer = 0, Optional ByVal y As Integer = 0) As ICommandItem
    End Interface

    Public Interface ICommandBars
        Function Find(ByVal identifier As Object, Optional ByVal noRecurse As Boolean = False, Optional ByVal noCreate As Boolean = False) As ICommandItem
        Function Create(ByVal name As String, ByVal barType As ESRI.ArcGIS.SystemUI.esriCmdBarType) As ICommandBar
    End Interface

    Public Interface INumberDialog
        ReadOnly Property Value() As Double
        Function DoModal(ByVal title As String, ByVal defaultValue As Double, ByVal numDecimals As Integer, ByVal hWnd As Integer) As Boolean
    End Interface

    Public Interface IProgressDialog2
        Property Title() As String
        Property Description() As String
        Property CancelEnabled() As Boolean
        Sub HideDialog()
    End Interface

    Public Interface IProgressDialogFactory
        Function Create(ByVal trackCancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal hWnd As Integer) As ESRI.ArcGIS.esriSystem.IProgressor
    End Interface

    Public Interface IStepProgressor
        Inherits ESRI.ArcGIS.esriSystem.IProgressor
        Property MinRange() As Integer
        Property MaxRange() As Integer
        Property StepValue() As Integer
    End Interface

    ''' <summary>What the ArcMap and ArcCatalog applications share: status bar, current tool, the main
    ''' window's handle and the extensions registered with AddExtension.</summary>
    Public MustInherit Class HostApplication
        Implements IApplication

        Private ReadOnly m_extensions As New List(Of KeyValuePair(Of String(), Object))
        Private m_currentTool As ICommandItem

        ''' <summary>The handle of the window that plays the application's main window (the start
        ''' program sets it to its main form's handle). Until one is set, the application makes its
        ''' own main window, never shown, so that forms can be owned by it.</summary>
        Public Property MainWindowHandle() As Integer
            Get
                If m_mainWindowHandle = 0 Then
                    m_mainWindow = New Form
                    m_mainWindow.ShowInTaskbar = False
                    m_mainWindow.Text = Me.GetType().Namespace
                    m_mainWindowHandle = m_mainWindow.Handle.ToInt32()
                End If
                Return m_mainWindowHandle
            End Get
            Set(ByVal value As Integer)
                m_mainWindowHandle = value
            End Set
        End Property
        Private m_mainWindowHandle As Integer
        Private m_mainWindow As Form

        Public MustOverride ReadOnly Property Document() As IDocument Implements IApplication.Document

        Public ReadOnly Property StatusBar() As IStatusBar = New StatusBar Implements IApplication.StatusBar

        Public ReadOnly Property hWnd() As Integer Implements IApplication.hWnd
            Get
                Return MainWindowHandle
            End Get
        End Property

        ''' <summary>The active tool. Setting it asks the old tool to deactivate (a tool that refuses stays
        ''' current) and then clicks the new one.</summary>
        Public Property CurrentTool() As ICommandItem Implements IApplication.CurrentTool
            Get
                Return m_currentTool
            End Get
            Set(ByVal value As ICommandItem)
                If value Is m_currentTool Then Return
                If m_currentTool IsNot Nothing Then
                    Dim pOld As ESRI.ArcGIS.SystemUI.ITool = TryCast(m_currentTool.Command, ESRI.ArcGIS.SystemUI.ITool)
                    If pOld IsNot Nothing AndAlso Not pOld.Deactivate() Then Return
                End If
                m_currentTool = value
                If value IsNot Nothing AndAlso value.Command IsNot Nothing Then value.Command.OnClick()
            End Set
        End Property

        ''' <summary>Registers an extension under one or more ids (ProgID, "{CLSID}").</summary>
        Public Sub AddExtension(ByVal ext As Object, ByVal ParamArray ids() As String)
            If ext Is Nothing Then Throw New ArgumentNullException("ext")
            m_extensions.Add(New KeyValuePair(Of String(), Object)(If(ids, New String() {}), ext))
        End Sub

        ''' <summary>The extension one of whose ids equals the UID's value, ignoring case; Nothing if none.</summary>
        Public Function FindExtensionByCLSID(ByVal extensionCLSID As ESRI.ArcGIS.esriSystem.IUID) As ESRI.ArcGIS.esriSystem.IExtension Implements IApplication.FindExtensionByCLSID
            If extensionCLSID Is Nothing OrElse extensionCLSID.Value Is Nothing Then Return Nothing
            Dim sId As String = CStr(extensionCLSID.Value).Trim()
            For Each kv As KeyValuePair(Of String(), Object) In m_extensions
                For Each s As String In kv.Key
                    If String.Equals(s, sId, StringComparison.OrdinalIgnoreCase) Then Return TryCast(kv.Value, ESRI.ArcGIS.esriSystem.IExtension)
                Next
            Next
            Return Nothing
        End Function

        ''' <summary>The extension whose IExtension.Name equals the name; Nothing if none.</summary>
        Public Function FindExtensionByName(ByVal extensionName As String) As ESRI.ArcGIS.esriSystem.IExtension Implements IApplication.FindExtensionByName
            For Each kv As KeyValuePair(Of String(), Object) In m_extensions
                Dim pExt As ESRI.ArcGIS.esriSystem.IExtension = TryCast(kv.Value, ESRI.ArcGIS.esriSystem.IExtension)
                If pExt IsNot Nothing AndAlso String.Equals(pExt.Name, extensionName, StringComparison.OrdinalIgnoreCase) Then Return pExt
            Next
            Return Nothing
        End Function
    End Class

    ''' <summary>The status bar: the message shown in each pane.</summary>
    Public Class StatusBar
        Implements IStatusBar
        Private ReadOnly m_messages As New Dictionary(Of Integer, String)

        Public Property Message(ByVal pane As Integer) As String Implements IStatusBar.Message
            Get
                Dim s As String = Nothing
                If m_messages.TryGetValue(pane, s) Then Return s
                Return ""
            End Get
            Set(ByVal value As String)
                m_messages(pane) = value
            End Set
        End Property
    End Class

    ''' <summary>A command as the host holds it: one instance per (class, subtype), created with the
    ''' application as its hook.</summary>
    Public Class CommandItem
        Implements ICommandItem

        Private ReadOnly m_hook As Object

        Friend Sub New(ByVal command As ESRI.ArcGIS.SystemUI.ICommand, ByVal hook As Object, ByVal sID As String, ByVal lSubType As Integer)
            Me.Command = command
            m_hook = hook
            ID = sID
            SubType = lSubType
        End Sub

        ''' <summary>The ProgID or CLSID the command was asked for by.</summary>
        Public ReadOnly Property ID() As String
        Public ReadOnly Property SubType() As Integer

        Public ReadOnly Property Command() As ESRI.ArcGIS.SystemUI.ICommand Implements ICommandItem.Command

        Public ReadOnly Property Name() As String
            Get
                Return Me.Command.Name
            End Get
        End Property

        ''' <summary>Runs the command: a tool becomes the application's current tool (which clicks it),
        ''' any other command is clicked.</summary>
        Public Sub Execute() Implements ICommandItem.Execute
            Dim pApp As IApplication = TryCast(m_hook, IApplication)
            If TypeOf Me.Command Is ESRI.ArcGIS.SystemUI.ITool AndAlso pApp IsNot Nothing Then
                pApp.CurrentTool = Me
            Else
                Me.Command.OnClick()
            End If
        End Sub
    End Class

    ''' <summary>A command bar (toolbar, menu or shortcut menu): its items in order. Popup shows a
    ''' shortcut menu at the mouse and runs the item picked.</summary>
    Public Class CommandBar
        Implements ICommandBar, ICommandItem

        Private ReadOnly m_owner As CommandBars
        Private ReadOnly m_items As New List(Of ICommandItem)

        Friend Sub New(ByVal owner As CommandBars, ByVal sName As String, ByVal eType As ESRI.ArcGIS.SystemUI.esriCmdBarType)
            m_owner = owner
            Name = sName
            Caption = sName
            BarType = eType
        End Sub

        ''' <summary>A toolbar or menu made from its definition (IToolBarDef or IMenuDef).</summary>
        Friend Sub New(ByVal owner As CommandBars, ByVal definition As Object)
            m_owner = owner
            Me.Definition = definition
            Dim pToolBar As ESRI.ArcGIS.SystemUI.IToolBarDef = TryCast(definition, ESRI.ArcGIS.SystemUI.IToolBarDef)
            Dim pMenu As ESRI.ArcGIS.SystemUI.IMenuDef = TryCast(definition, ESRI.ArcGIS.SystemUI.IMenuDef)
            If pToolBar IsNot Nothing Then
                Name = pToolBar.Name
                Caption = pToolBar.Caption
            Else
                Name = pMenu.Name
                Caption = pMenu.Caption
            End If
        End Sub

        ''' <summary>Fills a bar made from a definition with the definition's items.</summary>
        Friend Sub AddDefinedItems()
            For Each pDef As ItemDef In ItemDef.ItemsOf(Definition)
                Dim pUID As New ESRI.ArcGIS.esriSystem.UID
                pUID.Value = pDef.ID
                pUID.SubType = pDef.SubType
                Dim pItem As ICommandItem = Add(pUID)
                ' The host shows a tool control's window on the bar, so it asks for the window
                ' (hWnd) when the bar is made.
                Dim pControl As ESRI.ArcGIS.SystemUI.IToolControl = If(pItem Is Nothing, Nothing, TryCast(pItem.Command, ESRI.ArcGIS.SystemUI.IToolControl))
                If pControl IsNot Nothing Then
                    Dim hWnd As Integer = pControl.hWnd
                End If
            Next
        End Sub

        Public ReadOnly Property Name() As String
        Public ReadOnly Property Caption() As String
        Public ReadOnly Property BarType() As ESRI.ArcGIS.SystemUI.esriCmdBarType
        ''' <summary>The IToolBarDef or IMenuDef the bar was made from; Nothing for a bar made with Create.</summary>
        Public ReadOnly Property Definition() As Object

        ''' <summary>A bar is not a command: as an item (a menu on a menu) it has none.</summary>
        Public ReadOnly Property Command() As ESRI.ArcGIS.SystemUI.ICommand Implements ICommandItem.Command
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>Running an item that is a menu drops the menu down.</summary>
        Public Sub Execute() Implements ICommandItem.Execute
            Popup()
        End Sub

        ''' <summary>The items, in order (a copy).</summary>
        Public ReadOnly Property Items() As List(Of ICommandItem)
            Get
                Return New List(Of ICommandItem)(m_items)
            End Get
        End Property

        ''' <summary>Adds the command identified (a UID or a ProgID) at index (the end when missing);
        ''' Nothing when no class has that identifier.</summary>
        Public Function Add(ByVal identifier As Object, Optional ByVal index As Object = Nothing) As ICommandItem Implements ICommandBar.Add
            Dim pItem As ICommandItem = m_owner.Find(identifier, False, False)
            If pItem Is Nothing Then Return Nothing
            If index Is Nothing OrElse CInt(index) < 0 OrElse CInt(index) > m_items.Count Then
                m_items.Add(pItem)
            Else
                m_items.Insert(CInt(index), pItem)
            End If
            Return pItem
        End Function

        ''' <summary>Shows the bar as a shortcut menu at the mouse position (x, y are ignored, as the
        ''' host does for 0, 0): a small borderless modal window with a button per item (named after
        ''' the command). The item clicked is run and returned; Nothing when the menu is closed.</summary>
        Public Function Popup(Optional ByVal x As Integer = 0, Optional ByVal y As Integer = 0) As ICommandItem Implements ICommandBar.Popup
            Dim pChosen As ICommandItem = Nothing
            Using frm As New Form
                frm.Text = Caption
                frm.ShowInTaskbar = False
                frm.FormBorderStyle = FormBorderStyle.FixedToolWindow
                frm.StartPosition = FormStartPosition.Manual
                frm.Location = Cursor.Position
                frm.KeyPreview = True
                AddHandler frm.KeyDown, Sub(s, e) If e.KeyCode = Keys.Escape Then frm.DialogResult = DialogResult.Cancel
                Dim iTop As Integer = 0
                For Each pItem As ICommandItem In m_items
                    Dim pCmd As ESRI.ArcGIS.SystemUI.ICommand = pItem.Command
                    Dim btn As New Button
                    btn.FlatStyle = FlatStyle.Flat
                    btn.TextAlign = ContentAlignment.MiddleLeft
                    btn.SetBounds(0, iTop, 200, 22)
                    If pCmd Is Nothing Then
                        btn.Text = CType(pItem, CommandBar).Caption & " >"
                        btn.Name = CType(pItem, CommandBar).Name
                    Else
                        btn.Text = If(pCmd.Checked, "* ", "") & If(pCmd.Caption, pCmd.Name)
                        btn.Name = pCmd.Name
                        btn.Enabled = pCmd.Enabled
                    End If
                    Dim pThis As ICommandItem = pItem
                    AddHandler btn.Click, Sub()
                                              pChosen = pThis
                                              frm.DialogResult = DialogResult.OK
                                          End Sub
                    frm.Controls.Add(btn)
                    iTop += 22
                Next
                frm.ClientSize = New Size(200, Math.Max(iTop, 22))
                If frm.ShowDialog() <> DialogResult.OK Then pChosen = Nothing
            End Using
            If pChosen IsNot Nothing Then pChosen.Execute()
            Return pChosen
        End Function
    End Class

    ''' <summary>
    ''' The application's command bars: the commands created so far (one per class and subtype, made
    ''' with New, SetSubType for a subtype, then OnCreate(hook)) and the bars made with Create.
    ''' </summary>
    Public Class CommandBars
        Implements ICommandBars

        Private ReadOnly m_hook As Object
        Private ReadOnly m_commandCategory As String
        Private ReadOnly m_barCategory As String
        Private ReadOnly m_items As New Dictionary(Of String, ICommandItem)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly m_order As New List(Of CommandItem)
        Private m_loadedRegistered As Boolean

        ''' <summary>hook is the application the commands are created for; the categories name the
        ''' registered commands and command bars it loads (MxCommands/MxCommandBars for ArcMap,
        ''' GxCommands/GxCommandBars for ArcCatalog).</summary>
        Public Sub New(ByVal hook As Object, ByVal commandCategory As String, ByVal barCategory As String)
            m_hook = hook
            m_commandCategory = commandCategory
            m_barCategory = barCategory
        End Sub

        ''' <summary>
        ''' Finds a command by UID (Value a ProgID or "{CLSID}", and SubType) or by its ICommand.Name.
        ''' A UID's command is created when it does not exist yet (unless noCreate). A name is looked for
        ''' among the commands created, then among those of the registered command bars and commands
        ''' (created as the host does when it starts). Nothing when not found.
        ''' </summary>
        Public Function Find(ByVal identifier As Object, Optional ByVal noRecurse As Boolean = False, Optional ByVal noCreate As Boolean = False) As ICommandItem Implements ICommandBars.Find
            If identifier Is Nothing Then Throw New ArgumentNullException("identifier")
            Dim pUID As ESRI.ArcGIS.esriSystem.IUID = TryCast(identifier, ESRI.ArcGIS.esriSystem.IUID)
            If pUID IsNot Nothing Then
                If pUID.Value Is Nothing Then Return Nothing
                Return FindByID(CStr(pUID.Value), pUID.SubType, noCreate)
            End If
            Dim sName As String = CStr(identifier)
            Dim pFound As CommandItem = FindByName(sName)
            If pFound Is Nothing AndAlso Not noCreate Then
                LoadRegistered()
                pFound = FindByName(sName)
            End If
            Return pFound
        End Function

        Private Function FindByName(ByVal sName As String) As CommandItem
            For Each pItem As CommandItem In m_order
                If String.Equals(pItem.Command.Name, sName, StringComparison.OrdinalIgnoreCase) Then Return pItem
            Next
            Return Nothing
        End Function

        Private Function FindByID(ByVal sID As String, ByVal lSubType As Integer, ByVal noCreate As Boolean) As ICommandItem
            Dim tClass As Type = HostClasses.Resolve(sID)
            If tClass Is Nothing Then Return Nothing
            Dim bBar As Boolean = GetType(ESRI.ArcGIS.SystemUI.IMenuDef).IsAssignableFrom(tClass) OrElse GetType(ESRI.ArcGIS.SystemUI.IToolBarDef).IsAssignableFrom(tClass)
            If Not bBar AndAlso Not GetType(ESRI.ArcGIS.SystemUI.ICommand).IsAssignableFrom(tClass) Then Return Nothing
            Dim sKey As String = tClass.FullName & "|" & lSubType
            Dim pFound As ICommandItem = Nothing
            If m_items.TryGetValue(sKey, pFound) Then Return pFound
            If noCreate Then Return Nothing
            If bBar Then
                ' A menu or toolbar named as an item: the bar made from its definition.
                Dim pBar As New CommandBar(Me, Activator.CreateInstance(tClass))
                m_items.Add(sKey, pBar)
                pBar.AddDefinedItems()
                Return pBar
            End If
            Dim pCommand As ESRI.ArcGIS.SystemUI.ICommand = CType(Activator.CreateInstance(tClass), ESRI.ArcGIS.SystemUI.ICommand)
            Dim pSubType As ESRI.ArcGIS.SystemUI.ICommandSubType = TryCast(pCommand, ESRI.ArcGIS.SystemUI.ICommandSubType)
            If pSubType IsNot Nothing AndAlso lSubType <> 0 Then pSubType.SetSubType(lSubType)
            Dim pItem As New CommandItem(pCommand, m_hook, sID, lSubType)
            m_items.Add(sKey, pItem)
            m_order.Add(pItem)
            pCommand.OnCreate(m_hook)
            Return pItem
        End Function

        ''' <summary>Creates the commands of every registered command bar (toolbar or menu items) and
        ''' every registered command, once.</summary>
        Private Sub LoadRegistered()
            If m_loadedRegistered Then Return
            m_loadedRegistered = True
            For Each tBar As Type In ESRI.ArcGIS.ADF.CATIDs.ComponentCategories.RegisteredTypes(m_barCategory)
                FindByID("{" & tBar.GUID.ToString() & "}", 0, False)
            Next
            For Each tCommand As Type In ESRI.ArcGIS.ADF.CATIDs.ComponentCategories.RegisteredTypes(m_commandCategory)
                If TypeOf Activator.CreateInstance(tCommand) Is ESRI.ArcGIS.SystemUI.ICommandSubType Then
                    Dim pCount As ESRI.ArcGIS.SystemUI.ICommandSubType = CType(Activator.CreateInstance(tCommand), ESRI.ArcGIS.SystemUI.ICommandSubType)
                    For i As Integer = 1 To pCount.GetCount()
                        FindByID("{" & tCommand.GUID.ToString() & "}", i, False)
                    Next
                Else
                    FindByID("{" & tCommand.GUID.ToString() & "}", 0, False)
                End If
            Next
        End Sub

        ''' <summary>Creates a new, empty command bar of the given type.</summary>
        Public Function Create(ByVal name As String, ByVal barType As ESRI.ArcGIS.SystemUI.esriCmdBarType) As ICommandBar Implements ICommandBars.Create
            Return New CommandBar(Me, name, barType)
        End Function
    End Class

    ''' <summary>One item of a toolbar or menu definition, as its GetItemInfo fills it.</summary>
    Public Class ItemDef
        Implements ESRI.ArcGIS.SystemUI.IItemDef
        Public Property ID() As String Implements ESRI.ArcGIS.SystemUI.IItemDef.ID
        Public Property SubType() As Integer Implements ESRI.ArcGIS.SystemUI.IItemDef.SubType
        Public Property Group() As Boolean Implements ESRI.ArcGIS.SystemUI.IItemDef.Group

        ''' <summary>The items of an IToolBarDef or IMenuDef, in order.</summary>
        Public Shared Function ItemsOf(ByVal barDef As Object) As List(Of ItemDef)
            Dim lItems As New List(Of ItemDef)
            Dim pToolBar As ESRI.ArcGIS.SystemUI.IToolBarDef = TryCast(barDef, ESRI.ArcGIS.SystemUI.IToolBarDef)
            Dim pMenu As ESRI.ArcGIS.SystemUI.IMenuDef = TryCast(barDef, ESRI.ArcGIS.SystemUI.IMenuDef)
            Dim lCount As Integer
            If pToolBar IsNot Nothing Then
                lCount = pToolBar.ItemCount
            ElseIf pMenu IsNot Nothing Then
                lCount = pMenu.ItemCount
            Else
                Throw New ArgumentException("Neither a toolbar nor a menu definition.", "barDef")
            End If
            For i As Integer = 0 To lCount - 1
                Dim pItem As New ItemDef
                If pToolBar IsNot Nothing Then pToolBar.GetItemInfo(i, pItem) Else pMenu.GetItemInfo(i, pItem)
                lItems.Add(pItem)
            Next
            Return lItems
        End Function
    End Class

    ''' <summary>Finds the classes the host can create: those of the stand-in and of the loaded
    ''' assemblies that reference it, by ProgID (the ProgId attribute, else the class's full name) or
    ''' by "{CLSID}" (the class's Guid).</summary>
    Public NotInheritable Class HostClasses
        Private Sub New()
        End Sub

        ''' <summary>The creatable classes (public, concrete, with a parameterless constructor).</summary>
        Public Shared Function All() As List(Of Type)
            Dim lTypes As New List(Of Type)
            Dim asmStandIn As Reflection.Assembly = GetType(HostClasses).Assembly
            Dim sStandIn As String = asmStandIn.GetName().Name
            For Each asm As Reflection.Assembly In AppDomain.CurrentDomain.GetAssemblies()
                If asm.IsDynamic Then Continue For
                If asm IsNot asmStandIn AndAlso Not Array.Exists(asm.GetReferencedAssemblies(), Function(n) n.Name = sStandIn) Then Continue For
                Dim aTypes() As Type
                Try
                    aTypes = asm.GetTypes()
                Catch ex As Reflection.ReflectionTypeLoadException
                    aTypes = ex.Types
                End Try
                For Each t As Type In aTypes
                    If t Is Nothing OrElse Not t.IsClass OrElse t.IsAbstract OrElse Not t.IsPublic Then Continue For
                    If t.GetConstructor(Type.EmptyTypes) Is Nothing Then Continue For
                    lTypes.Add(t)
                Next
            Next
            Return lTypes
        End Function

        ''' <summary>The class a ProgID or "{CLSID}" names; Nothing when none.</summary>
        Public Shared Function Resolve(ByVal sID As String) As Type
            If sID Is Nothing Then Return Nothing
            sID = sID.Trim()
            If sID.StartsWith("{") Then
                Dim gID As Guid
                Try
                    gID = New Guid(sID)
                Catch ex As FormatException
                    Return Nothing
                End Try
                Return All().Find(Function(t) t.IsDefined(GetType(Runtime.InteropServices.GuidAttribute), False) AndAlso t.GUID = gID)
            End If
            Return All().Find(Function(t) String.Equals(ProgID(t), sID, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>A class's ProgID: its ProgId attribute, else its full name.</summary>
        Public Shared Function ProgID(ByVal t As Type) As String
            Dim a() As Object = t.GetCustomAttributes(GetType(Runtime.InteropServices.ProgIdAttribute), False)
            If a.Length > 0 Then Return CType(a(0), Runtime.InteropServices.ProgIdAttribute).Value
            Return t.FullName
        End Function
    End Class

    ''' <summary>The host's dialog asking for one number: a small form with a text box, OK and Cancel.</summary>
    Public Class NumberDialog
        Implements INumberDialog

        Private m_value As Double

        ''' <summary>The number entered when DoModal returned True.</summary>
        Public ReadOnly Property Value() As Double Implements INumberDialog.Value
            Get
                Return m_value
            End Get
        End Property

        ''' <summary>Shows the dialog with the default value (numDecimals places); True with Value set
        ''' when OK is pressed on a number, False when cancelled.</summary>
        Public Function DoModal(ByVal title As String, ByVal defaultValue As Double, ByVal numDecimals As Integer, ByVal hWnd As Integer) As Boolean Implements INumberDialog.DoModal
            Using frm As New Form, txt As New TextBox, btnOK As New Button, btnCancel As New Button
                frm.Text = title
                frm.FormBorderStyle = FormBorderStyle.FixedDialog
                frm.MinimizeBox = False
                frm.MaximizeBox = False
                frm.ShowInTaskbar = False
                frm.StartPosition = FormStartPosition.CenterScreen
                frm.ClientSize = New Size(240, 70)
                txt.SetBounds(10, 10, 220, 20)
                txt.Text = defaultValue.ToString("F" & Math.Max(0, numDecimals))
                btnOK.Text = "OK"
                btnOK.SetBounds(70, 40, 75, 23)
                btnOK.DialogResult = DialogResult.OK
                btnCancel.Text = "Cancel"
                btnCancel.SetBounds(155, 40, 75, 23)
                btnCancel.DialogResult = DialogResult.Cancel
                frm.Controls.AddRange(New Control() {txt, btnOK, btnCancel})
                frm.AcceptButton = btnOK
                frm.CancelButton = btnCancel
                Do
                    If frm.ShowDialog() <> DialogResult.OK Then Return False
                    Dim d As Double
                    If Double.TryParse(txt.Text, d) Then
                        m_value = d
                        Return True
                    End If
                    MsgBox("Enter a number.", MsgBoxStyle.Exclamation, title)
                Loop
            End Using
        End Function
    End Class

    Public Class NumberDialogClass
        Inherits NumberDialog
    End Class

    ''' <summary>Creates the host's progress dialogs; they show nothing.</summary>
    Public Class ProgressDialogFactory
        Implements IProgressDialogFactory

        Public Function Create(ByVal trackCancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal hWnd As Integer) As ESRI.ArcGIS.esriSystem.IProgressor Implements IProgressDialogFactory.Create
            Return New ProgressDialog
        End Function
    End Class

    ''' <summary>A progress dialog that shows nothing: it keeps its texts, range and position.</summary>
    Public Class ProgressDialog
        Implements IProgressDialog2, IStepProgressor

        Public Property Title() As String Implements IProgressDialog2.Title
        Public Property Description() As String Implements IProgressDialog2.Description
        Public Property CancelEnabled() As Boolean Implements IProgressDialog2.CancelEnabled
        Public Property Message() As String Implements ESRI.ArcGIS.esriSystem.IProgressor.Message
        Public Property MinRange() As Integer Implements IStepProgressor.MinRange
        Public Property MaxRange() As Integer = 100 Implements IStepProgressor.MaxRange
        Public Property StepValue() As Integer = 1 Implements IStepProgressor.StepValue
        ''' <summary>The position reached by the steps taken (from MinRange, at most MaxRange).</summary>
        Public ReadOnly Property Position() As Integer
            Get
                Return Math.Min(MaxRange, MinRange + m_steps * StepValue)
            End Get
        End Property
        Public ReadOnly Property Hidden() As Boolean
            Get
                Return m_hidden
            End Get
        End Property
        Private m_steps As Integer
        Private m_hidden As Boolean

        Public Sub [Step]() Implements ESRI.ArcGIS.esriSystem.IProgressor.Step
            m_steps += 1
        End Sub
        Public Sub HideDialog() Implements IProgressDialog2.HideDialog
            m_hidden = True
        End Sub
    End Class

End Namespace
