' Declares two toolbars: one registered for ArcMap and one for ArcCatalog. The host reads
' ItemCount, then calls GetItemInfo for each position from 0 to ItemCount - 1, and each call fills
' in the ProgID of the command at that slot. Name is the toolbar's identifier and Caption is its
' displayed title. The editor extension looks up the ArcMap toolbar by its ProgID.
Option Explicit On

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.SystemUI


''' <summary>
''' The Guid attribute and the ComClass class ID are the same value; ClassInterfaceType.None exposes
''' only the implemented interfaces to COM.
''' </summary>
<Guid("C942E26B-4DF0-486F-80E1-98BA2B02DC31"), ClassInterface(ClassInterfaceType.None), _
ComClass("C942E26B-4DF0-486F-80E1-98BA2B02DC31", "B65B60E2-5B6E-4A8F-88D7-E7E96957AC95", "89597FD0-BE7D-4085-A588-E334C248796F")> _
Public Class clsToolbarHEM
    Implements IToolBarDef
#Region "COM Registration Function(s)"
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        ' Registering in the MxCommandBars category makes ArcMap list this toolbar.
        MxCommandBars.Register(regKey)
    End Sub

    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        MxCommandBars.Unregister(regKey)
    End Sub
#End Region

#Region "Custom Properties"
    Public ReadOnly Property Caption() As String Implements IToolBarDef.Caption
        Get
            Return "Hydro Event Management Tools"
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Positions 0 to 5 each map to one command ProgID; Group False puts no separator before the
    ''' item, and a position outside 0 to 5 leaves itemDef untouched.
    ''' </summary>
    Public Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As IItemDef) Implements IToolBarDef.GetItemInfo
        Select Case pos
            Case 0
                itemDef.ID = "DORDEZO.clsToolSelectEvent"
                itemDef.Group = False
            Case 1
                itemDef.ID = "DORDEZO.clsToolHEMSketcher10"
                itemDef.Group = False
            Case 2
                itemDef.ID = "DORDEZO.clsCmdEditTask"
                itemDef.Group = False
            Case 3
                itemDef.ID = "DORDEZO.clsCmdEditTarget"
                itemDef.Group = False
            Case 4
                itemDef.ID = "DORDEZO.clsCmdEditTools"
                itemDef.Group = False
            Case 5
                itemDef.ID = "DORDEZO.clsAboutHEM"
                itemDef.Group = False
        End Select
    End Sub

    ''' <summary>
    ''' This must match the cases in GetItemInfo: 6 means positions 0 through 5.
    ''' </summary>
    Public ReadOnly Property ItemCount() As Integer Implements IToolBarDef.ItemCount
        Get
            Return 6
        End Get
    End Property

    ''' <summary>
    ''' The identifier differs from the caption, which both toolbars share.
    ''' </summary>
    Public ReadOnly Property Name() As String Implements IToolBarDef.Name
        Get
            Return "DORDEZO_Toolbar"
        End Get
    End Property

End Class

<Guid("D2746038-A1C2-40AC-9581-DBDAD50F6BB7"), ClassInterface(ClassInterfaceType.None), _
ComClass("D2746038-A1C2-40AC-9581-DBDAD50F6BB7", "3461DD47-659D-47C2-BA4A-419D96E7AE28", "03596B11-67E1-44D9-A2BD-8A9EFCB4C107")> _
Public Class clsToolbarHEMCatalog
    Implements IToolBarDef
#Region "COM Registration Function(s)"
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        ' Registering in the GxCommandBars category makes ArcCatalog list this toolbar.
        GxCommandBars.Register(regKey)
    End Sub

    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        GxCommandBars.Unregister(regKey)
    End Sub

#End Region
    ''' <summary>
    ''' Positions 1 and 3 to 6 set only the ID, so Group keeps whatever value the passed itemDef
    ''' already has.
    ''' </summary>
    Public Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As IItemDef) Implements IToolBarDef.GetItemInfo
        Select Case pos
            Case 0
                itemDef.ID = "DORDEZO.clsToolEventTableManager"
                itemDef.Group = False
            Case 1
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
                itemDef.ID = "DORDEZO.clsAboutHEM"
                itemDef.Group = False
        End Select
    End Sub

    Public ReadOnly Property ItemCount() As Integer Implements IToolBarDef.ItemCount
        Get
            ' 8 matches the cases 0 through 7 in GetItemInfo.
            Return 8
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements IToolBarDef.Name
        Get
            Return "HEM_Data_Management_Toolbar"
        End Get
    End Property

    ''' <summary>
    ''' Same caption as the ArcMap toolbar; only Name tells the two apart.
    ''' </summary>
    Public ReadOnly Property Caption() As String Implements IToolBarDef.Caption
        Get
            Return "Hydro Event Management Tools"
        End Get
    End Property
End Class
