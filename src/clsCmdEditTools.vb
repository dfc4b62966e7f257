' Describes an ArcGIS menu through IMenuDef, named "HEM Edit Tools" and shown with the caption
' "Edit Tools". The host reads ItemCount and then calls GetItemInfo once per position to learn
' which command or tool sits there. Each position fills the item's ID with a "DORDEZO." ProgID
' string, and its Group flag, where True starts a new group. The result is a separator above that
' item. The ComClass and Guid attributes give the class a COM identity, so the host can create it.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI
''' <summary>
''' The three GUIDs are the class, interface and event IDs, and the Guid attribute repeats the class
''' ID. Changing any of them gives the class a new COM identity, so registrations under the old one
''' no longer find it.
''' </summary>
<ComClass("3a8a297d-3d0a-4b56-9d68-79ed7b328ba5", "d5315a97-7d71-41f2-9c99-7f6f15ce0193", "0ab28a94-2114-497f-846d-f6c3d21fe7d8")> _
<Guid("3a8a297d-3d0a-4b56-9d68-79ed7b328ba5")> _
Public Class clsCmdEditTools
    Implements ESRI.ArcGIS.SystemUI.IMenuDef

    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Caption
        Get
            Caption = "Edit Tools"
        End Get
    End Property

    ''' <summary>
    ''' The position maps directly to one menu item. For example, pos 3 yields clsToolSyncEvents
    ''' with Group True, so a separator splits it from the three items above. Reordering the cases
    ''' reorders the menu.
    ''' </summary>
    Public Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) _
        Implements ESRI.ArcGIS.SystemUI.IMenuDef.GetItemInfo
        Select Case pos
            Case 0
                itemDef.ID = "DORDEZO.clsClearElements"
                itemDef.Group = False
                Exit Select
            Case 1
                itemDef.ID = "DORDEZO.clsToolSnapEnvironment"
                itemDef.Group = False
                Exit Select
            Case 2
                itemDef.ID = "DORDEZO.clsCmdSelectbySelection"
                itemDef.Group = False
                Exit Select
            Case 3
                itemDef.ID = "DORDEZO.clsToolSyncEvents"
                itemDef.Group = True
                Exit Select
            Case 4
                itemDef.ID = "DORDEZO.clsCmdSyncDatabase"
                itemDef.Group = False
                Exit Select
            Case 5
                itemDef.ID = "DORDEZO.clsCmdSyncQAQC"
                itemDef.Group = False
                Exit Select
            Case 6
                itemDef.ID = "DORDEZO.clsEventQCContinuous"
                itemDef.Group = True
                Exit Select
            Case 7
                itemDef.ID = "DORDEZO.clsCmdRepairCont"
                itemDef.Group = False
                Exit Select
            Case 8
                itemDef.ID = "DORDEZO.clsImportToEvents"
                itemDef.Group = True
                Exit Select
            Case 9
                itemDef.ID = "DORDEZO.clsImportToEventsQC"
                itemDef.Group = False
                Exit Select
            Case 10
                itemDef.ID = "DORDEZO.clsCmdImportSelFlowlines"
                itemDef.Group = True
                Exit Select
            Case 11
                itemDef.ID = "DORDEZO.clsCmdSetSrcFeatID"
                itemDef.Group = True
                Exit Select
            Case 12
                itemDef.ID = "DORDEZO.clsMetadataMenu"
                itemDef.Group = True
                Exit Select
            Case 13
                itemDef.ID = "DORDEZO.clsOptionsTab"
                itemDef.Group = True
                Exit Select
            ' A position outside 0–13 leaves itemDef untouched.
            Case Else

        End Select

    End Sub


    ''' <summary>
    ''' Must equal the number of Case branches, 0 through 13 giving 14. Adding an item means raising
    ''' this and adding a matching Case, or the host asks for a position with no ID set.
    ''' </summary>
    Public ReadOnly Property ItemCount() As Integer Implements ESRI.ArcGIS.SystemUI.IMenuDef.ItemCount
        Get
            ItemCount = 14
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Name
        Get
            Name = "HEM Edit Tools"
        End Get
    End Property
End Class
