' Defines the "Edit Tools" menu as an ArcGIS menu definition. The framework reads ItemCount, then
' calls GetItemInfo once for each position from 0 upward. Each call names the command for that
' slot by its ProgID and says whether it begins a new group. The main HEM toolbar embeds this menu
' by its ProgID, "DORDEZO.clsCmdEditTools", at its position 4.
Imports ESRI.ArcGIS.SystemUI

<ComClass(clsCmdEditTools.ClassId, clsCmdEditTools.InterfaceId, clsCmdEditTools.EventsId)> _
Public Class clsCmdEditTools
    Implements IMenuDef
#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "3A8A297D-3D0A-4B56-9D68-79ED7B328BA5"
    Public Const InterfaceId As String = "D5315A97-7D71-41F2-9C99-7F6F15CE0193"
    Public Const EventsId As String = "0AB28A94-2114-497F-846D-F6C3D21FE7D8"
#End Region


    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Caption
        Get
            Return "Edit Tools"
        End Get
    End Property


    ''' <summary>
    ''' Positions 0 through 13 each map to one command ProgID. A position outside that range matches
    ''' no Case and leaves itemDef untouched, so ItemCount must stay equal to the number of Cases.
    ''' </summary>
    Public Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements ESRI.ArcGIS.SystemUI.IMenuDef.GetItemInfo
        Select Case pos
            Case 0
                itemDef.ID = "DORDEZO.clsClearElements"


                ' Group False keeps this item in the same group as the one above it, with no
                ' separator between them.
                itemDef.Group = False


            Case 1
                itemDef.ID = "DORDEZO.clsToolSnapEnvironment"


                itemDef.Group = False


            Case 2
                itemDef.ID = "DORDEZO.clsCmdSelectbySelection"


                itemDef.Group = False


            Case 3
                itemDef.ID = "DORDEZO.clsToolSyncEvents"


                ' Group True starts a new group, so a separator appears above this tool. Positions
                ' 6, 8, 10, 11, 12 and 13 do the same.
                itemDef.Group = True


            Case 4
                itemDef.ID = "DORDEZO.clsCmdSyncDatabase"
                itemDef.Group = False


            Case 5
                itemDef.ID = "DORDEZO.clsCmdSyncQAQC"


                itemDef.Group = False


            Case 6
                itemDef.ID = "DORDEZO.clsEventQCContinuous"
                itemDef.Group = True


            Case 7
                itemDef.ID = "DORDEZO.clsCmdRepairCont"


                itemDef.Group = False
                ' Import to Events


            Case 8
                itemDef.ID = "DORDEZO.clsImportToEvents"
                itemDef.Group = True
                ' Import to Events


            Case 9
                itemDef.ID = "DORDEZO.clsImportToEventsQC"
                itemDef.Group = False
                ' Import Selected Flowlines


            Case 10
                itemDef.ID = "DORDEZO.clsCmdImportSelFlowlines"
                itemDef.Group = True
                ' Set Source Feature ID


            Case 11
                itemDef.ID = "DORDEZO.clsCmdSetSrcFeatID"
                itemDef.Group = True
                ' Metadata Menu


            Case 12
                itemDef.ID = "DORDEZO.clsMetadataMenu"
                itemDef.Group = True


            Case 13
                itemDef.ID = "DORDEZO.clsOptionsTab"
                itemDef.Group = True
        End Select


    End Sub


    Public ReadOnly Property ItemCount() As Integer Implements ESRI.ArcGIS.SystemUI.IMenuDef.ItemCount
        Get

            ' This must equal the highest Case in GetItemInfo plus one (13 + 1 = 14). A larger
            ' value asks for slots that are never filled, and a smaller one hides the last items.
            Return 14
        End Get
    End Property


    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Name
        Get
            ' Name is the menu's internal identifier, while Caption supplies the text shown to the
            ' user.
            Return "HEM Edit Tools"
        End Get
    End Property
End Class
