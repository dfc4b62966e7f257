' Stand-in for the ArcGIS host's ESRI.ArcGIS.ADF.BaseClasses library (not the host's code).
Namespace ESRI.ArcGIS.ADF.BaseClasses

    ''' <summary>Base of the add-in's buttons: ICommand with overridable members and the fields they read.</summary>
    Public MustInherit Class BaseCommand
        Implements ESRI.ArcGIS.SystemUI.ICommand
        Protected m_bitmap As System.Drawing.Bitmap
        Protected m_caption As String
        Protected m_category As String
        Protected m_checked As Boolean
        Protected m_enabled As Boolean = True
        Protected m_helpFile As String
        Protected m_helpID As Integer
        Protected m_message As String
        Protected m_name As String
        Protected m_toolTip As String

        Public Overridable ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
            Get
                If m_bitmap Is Nothing Then Return 0
                Return m_bitmap.GetHbitmap().ToInt32()
            End Get
        End Property
        Public Overridable ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
            Get
                Return m_caption
            End Get
        End Property
        Public Overridable ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
            Get
                Return m_category
            End Get
        End Property
        Public Overridable ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
            Get
                Return m_checked
            End Get
        End Property
        Public Overridable ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
            Get
                Return m_enabled
            End Get
        End Property
        Public Overridable ReadOnly Property HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
            Get
                Return m_helpID
            End Get
        End Property
        Public Overridable ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
            Get
                Return m_helpFile
            End Get
        End Property
        Public Overridable ReadOnly Property Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
            Get
                Return m_message
            End Get
        End Property
        Public Overridable ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
            Get
                Return m_name
            End Get
        End Property
        Public Overridable ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
            Get
                Return m_toolTip
            End Get
        End Property
        ''' <summary>Replaces the button's image.</summary>
        Public Sub UpdateBitmap(ByVal bitmap As System.Drawing.Bitmap)
            m_bitmap = bitmap
        End Sub
        Public MustOverride Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        Public MustOverride Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
    End Class

    ''' <summary>Base of the add-in's tools: a BaseCommand that is also an ITool.</summary>
    Public MustInherit Class BaseTool
        Inherits BaseCommand
        Implements ESRI.ArcGIS.SystemUI.ITool
        Protected m_cursor As System.Windows.Forms.Cursor
        Protected m_deactivate As Boolean = True

        Public Overrides Sub OnClick()
        End Sub
        Public Overridable ReadOnly Property Cursor() As Integer Implements ESRI.ArcGIS.SystemUI.ITool.Cursor
            Get
                If m_cursor Is Nothing Then Return 0
                Return m_cursor.Handle.ToInt32()
            End Get
        End Property
        Public Overridable Function Deactivate() As Boolean Implements ESRI.ArcGIS.SystemUI.ITool.Deactivate
            Return m_deactivate
        End Function
        Public Overridable Function OnContextMenu(ByVal x As Integer, ByVal y As Integer) As Boolean Implements ESRI.ArcGIS.SystemUI.ITool.OnContextMenu
            Return False
        End Function
        Public Overridable Sub OnDblClick() Implements ESRI.ArcGIS.SystemUI.ITool.OnDblClick
        End Sub
        Public Overridable Sub OnKeyDown(ByVal keyCode As Integer, ByVal shift As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnKeyDown
        End Sub
        Public Overridable Sub OnKeyUp(ByVal keyCode As Integer, ByVal shift As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnKeyUp
        End Sub
        Public Overridable Sub OnMouseDown(ByVal button As Integer, ByVal shift As Integer, ByVal x As Integer, ByVal y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseDown
        End Sub
        Public Overridable Sub OnMouseMove(ByVal button As Integer, ByVal shift As Integer, ByVal x As Integer, ByVal y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseMove
        End Sub
        Public Overridable Sub OnMouseUp(ByVal button As Integer, ByVal shift As Integer, ByVal x As Integer, ByVal y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseUp
        End Sub
        Public Overridable Sub Refresh(ByVal hdc As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.Refresh
        End Sub
    End Class

    ''' <summary>Base of the add-in's menus: an IMenuDef whose items are added by ProgID.</summary>
    Public MustInherit Class BaseMenu
        Implements ESRI.ArcGIS.SystemUI.IMenuDef
        Private ReadOnly m_items As New List(Of String)
        Private ReadOnly m_subTypes As New List(Of Integer)
        Private ReadOnly m_groups As New List(Of Boolean)

        Public MustOverride ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Caption
        Public MustOverride ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Name
        Public ReadOnly Property ItemCount() As Integer Implements ESRI.ArcGIS.SystemUI.IMenuDef.ItemCount
            Get
                Return m_items.Count
            End Get
        End Property
        Public Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements ESRI.ArcGIS.SystemUI.IMenuDef.GetItemInfo
            itemDef.ID = m_items(pos)
            itemDef.SubType = m_subTypes(pos)
            itemDef.Group = m_groups(pos)
        End Sub
        Protected Sub AddItem(ByVal progID As String, ByVal subType As Integer)
            m_items.Add(progID)
            m_subTypes.Add(subType)
            ' Every item gets Group False, and this stub has nothing that starts a group. This is
            ' unlike the ADF BaseMenu, whose BeginGroup marks the next item added as the start of
            ' a new group.
            m_groups.Add(False)
        End Sub
    End Class

End Namespace
