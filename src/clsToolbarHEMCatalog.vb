' Defines a second toolbar that registers in the ArcCatalog (Gx) command bars category instead of
' ArcMap's. Reg and Unreg add or remove that category entry at COM registration. The framework
' then reads ItemCount and calls GetItemInfo for positions 0 to 7, and each call names one command
' by ProgID. Several of these commands also appear on the ArcMap toolbar or its Edit Tools menu.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI

<ComClass(clsToolbarHEMCatalog.ClassId, clsToolbarHEMCatalog.InterfaceId, clsToolbarHEMCatalog.EventsId)> _
Public Class clsToolbarHEMCatalog
    Implements IToolBarDef

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "D2746038-A1C2-40AC-9581-DBDAD50F6BB7"
    Public Const InterfaceId As String = "3461DD47-659D-47C2-BA4A-419D96E7AE28"
    Public Const EventsId As String = "03596B11-67E1-44D9-A2BD-8A9EFCB4C107"
#End Region

    ''' <summary>
    ''' This adds the class key to the ArcCatalog command bars category at COM registration. Unreg
    ''' below removes it on unregistration.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        ESRI.ArcGIS.ADF.CATIDs.GxCommandBars.Register(regKey)

    End Sub
    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        ESRI.ArcGIS.ADF.CATIDs.GxCommandBars.Unregister(regKey)

    End Sub

    ''' <summary>
    ''' Positions 1, 3, 4, 5 and 6 set only the ID. For those items, Group keeps whatever value
    ''' itemDef already holds when the framework passes it in.
    ''' </summary>
    Public Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements ESRI.ArcGIS.SystemUI.IToolBarDef.GetItemInfo
        Select Case pos
            Case 0
                itemDef.ID = "DORDEZO.clsToolEventTableManager"
                itemDef.Group = False


            Case 1
                ' The Edit Tools menu also lists this ProgID, so the same command appears both
                ' here and in ArcMap. The same is true of clsCmdSyncDatabase, and clsAboutHEM also
                ' sits on the ArcMap toolbar.
                itemDef.ID = "DORDEZO.clsEventQCContinuous"

            Case 2
                itemDef.ID = "DORDEZO.clsCmdSyncDatabase"
                itemDef.Group = False

            Case 3
                itemDef.ID = "DORDEZO.clsCmdConvertNHDtoHEM"

            Case 4
                itemDef.ID = "DORDEZO.clsCmdConvertHEMtoNHD"

            Case 5
                itemDef.ID = "DORDEZO.clsCmdConvertHEMtoNHDUndo"
            Case 6
                itemDef.ID = "DORDEZO.clsUpdateToGUID"
            Case 7
                'add about command
                itemDef.ID = "DORDEZO.clsAboutHEM"
                itemDef.Group = False

        End Select
    End Sub



    Public ReadOnly Property ItemCount() As Integer Implements ESRI.ArcGIS.SystemUI.IToolBarDef.ItemCount
        Get

            ' This equals the eight Cases, 0 to 7, in GetItemInfo. Raising it without adding a
            ' Case leaves a slot with no ID.
            Return 8
        End Get
    End Property



    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.IToolBarDef.Name
        Get
            Return "HEM_Data_Management_Toolbar"
        End Get
    End Property

    ''' <summary>
    ''' The caption is the same text the ArcMap toolbar returns, so only Name differs between the
    ''' two definitions.
    ''' </summary>
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.IToolBarDef.Caption
        Get
            Return "Hydro Event Management Tools"
        End Get
    End Property


End Class
