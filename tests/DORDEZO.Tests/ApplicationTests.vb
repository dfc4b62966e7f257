Imports System.Windows.Forms
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' The add-in's routines that work on the ArcMap application: the table of contents, the edit
''' targets, the selectable layers, the HEM graphics and the command bars its toolbars and menus fill.
''' </summary>
Public Class ApplicationTests

    ''' <summary>
    ''' The layer takes the dataset's name, so name lookups in the table of contents find it under
    ''' the class name.
    ''' </summary>
    Private Shared Function Layer(ByVal fc As IFeatureClass) As FeatureLayer
        Return New FeatureLayer With {.FeatureClass = fc, .Name = CType(fc, IDataset).Name}
    End Function

    Private Shared Function FocusMap(ByVal app As ESRI.ArcGIS.Framework.IApplication) As IMap
        Return CType(app.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).FocusMap
    End Function

    ''' <summary>
    ''' "ROUTE" alone gives the NHDFlowline class, "event" with a class name finds the event class,
    ''' and a name with no layer in the map gives Nothing.
    ''' </summary>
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
            ' No NHDWaterbody class was made, so the lookup returns Nothing rather than failing.
            Assert.Null(DORDEZO.mdlShared.GetFCFromTOC("NHDWATERBODY"))
            Assert.Empty(d.Seen)
        End Using
    End Sub

    ''' <summary>
    ''' The wanted layer sits inside a group layer, behind a layer that has no feature class, so the
    ''' lookup must pass the broken layer and descend into the group.
    ''' </summary>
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
            ' The uppercase name matches "NHDWaterbody", and the application is passed in rather
            ' than taken from shared state.
            Assert.Same(pLayer, DORDEZO.mdlShared.GetLayerFromTOC("NHDWATERBODY", "", app))
            Assert.Empty(d.Seen)
        End Using
    End Sub

    ''' <summary>
    ''' Of the candidates only HEMLineEventFC qualifies: NHDFlowline is an NHD class, HEMNoIDLineFC
    ''' lacks Permanent_Identifier, HEMPointEventFC is a point class and OtherLineFC lies outside
    ''' the edited workspace.
    ''' </summary>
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
            ' A new control and an empty previous target keep state left in these shared fields by
            ' other tests out of the combo's items and selection.
            DORDEZO.mdlShared.mUCEditTarget = New DORDEZO.ucEditTarget
            DORDEZO.mdlShared.PreviousTarget = ""

            DORDEZO.mdlShared.LoadEditTargets("LINE")

            Dim cbo As ComboBox = CType(DORDEZO.mdlShared.mUCEditTarget.Controls.Find("cboEditTarget", True)(0), ComboBox)
            Assert.Equal(New Object() {"HEMLineEventFC"}, cbo.Items.Cast(Of Object).ToArray())
            ' With a single candidate in the list, that candidate ends up selected.
            Assert.Equal("HEMLineEventFC", cbo.SelectedItem)
            ' Stopping without saving ends the edit session before the dialog check.
            pEditor.StopEditing(False)
            Assert.Empty(d.Seen)
        End Using
    End Sub

    ''' <summary>
    ''' A layer from the edit workspace stays selectable, one from another workspace is switched
    ''' off, and the reset switches it back on.
    ''' </summary>
    <Fact>
    Public Sub SetSelectableLayers_LeavesOnlyEditWorkspaceLayersSelectableUntilReset()
        Dim ws As IWorkspace = NewWorkspace()
        NewClass(ws, "HEMPointEventFC", esriGeometryType.esriGeometryPoint)
        Dim app = NewArcMap(ws)
        Dim pOther As FeatureLayer = Layer(NewClass(NewWorkspace(), "Roads", esriGeometryType.esriGeometryPolyline))
        FocusMap(app).AddLayer(pOther)
        Dim pOwn As IFeatureLayer = DORDEZO.mdlShared.GetLayerFromTOC("EVENT", "HEMPointEventFC")
        ' SetSelectableLayers takes no arguments, so the application and edit workspace go into
        ' the shared module fields first.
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
        ' The names include a duplicate and an unnamed element, to show that both copies of a name
        ' are removed and that an element without a name is kept.
        For Each sName As String In New String() {"NHD_EVENT_ELEMENT", "NHD_EVENT_GAP", "GOX", "GOX", "NHD_SYNC_EVENT", Nothing}
            pGC.AddElement(New MarkerElement With {.Name = sName}, 0)
        Next

        DORDEZO.mdlShared.ClearElements()

        Dim lLeft As New List(Of String)
        ' Reset puts the container's cursor back at the start, so the walk below sees every
        ' remaining element.
        pGC.Reset()
        Dim pElement As IElement = pGC.Next()
        Do Until pElement Is Nothing
            lLeft.Add(CType(pElement, IElementProperties).Name)
            pElement = pGC.Next()
        Loop
        ' Only NHD_EVENT_GAP and the unnamed element remain, in the order they were added;
        ' NHD_EVENT_ELEMENT, NHD_SYNC_EVENT and both GOX elements are gone.
        Assert.Equal(New String() {"NHD_EVENT_GAP", Nothing}, lLeft.ToArray())
    End Sub

    ''' <summary>
    ''' The button opens a catalog dialog; the path chosen there must end up in the check-workspace
    ''' text box.
    ''' </summary>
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
            ' The answer types the workspace path into the dialog's path box and returns OK,
            ' standing for a user who picks that workspace.
            d.Answer(Function(f)
                         f.Controls.Find(ESRI.ArcGIS.CatalogUI.GxDialog.PathBoxName, True)(0).Text = ws.PathName
                         Return DialogResult.OK
                     End Function)
            cmdSelErrWS.PerformClick()
            Assert.Equal(ws.PathName, txtCheckWS.Text)
            ' Only one dialog came up while the form was shown and the button clicked.
            Assert.Equal(1, d.Seen.Count)
            frm.Close()
        End Using
    End Sub

End Class
