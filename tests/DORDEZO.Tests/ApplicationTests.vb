Imports System.Windows.Forms
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' The add-in's routines that work on the ArcMap application: the table of contents, the edit
''' targets, the selectable layers, the HEM graphics and the command bars its toolbars and menus fill.
''' </summary>
Public Class ApplicationTests

    Private Shared Function Layer(ByVal fc As IFeatureClass) As FeatureLayer
        Return New FeatureLayer With {.FeatureClass = fc, .Name = CType(fc, IDataset).Name}
    End Function

    Private Shared Function FocusMap(ByVal app As ESRI.ArcGIS.Framework.IApplication) As IMap
        Return CType(app.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).FocusMap
    End Function

    <Fact>
    Public Sub GetFCFromTOC_FindsTheFlowlineAndAnEventClassByName()
        Dim ws As IWorkspace = NewWorkspace()
        Dim pFlow As IFeatureClass = NewClass(ws, "NHDFlowline", esriGeometryType.esriGeometryPolyline)
        Dim pEvent As IFeatureClass = NewClass(ws, "HEMPointEventFC", esriGeometryType.esriGeometryPoint)
        Using d As New DialogAnswerer
            NewArcMap(ws)
            Assert.Same(pFlow, DORDEZO.mdlShared.GetFCFromTOC("ROUTE"))
            ' Event names compare without regard to case.
            Assert.Same(pEvent, DORDEZO.mdlShared.GetFCFromTOC("event", "hempointeventfc"))
            Assert.Null(DORDEZO.mdlShared.GetFCFromTOC("NHDWATERBODY"))
            Assert.Empty(d.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub GetLayerFromTOC_LooksInsideGroupLayersAndSkipsBrokenLayers()
        Dim ws As IWorkspace = NewWorkspace()
        Dim pArea As IFeatureClass = NewClass(ws, "NHDWaterbody", esriGeometryType.esriGeometryPolygon)
        Dim app = NewArcMap()
        Dim pGroup As New GroupLayer With {.Name = "Hydro"}
        Dim pLayer As FeatureLayer = Layer(pArea)
        pGroup.Add(pLayer)
        FocusMap(app).AddLayer(pGroup)
        ' Added last, the layer without data is first in the table of contents.
        FocusMap(app).AddLayer(New FeatureLayer With {.Name = "Broken"})
        Using d As New DialogAnswerer
            Assert.Same(pLayer, DORDEZO.mdlShared.GetLayerFromTOC("NHDWATERBODY", "", app))
            Assert.Empty(d.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub LoadEditTargets_ListsEditableNonNHDLayersOfTheTypeHavingPermanentIdentifier()
        Dim ws As IWorkspace = NewWorkspace()
        NewClass(ws, "NHDFlowline", esriGeometryType.esriGeometryPolyline, "Permanent_Identifier")
        NewClass(ws, "HEMLineEventFC", esriGeometryType.esriGeometryPolyline, "Permanent_Identifier")
        NewClass(ws, "HEMNoIDLineFC", esriGeometryType.esriGeometryPolyline, "ReachCode")
        NewClass(ws, "HEMPointEventFC", esriGeometryType.esriGeometryPoint, "Permanent_Identifier")
        Dim app = NewArcMap(ws)
        ' A line layer of another workspace is not editable in this edit session.
        FocusMap(app).AddLayer(Layer(NewClass(NewWorkspace(), "OtherLineFC", esriGeometryType.esriGeometryPolyline, "Permanent_Identifier")))
        Using d As New DialogAnswerer
            Dim pEditor As New ESRI.ArcGIS.Editor.Editor(app)
            pEditor.StartEditing(ws)
            DORDEZO.mdlShared.mUCEditTarget = New DORDEZO.ucEditTarget
            DORDEZO.mdlShared.PreviousTarget = ""

            DORDEZO.mdlShared.LoadEditTargets("LINE")

            Dim cbo As ComboBox = CType(DORDEZO.mdlShared.mUCEditTarget.Controls.Find("cboEditTarget", True)(0), ComboBox)
            Assert.Equal(New Object() {"HEMLineEventFC"}, cbo.Items.Cast(Of Object).ToArray())
            Assert.Equal("HEMLineEventFC", cbo.SelectedItem)
            pEditor.StopEditing(False)
            Assert.Empty(d.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub SetSelectableLayers_LeavesOnlyEditWorkspaceLayersSelectableUntilReset()
        Dim ws As IWorkspace = NewWorkspace()
        NewClass(ws, "HEMPointEventFC", esriGeometryType.esriGeometryPoint)
        Dim app = NewArcMap(ws)
        Dim pOther As FeatureLayer = Layer(NewClass(NewWorkspace(), "Roads", esriGeometryType.esriGeometryPolyline))
        FocusMap(app).AddLayer(pOther)
        Dim pOwn As IFeatureLayer = DORDEZO.mdlShared.GetLayerFromTOC("EVENT", "HEMPointEventFC")
        DORDEZO.mdlShared.GetHEMApp = app
        DORDEZO.mdlShared.EditWorkspace = ws

        DORDEZO.mdlShared.SetSelectableLayers()
        Assert.False(pOther.Selectable)
        Assert.True(pOwn.Selectable)

        DORDEZO.mdlShared.ResetSelectableLayers()
        Assert.True(pOther.Selectable)
    End Sub

    <Fact>
    Public Sub ClearElements_RemovesTheHEMEventGraphicsByNameAndKeepsTheOthers()
        Dim app = NewArcMap()
        Dim pNA As New ESRI.ArcGIS.EditorExt.UtilityNetworkAnalysisExt(app)
        Dim pGC As IGraphicsContainer = CType(FocusMap(app), IGraphicsContainer)
        For Each sName As String In New String() {"NHD_EVENT_ELEMENT", "NHD_EVENT_GAP", "GOX", "GOX", "NHD_SYNC_EVENT", Nothing}
            pGC.AddElement(New MarkerElement With {.Name = sName}, 0)
        Next

        DORDEZO.mdlShared.ClearElements()

        Dim lLeft As New List(Of String)
        pGC.Reset()
        Dim pElement As IElement = pGC.Next()
        Do Until pElement Is Nothing
            lLeft.Add(CType(pElement, IElementProperties).Name)
            pElement = pGC.Next()
        Loop
        Assert.Equal(New String() {"NHD_EVENT_GAP", Nothing}, lLeft.ToArray())
    End Sub

    <Fact>
    Public Sub RepairContCheckGeodatabase_IsTheOneChosenInTheCatalogDialog()
        Dim ws As IWorkspace = NewWorkspace()
        ' The form closes itself at once without a flowline layer.
        NewClass(ws, "NHDFlowline", esriGeometryType.esriGeometryPolyline)
        Dim app = NewArcMap(ws)
        Using frm As New DORDEZO.frmRepairCont With {.Application = app}, d As New DialogAnswerer
            frm.Show()
            Dim txtCheckWS As Control = frm.Controls.Find("txtCheckWS", True)(0)
            Dim cmdSelErrWS As Button = CType(frm.Controls.Find("cmdSelErrWS", True)(0), Button)
            d.Answer(Function(f)
                         f.Controls.Find(ESRI.ArcGIS.CatalogUI.GxDialog.PathBoxName, True)(0).Text = ws.PathName
                         Return DialogResult.OK
                     End Function)
            cmdSelErrWS.PerformClick()
            Assert.Equal(ws.PathName, txtCheckWS.Text)

            ' A folder is no personal geodatabase: the dialog keeps no choice, as if cancelled.
            d.Answer(Function(f)
                         f.Controls.Find(ESRI.ArcGIS.CatalogUI.GxDialog.PathBoxName, True)(0).Text = IO.Path.GetTempPath()
                         Return DialogResult.OK
                     End Function)
            txtCheckWS.Text = ""
            cmdSelErrWS.PerformClick()
            Assert.Equal("", txtCheckWS.Text)
            Assert.Equal(2, d.Seen.Count)
            frm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub AboutCommand_ShowsItsFormOwnedByTheCatalogWindow()
        Dim app As New ESRI.ArcGIS.ArcCatalog.Application
        Dim pUID As New ESRI.ArcGIS.esriSystem.UID With {.Value = "DORDEZO.clsAboutHEM"}
        app.Document.CommandBars.Find(pUID).Execute()
        Dim frm As Form = System.Windows.Forms.Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) TypeOf f Is DORDEZO.frmAboutHEM)
        Try
            Assert.NotNull(frm)
            Assert.Equal(app.hWnd, frm.Owner.Handle.ToInt32())
        Finally
            If frm IsNot Nothing Then frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ToolbarAndMenuItems_AreCommandsTheHostCreates()
        Dim app = NewArcMap()
        Dim pBars As ESRI.ArcGIS.Framework.ICommandBars = app.Document.CommandBars
        Dim nItems As Integer
        Using d As New DialogAnswerer
            For Each t As Type In GetType(DORDEZO.mdlShared).Assembly.GetTypes()
                If t.IsAbstract OrElse Not (GetType(ESRI.ArcGIS.SystemUI.IToolBarDef).IsAssignableFrom(t) OrElse GetType(ESRI.ArcGIS.SystemUI.IMenuDef).IsAssignableFrom(t)) Then Continue For
                For Each pDef As ESRI.ArcGIS.Framework.ItemDef In ESRI.ArcGIS.Framework.ItemDef.ItemsOf(Activator.CreateInstance(t))
                    Dim pUID As New ESRI.ArcGIS.esriSystem.UID With {.Value = pDef.ID, .SubType = pDef.SubType}
                    Dim pItem As ESRI.ArcGIS.Framework.ICommandItem = pBars.Find(pUID)
                    Assert.True(pItem IsNot Nothing, t.Name & " item " & pDef.ID)
                    ' A menu on a menu is the bar made from that menu's definition.
                    Dim oCreated As Object = If(pItem.Command, CType(pItem, ESRI.ArcGIS.Framework.CommandBar).Definition)
                    Assert.Equal(pDef.ID, ESRI.ArcGIS.Framework.HostClasses.ProgID(oCreated.GetType()))
                    ' The host keeps one command per ProgID and subtype.
                    Assert.Same(pItem, pBars.Find(pUID))
                    nItems += 1
                Next
            Next
            Assert.Empty(d.Seen)
        End Using
        ' HEM toolbar 6, HEM catalog toolbar 8, edit tools menu 14, metadata menu 4.
        Assert.Equal(32, nItems)
    End Sub

End Class
