Imports System.Linq
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Geodatabase

''' <summary>
''' The catalog command clsToolEventTableManager and frmEventTableManager: an
''' ArcCatalog whose selection is a geodatabase with the tracking table the add-in makes
''' (GetHEMTrackTable) and two entries, HEMPointEvents (POINT) and HEMWaterbodyEvents (AREA).
''' </summary>
Public Class EventTableManagerTests
    Implements IDisposable

    Private ReadOnly m_pWS As IWorkspace
    Private ReadOnly m_pApp As New ESRI.ArcGIS.ArcCatalog.Application
    ''' <summary>
    ''' One command per test, created on the catalog in the constructor.
    ''' </summary>
    Private ReadOnly m_pCmd As New clsToolEventTableManager
    Private ReadOnly m_pMainWindow As New Form

    Public Sub New()
        ' The manager is shown owned by the application's main window (Mono needs a real one).
        m_pApp.MainWindowHandle = m_pMainWindow.Handle.ToInt32()
        GetHEMApp = m_pApp
        ' Two tracked entries; the tree tests expect them under POINT and AREA in this order.
        m_pWS = NewTrackedWorkspace("HEMPointEvents", "POINT", "HEMWaterbodyEvents", "AREA")
        m_pCmd.OnCreate(m_pApp)
    End Sub

    ''' <summary>A workspace whose HEM_EVENT_TABLES holds the given (name, type) entries.</summary>
    Private Shared Function NewTrackedWorkspace(ByVal ParamArray entries() As String) As IWorkspace
        Dim pWS As IWorkspace = NewWorkspace()
        ' The add-in's own GetHEMTrackTable provides the tracking table, so the rows below land
        ' where the command reads them.
        Dim pTrack As ITable = GetHEMTrackTable(CType(pWS, IFeatureWorkspace), Nothing, True)
        ' Entries come in (name, type) pairs; an odd count would fail on entries(i + 1).
        For i As Integer = 0 To entries.Length - 1 Step 2
            SetValues(pTrack.CreateRow, "EVENT_NAME", entries(i), "EVENT_TYPE", entries(i + 1))
        Next
        Return pWS
    End Function

    Private Sub SelectInCatalog(ByVal pWS As IWorkspace)
        Dim pSelection As GxSelection = CType(m_pApp.Selection, GxSelection)
        If pWS Is Nothing Then
            ' A Nothing selection clears the catalog, which the last test uses to detach the open
            ' manager.
            pSelection.SetSelection(Nothing)
        Else
            pSelection.SetSelection(Nothing, New GxDatabase(pWS))
        End If
    End Sub

    ''' <summary>Selects the workspace, clicks the command and returns the manager it shows.</summary>
    Private Function OpenManager() As frmEventTableManager
        SelectInCatalog(m_pWS)
        ' Enabled is true only once a geodatabase is selected; the first test checks false before
        ' this.
        Assert.True(m_pCmd.Enabled)
        m_pCmd.OnClick()
        ' Single fails if the click opened no manager or more than one.
        Return System.Windows.Forms.Application.OpenForms.OfType(Of frmEventTableManager)().Single()
    End Function

    Private Shared Function TreeText(ByVal f As frmEventTableManager) As String
        ' Each top node becomes "TYPE[child,child]", joined by "|", e.g.
        ' "POINT[HEMPointEvents]|AREA[HEMWaterbodyEvents]"; an empty tree gives "".
        Dim pTree As TreeView = CType(f.Controls.Find("tvEFC", True)(0), TreeView)
        Return String.Join("|", pTree.Nodes.Cast(Of TreeNode)().Select(
            Function(n) n.Text & "[" & String.Join(",", n.Nodes.Cast(Of TreeNode)().Select(Function(c) c.Text)) & "]"))
    End Function

    Private Shared Function Menu(ByVal f As frmEventTableManager, ByVal sName As String) As ToolStripMenuItem
        Return CType(f.MainMenuStrip.Items(sName), ToolStripMenuItem)
    End Function

    Private Function TrackNames() As String
        Dim pCursor As ICursor = CType(m_pWS, IFeatureWorkspace).OpenTable("HEM_EVENT_TABLES").Search(Nothing, False)
        Dim pNames As New List(Of String)
        Dim pRow As IRow = pCursor.NextRow
        Do Until pRow Is Nothing
            ' Each row reads "name:type:" followed by the two flags with no separator, so rows
            ' without flags end in ":" and a line with MULTIROUTE N and CONTINUOUS Y ends in "NY".
            pNames.Add(pRow.Value(pRow.Fields.FindField("EVENT_NAME")) & ":" & pRow.Value(pRow.Fields.FindField("EVENT_TYPE")) & ":" &
                       pRow.Value(pRow.Fields.FindField("MULTIROUTE_YN")) & pRow.Value(pRow.Fields.FindField("CONTINUOUS_YN")))
            pRow = pCursor.NextRow
        Loop
        Return String.Join("|", pNames)
    End Function

    <Fact>
    Public Sub CommandIsEnabledOnAGeodatabaseAndListsItsTrackingRowsByType()
        Assert.False(m_pCmd.Enabled)
        Dim f As frmEventTableManager = OpenManager()
        ' The manager holds the very workspace object selected, not a reopened copy.
        Assert.Same(m_pWS, f.m_pWorkspace)
        Assert.Equal("POINT[HEMPointEvents]|AREA[HEMWaterbodyEvents]", TreeText(f))
    End Sub

    <Fact>
    Public Sub AddingALineEventClassCreatesItWithItsFieldsAndATrackingRow()
        Dim f As frmEventTableManager = OpenManager()
        Menu(f, "menuAddNew").PerformClick()
        CType(f.Controls.Find("txtEvtName", True)(0), TextBox).Text = "HEMLineEvents"
        CType(f.Controls.Find("cboEvtType", True)(0), ComboBox).SelectedItem = "LINE"
        ' Continuous checked is what gives the new tracking row CONTINUOUS_YN "Y".
        CType(f.Controls.Find("chkContinuous", True)(0), CheckBox).Checked = True
        Using d As New DialogAnswerer(DialogResult.OK)
            ' The only dialog is the spatial reference prompt, answered OK.
            CType(f.Controls.Find("cmdCreate", True)(0), Button).PerformClick()
            Assert.Equal("Spatial Reference Properties: ", d.Seen.Single())
        End Using

        Dim pFC As IFeatureClass = CType(m_pWS, IFeatureWorkspace).OpenFeatureClass("HEMLineEvents")
        Assert.Equal(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline, pFC.ShapeType)
        For Each sField As String In {"ComID", "Permanent_Identifier", "ReachCode", "FMeasure", "TMeasure", "EventType"}
            Assert.True(pFC.Fields.FindField(sField) > -1, sField)
        Next
        Assert.Equal("HEMPointEvents:POINT:|HEMWaterbodyEvents:AREA:|HEMLineEvents:LINE:NY", TrackNames())
        Assert.Equal("POINT[HEMPointEvents]|AREA[HEMWaterbodyEvents]|LINE[HEMLineEvents]", TreeText(f))
    End Sub

    <Fact>
    Public Sub DeletingAMultiRouteEventClassRemovesItsTablesAndTrackingRow()
        ' Created directly with the first flag True, so the class comes with the "_M" table the
        ' deletion must remove too.
        Assert.NotNull(CreateEventObjects(m_pApp, m_pWS, "HEMMultiEvents", "LINE", True, False, New ESRI.ArcGIS.Geometry.ProjectedCoordinateSystem))
        Dim f As frmEventTableManager = OpenManager()
        Dim pTree As TreeView = CType(f.Controls.Find("tvEFC", True)(0), TreeView)
        pTree.SelectedNode = pTree.Nodes.Find("HEMMultiEvents", True).Single()
        ' Yes answers the delete confirmation, the only dialog expected.
        Using d As New DialogAnswerer(DialogResult.Yes)
            Menu(f, "menuDeleteMain").PerformClick()
            Assert.Equal("HEM: Event Table Manager: Delete the event feature class HEMMultiEvents and its HEM_EVENT_TABLES entry?", d.Seen.Single())
        End Using

        Dim pWS2 As IWorkspace2 = CType(m_pWS, IWorkspace2)
        Assert.False(pWS2.NameExists(esriDatasetType.esriDTFeatureClass, "HEMMultiEvents"))
        Assert.False(pWS2.NameExists(esriDatasetType.esriDTTable, "HEMMultiEvents_M"))
        ' Only the multi-route class's tracking row is gone; the other two entries keep their
        ' order.
        Assert.Equal("HEMPointEvents:POINT:|HEMWaterbodyEvents:AREA:", TrackNames())
        Assert.Equal("POINT[HEMPointEvents]|AREA[HEMWaterbodyEvents]", TreeText(f))
    End Sub

    <Fact>
    Public Sub CatalogSelectionChangesRetargetOrClearTheOpenManager()
        Dim f As frmEventTableManager = OpenManager()
        Dim pOther As IWorkspace = NewTrackedWorkspace("OtherLineEvents", "LINE")
        ' Changing the catalog selection retargets the manager already open, without reopening it.
        SelectInCatalog(pOther)
        Assert.Same(pOther, f.m_pWorkspace)
        Assert.Equal("LINE[OtherLineEvents]", TreeText(f))

        ' Clearing the selection empties the tree and disables both the menu item and the command.
        SelectInCatalog(Nothing)
        Assert.Null(f.m_pWorkspace)
        Assert.Equal("", TreeText(f))
        Assert.False(Menu(f, "menuAddNew").Enabled)
        Assert.False(m_pCmd.Enabled)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseOpenForms()
        m_pMainWindow.Dispose()
    End Sub

End Class
