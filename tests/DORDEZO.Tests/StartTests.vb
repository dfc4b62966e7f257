Imports System.Windows.Forms
Imports ArcMapHost

''' <summary>
''' The host stand-in program's start against the real add-in: registration through the add-in's
''' ComRegisterFunctions, then the toolbars built from its IToolBarDef / IMenuDef / BaseMenu
''' classes, every item created with its caption. Each test unregisters again, so the categories
''' (process-wide) do not start the add-in's editor extension in later tests.
''' </summary>
Public Class StartTests

    ''' <summary>Captions of the items, a menu's items in brackets; "!ID" for an item that failed.</summary>
    Private Shared Function Captions(ByVal items As List(Of BarItem)) As String
        Dim parts As New List(Of String)
        For Each item As BarItem In items
            If item.Error IsNot Nothing Then
                parts.Add("!" & item.ID & " " & CommandBarBuilder.Describe(item.Error))
            ElseIf item.Definition IsNot Nothing Then
                parts.Add(item.Caption & "[" & Captions(item.Items) & "]")
            Else
                parts.Add(item.Caption)
            End If
        Next
        Return String.Join("|", parts)
    End Function

    Private Shared Function OnlyToolbar(ByVal bars As List(Of BarItem)) As BarItem
        Assert.Single(bars)
        Assert.Null(bars(0).Error)
        Assert.Equal("Hydro Event Management Tools", bars(0).Caption)
        Return bars(0)
    End Function

    <Fact>
    Public Sub ArcMapToolbarHoldsItsCommandsCombosAndMenus()
        Dim pRegistry As New AddInRegistry(GetType(clsToolbarHEM).Assembly)
        Dim pApp As New ESRI.ArcGIS.ArcMap.Application
        Dim pBar As BarItem = OnlyToolbar(New CommandBarBuilder(pApp, pRegistry).BuildToolbars("MxCommandBars"))
        Try
            Assert.Equal("Select Event|HEM Event Sketch Tool 10|Edit Task|Edit Target|Edit Tools[" &
                         "Clear HEM Elements|Snap Environment|Select by Selected|Interactive Synchronize Events|" &
                         "Batch Synchronize Events|Batch Synchronize QA/QC|Check Continuous Events|Repair Continuous Events|" &
                         "Import to Events |Import to Events QA/QC|Import Selected Flowlines|Toggle SourceFeatureID|" &
                         "Metadata[Start Session|Select Session|Assign Metadata to selected|Display Metadata for selected]|" &
                         "Options]|Help", Captions(pBar.Items))
            ' The two IToolControls are shown as their own controls; the Edit Tools menu drops down,
            ' its seven Group items each start after a separator.
            Assert.IsType(Of ucEditTask)(pBar.Items(2).Control)
            Assert.IsType(Of ucEditTarget)(pBar.Items(3).Control)
            Dim pDrop As ToolStripDropDownButton = Assert.IsType(Of ToolStripDropDownButton)(pBar.Items(4).View)
            Assert.Equal(14 + 7, pDrop.DropDownItems.Count)
        Finally
            ' Disposing the bar disposes the two combos the module holds: later tests get new ones.
            CType(pBar.View, ToolStrip).Dispose()
            mUCEditTask = Nothing
            mUCEditTarget = Nothing
            pRegistry.Unregister()
        End Try
    End Sub

    <Fact>
    Public Sub ArcCatalogToolbarHoldsItsCommands()
        Dim pRegistry As New AddInRegistry(GetType(clsToolbarHEM).Assembly)
        Dim pApp As New ESRI.ArcGIS.ArcCatalog.Application
        Dim pBar As BarItem = OnlyToolbar(New CommandBarBuilder(pApp, pRegistry).BuildToolbars("GxCommandBars"))
        Try
            Assert.Equal("Event Table Manager|Check Continuous Events|Batch Synchronize Events|Convert NHD to HEM|" &
                         "Convert HEM to NHD|Rolls back the changes to the NHD dataset made by the Convert HEM to NHD tool.|" &
                         "Update Event featureclasses to the latest format.|Help", Captions(pBar.Items))
        Finally
            CType(pBar.View, ToolStrip).Dispose()
            pRegistry.Unregister()
        End Try
    End Sub

End Class
