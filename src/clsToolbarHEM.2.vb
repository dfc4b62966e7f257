' Defines the main HEM toolbar for ArcMap. Its shared Reg and Unreg methods add the class to, or
' remove it from, the ArcMap command bars component category when the assembly is COM registered
' or unregistered. The framework then reads ItemCount and calls GetItemInfo for each position to
' fill the bar with six items, one of which is the Edit Tools menu.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI


<ComClass(clsToolbarHEM.ClassId, clsToolbarHEM.InterfaceId, clsToolbarHEM.EventsId)> _
Public Class clsToolbarHEM
    Implements IToolBarDef
#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "C942E26B-4DF0-486F-80E1-98BA2B02DC31"
    Public Const InterfaceId As String = "B65B60E2-5B6E-4A8F-88D7-E7E96957AC95"
    Public Const EventsId As String = "89597FD0-BE7D-4085-A588-E334C248796F"
#End Region

    ''' <summary>
    ''' This runs during COM registration and adds the class key to the ArcMap command bars
    ''' category. Unreg below removes that entry again.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        ESRI.ArcGIS.ADF.CATIDs.MxCommandBars.Register(regKey)
    End Sub
    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        ESRI.ArcGIS.ADF.CATIDs.MxCommandBars.Unregister(regKey)

    End Sub


    ''' <summary>
    ''' Caption is the text shown on the toolbar. The clsToolbarHEMCatalog toolbar returns this same
    ''' string.
    ''' </summary>
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.IToolBarDef.Caption
        Get
            Return "Hydro Event Management Tools"
        End Get
    End Property


    ''' <summary>
    ''' Each position from 0 to 5 names one item by ProgID. Every item sets Group False, so this bar
    ''' shows no separators. Position 4 embeds the menu defined by clsCmdEditTools.
    ''' </summary>
    Public Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements ESRI.ArcGIS.SystemUI.IToolBarDef.GetItemInfo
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
                'add an about command
                itemDef.ID = "DORDEZO.clsAboutHEM"
                itemDef.Group = False

        End Select
    End Sub


    Public ReadOnly Property ItemCount() As Integer Implements ESRI.ArcGIS.SystemUI.IToolBarDef.ItemCount
        Get

            ' This matches the six Cases in GetItemInfo (0 to 5). Keep the two in step whenever an
            ' item is added or removed.
            Return 6
        End Get
    End Property


    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.IToolBarDef.Name
        Get
            ' OnStartEditing finds this toolbar by its ProgID "DORDEZO.clsToolbarHEM", not by this
            ' Name.
            Return "DORDEZO_Toolbar"
        End Get
    End Property


End Class
