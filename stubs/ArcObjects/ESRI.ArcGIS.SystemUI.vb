' Stand-in for the ArcGIS host's ESRI.ArcGIS.SystemUI library (not the host's code).
Namespace ESRI.ArcGIS.SystemUI

    Public Interface ICommand
        ReadOnly Property Bitmap() As Integer
        ReadOnly Property Caption() As String
        ReadOnly Property Category() As String
        ReadOnly Property Checked() As Boolean
        ReadOnly Property Enabled() As Boolean
        ReadOnly Property HelpContextID() As Integer
        ReadOnly Property HelpFile() As String
        ReadOnly Property Message() As String
        ReadOnly Property Name() As String
        ReadOnly Property Tooltip() As String
        Sub OnClick()
        Sub OnCreate(ByVal hook As Object)
    End Interface

    Public Interface ITool
        ReadOnly Property Cursor() As Integer
        Function Deactivate() As Boolean
        Function OnContextMenu(ByVal x As Integer, ByVal y As Integer) As Boolean
        Sub OnDblClick()
        Sub OnKeyDown(ByVal keyCode As Integer, ByVal shift As Integer)
        Sub OnKeyUp(ByVal keyCode As Integer, ByVal shift As Integer)
        Sub OnMouseDown(ByVal button As Integer, ByVal shift As Integer, ByVal x As Integer, ByVal y As Integer)
        Sub OnMouseMove(ByVal button As Integer, ByVal shift As Integer, ByVal x As Integer, ByVal y As Integer)
        Sub OnMouseUp(ByVal button As Integer, ByVal shift As Integer, ByVal x As Integer, ByVal y As Integer)
        Sub Refresh(ByVal hdc As Integer)
    End Interface

    Public Interface IToolControl
        ReadOnly Property hWnd() As Integer
        Function OnDrop(ByVal barType As esriCmdBarType) As Boolean
        Sub OnFocus(ByVal complete As ICompletionNotify)
    End Interface

    Public Interface IToolBarDef
        ReadOnly Property Caption() As String
        ReadOnly Property ItemCount() As Integer
        ReadOnly Property Name() As String
        Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As IItemDef)
    End Interface

    Public Interface IMenuDef
        ReadOnly Property Caption() As String
        ReadOnly Property ItemCount() As Integer
        ReadOnly Property Name() As String
        Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As IItemDef)
    End Interface

    Public Interface IItemDef
        Property ID() As String
        Property SubType() As Integer
        Property Group() As Boolean
    End Interface

    Public Interface ICommandSubType
        Function GetCount() As Integer
        Sub SetSubType(ByVal SubType As Integer)
    End Interface

    Public Interface ICompletionNotify
        Sub SetComplete()
    End Interface

    ''' <summary>
    ''' Only the shortcut-menu member is declared in this stub; the ArcObjects enum also has members
    ''' for toolbars and menus.
    ''' </summary>
    Public Enum esriCmdBarType
        esriCmdBarTypeShortcutMenu = 0
    End Enum

End Namespace
