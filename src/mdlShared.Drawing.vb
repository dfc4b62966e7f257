' Provides ArcMap and ArcCatalog helpers that locate support tables, draw temporary graphics on
' the focus map and run a network trace that becomes an event element. The metadata ID table is
' cached in the shared MetaIDTab, so only the first successful call queries the workspace. The
' drawing routines build symbols, then add a polygon, line or marker element to the focus map's
' graphics container and refresh the view; most tag the element with a name chosen by the kind of
' event. GetReachSMDate reads the reach date from the NHDReachCode_ComID table, using the schema
' of a layer in the table of contents. SolveNHDTrace runs the chosen trace, passes the results
' through a fixed chain of hashing, link-building and merging helpers, and stores the final
' collections in shared variables for later use.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.EditorExt
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.CartoUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Display
Imports System.Windows.Forms
Imports System.IO
Imports ESRI.ArcGIS.ArcCatalog
Imports ESRI.ArcGIS.NetworkAnalysis
Imports ESRI.ArcGIS.Geometry
Imports System.Math
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Location
Imports System.Reflection

Partial Public Module mdlShared
    ''' <summary>
    ''' Finds the HEM metadata ID table, using pWS only to work out which schema owner to search.
    ''' The result comes from EditWorkspace, and any error is reported and returns Nothing.
    ''' </summary>
    Public Function GetMetadataIDTable(ByVal pWS As IWorkspace) As ITable
        Dim pDS As IDataset, sSchema As String
        Dim dbci As IDatabaseConnectionInfo, pUserFeat As IFeatureClass, pFeatLayer As IFeatureLayer, pFeatLayers As IEnumLayer
        Dim pMap As IMap, pDoc As IMxDocument, sql As ISQLSyntax, uid As UID
        uid = New UID
        Try
            ' The first table found is kept in MetaIDTab and returned on every later call. A
            ' failed lookup leaves it Nothing, so the next call searches again.
            If Not MetaIDTab Is Nothing Then
                Return MetaIDTab
            End If
            'need to loop through editor workspaces in same DB as the edit workspace Or Project DB,
            'as it is possible that the AttributeRules have different connections
            sSchema = ""
            ' In ArcMap the schema is taken from the first valid layer on pWS that is not an NHD
            ' layer. In ArcCatalog it is the connected user; any other host, or a local workspace,
            ' leaves the schema empty.
            If TypeOf GetHEMApp Is IMxApplication Then
                uid.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}"
                If TypeOf pWS Is IRemoteDatabaseWorkspace Then
                    pDoc = GetHEMApp.Document
                    pMap = pDoc.FocusMap
                    pFeatLayers = pMap.Layers(uid, True)
                    pFeatLayers.Reset()
                    pFeatLayer = pFeatLayers.Next
                    Do While Not pFeatLayer Is Nothing
                        If pFeatLayer.Valid Then
                            pDS = pFeatLayer.FeatureClass
                            ' Is compares object identity, so a layer matches only if its feature
                            ' class was opened through this very workspace object.
                            If pDS.Workspace Is pWS Then
                                ' Leaving the loop with Exit Do keeps pFeatLayer non-Nothing, and
                                ' that is what the test after the loop relies on. If every layer
                                ' is skipped, the loop ends with Nothing and sSchema stays empty.
                                If Not IsNHDLayer(pDS.BrowseName) Then Exit Do
                            End If
                        End If
                        pFeatLayer = pFeatLayers.Next
                    Loop
                    If Not pFeatLayer Is Nothing Then
                        sql = pDS.Workspace
                        Dim sTable As String = pDS.Name
                        Dim sCat As String = ""
                        Dim sTableName As String = ""
                        ' This splits a qualified name into database, owner and table. For example
                        ' "gis.HYDRO.NHDFlowline" gives sCat "gis", sSchema "HYDRO", sTableName
                        ' "NHDFlowline".
                        sql.ParseTableName(sTable, sCat, sSchema, sTableName)
                    End If
                Else
                    sSchema = ""
                End If
            ElseIf TypeOf GetHEMApp Is IGxApplication Then
                If TypeOf pWS Is IRemoteDatabaseWorkspace Then
                    dbci = pWS
                    ' The login name serves as the owner. For example, a user connected as HYDRO
                    ' makes the lookup search the HYDRO schema.
                    sSchema = dbci.ConnectedUser
                    dbci = Nothing
                Else
                    sSchema = ""
                End If
            End If
            MetaIDTab = GetTableByName2(c_sMetaIDs, EditWorkspace, sSchema, True)
            ' Nothing is cached on failure, so this message appears on every call until the table
            ' is found.
            If MetaIDTab Is Nothing Then
                MsgBox("Could not find HEM MetadataID table.", MsgBoxStyle.Information, "HEM: ID Tracking Table")
                Return Nothing
            Else
                Return MetaIDTab
            End If
        Catch ex As System.Runtime.InteropServices.COMException
            showErrorMessage(True, ex, "COM Error.")
            Return Nothing
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            Return Nothing
        Finally
            pUserFeat = Nothing
            pDS = Nothing
            pFeatLayer = Nothing
            pFeatLayers = Nothing
            pMap = Nothing
            pDoc = Nothing
            uid = Nothing
            sql = Nothing
            dbci = Nothing
        End Try
    End Function
    Public Sub SetHourglass(ByVal bOn As Boolean)
        ' The arg determines whether to display or restore the hourglass
        If bOn Then
            Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Else
            Windows.Forms.Cursor.Current = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' 
    ''' Function takes the input pGeom and outlines it with a red line. Element name is 'NHD_EVENT_ELEMENT'
    ''' </summary>
    ''' <param name="pGeom">IGeometry to draw</param>
    ''' <param name="iColor">int color (not used)</param>
    ''' <remarks>draws polygon and adds it to the map as element named NHD_EVENT_ELEMENT</remarks>
    Public Sub DrawPolygon(ByVal pGeom As IGeometry, ByVal iColor As Integer)
        Dim pMxDoc As IMxDocument
        pMxDoc = GetHEMApp.Document
        Dim pMap As IMap = pMxDoc.FocusMap
        Dim pGraphicsContainer As IGraphicsContainer
        pGraphicsContainer = pMap
        Dim pElement As IElement
        pElement = New PolygonElement
        Dim pEleProps As IElementProperties = pElement
        Dim pFillShapeEle As IFillShapeElement = pElement
        Dim pFillSym As ISimpleFillSymbol = New SimpleFillSymbol
        Dim pRGBCol As IRgbColor = New RgbColor
        ' A null fill colour leaves the interior transparent, so only the outline shows. That
        ' outline always comes from MakeLineSym(255, 2), whatever iColor is passed.
        pRGBCol.NullColor = True

        pFillSym.Color = pRGBCol
        pFillSym.Outline = MakeLineSym(255, 2)
        pElement.Geometry = pGeom
        pEleProps.Name = "NHD_EVENT_ELEMENT"
        pFillShapeEle.Symbol = pFillSym
        pGraphicsContainer.AddElement(pElement, 0)
        pGraphicsContainer.UpdateElement(pElement)

        ' Refresh redraws the whole active view, whereas OutLineCurrFeat redraws only the graphics
        ' phase.
        pMxDoc.ActiveView.Refresh()
    End Sub
    ''' <summary>
    ''' Draws a polyline with a width-1 line in the caller's colour. Unlike DrawPolygon and
    ''' DrawPoint, this element gets no name.
    ''' </summary>
    Public Sub DrawLine(ByVal pPolyline As IPolyline, ByVal iColor As Integer)
        Dim pMxDoc As IMxDocument
        pMxDoc = GetHEMApp.Document
        Dim pMap As IMap = pMxDoc.FocusMap
        Dim pGraphicsContainer As IGraphicsContainer
        pGraphicsContainer = pMap

        Dim pElement As IElement
        pElement = New LineElement
        Dim pLineEle As ILineElement = pElement

        Dim pSLSym As ISimpleLineSymbol
        pSLSym = MakeLineSym(iColor, 1)
        pElement.Geometry = pPolyline
        pLineEle.Symbol = pSLSym
        pGraphicsContainer.AddElement(pElement, 0)
        pGraphicsContainer.UpdateElement(pElement)

        pMxDoc.ActiveView.Refresh()
    End Sub
    ''' <summary>
    ''' Places a marker built by MakeMarkerSym(5) at pPt and names it NHD_EVENT_ELEMENT, the same
    ''' name DrawPolygon uses.
    ''' </summary>
    Public Sub DrawPoint(ByVal pPt As IPoint)
        Dim pMxDoc As IMxDocument
        pMxDoc = GetHEMApp.Document
        Dim pMap As IMap = pMxDoc.FocusMap, pGraphicsContainer As IGraphicsContainer
        pGraphicsContainer = pMap
        Dim pElement As IElement
        pElement = New MarkerElement
        Dim pMarkerEle As IMarkerElement = pElement
        Dim pEleProps As IElementProperties = pElement
        Dim pSym As IMarkerSymbol
        pSym = MakeMarkerSym(5)
        pElement.Geometry = pPt
        pMarkerEle.Symbol = pSym
        pEleProps.Name = "NHD_EVENT_ELEMENT"

        pGraphicsContainer.AddElement(pElement, 0)
        pGraphicsContainer.UpdateElement(pElement)
        ' Reset rewinds the container's element enumeration so later calls to Next start from the
        ' first element.
        pGraphicsContainer.Reset()
        pMxDoc.ActiveView.Refresh()
    End Sub

    ''' <summary>
    ''' Returns True only when the first field named "ID" is a GUID field. The scan stops at that
    ''' field, so an Integer field named ID gives False even if others follow. Errors are reported
    ''' and give False.
    ''' </summary>
    Public Function HasGUIDIDField(ByVal pFC As IFeatureClass) As Boolean
        Dim iFieldNum As Integer
        Try
            For iFieldNum = 0 To pFC.Fields.FieldCount - 1
                If pFC.Fields.Field(iFieldNum).Name = "ID" Then
                    If pFC.Fields.Field(iFieldNum).Type = esriFieldType.esriFieldTypeGUID Then Return True
                    Return False
                End If
            Next iFieldNum 'field
            Return False
        Catch ex As System.Runtime.InteropServices.COMException
            showErrorMessage(True, ex, "COM Error.")
            Return False
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            Return False
        Finally
        End Try
    End Function
    ''' <summary>
    ''' 
    ''' Function takes the input pGeom, buffers it and outlines it with a line colored by sType. The element is named by sType.
    ''' </summary>
    ''' <param name="pInGeom">IGeometry differs depending on 'outline' path results or is used in gap/overlap</param>
    ''' <param name="sType">String type of outline: SYNC, SYNCDB, OVERLAP, GAP, SPLIT or MERGE</param>
    ''' <remarks>draws simple outline around common polygons or gap polygons</remarks>
    Public Sub OutLineCurrFeat(ByVal pInGeom As IGeometry, ByVal sType As String, Optional ByVal SplitNum As Integer = -1)
        'out line feature and also redraw it since clear elements clears the progress bar for some reason
        Dim pApp As IApplication
        Dim pMxDoc As IMxDocument
        Dim pGraphicsConatainer As IGraphicsContainer
        Dim pDispTrans As IDisplayTransformation
        Dim dPixels As Double
        Dim pPolyGeoColor As IRgbColor
        Dim pSimpleLine As ILineSymbol
        Dim pSimpleFillSym As IFillSymbol
        Dim pRGBCol As IRgbColor
        Dim pTopoOp As ITopologicalOperator
        Dim pPolyGeo As IGeometry
        Dim pCurrElementClass As IElement
        Dim pFillShEle As IFillShapeElement
        Dim pEleProps As IElementProperties
        Try
            pApp = GetHEMApp
            pMxDoc = pApp.Document
            pGraphicsConatainer = pMxDoc.FocusMap
            pDispTrans = pMxDoc.ActiveView.ScreenDisplay.DisplayTransformation
            ' Converts 3.6 points to map units at the current display scale, and this becomes the
            ' buffer distance. When zoomed far out the result can be tiny, so it is raised to a
            ' floor; for example, 0.00005 becomes 0.000125.
            dPixels = pDispTrans.FromPoints(3.6)
            If dPixels < 0.000125 Then dPixels = 0.000125
            ' SYNC and SYNCDB outlines first clear the earlier sync element through
            ' ClearSyncElement, so each new sync outline is drawn after that removal.
            If sType = "SYNC" Or sType = "SYNCDB" Then
                'will remove sync BUT will redraw the progres bar
                ClearSyncElement()
            End If
            pPolyGeoColor = New RgbColor
            pSimpleLine = New SimpleLineSymbol

            ' Sets the outline colour. SYNC gets (42, 0, 194) and SPLIT with SplitNum 2 is blue.
            ' SYNCDB, SPLIT 1 and every other case are red, including SPLIT with the default
            ' SplitNum of -1.
            If sType = "SYNC" Then
                pPolyGeoColor.Red = 42
                pPolyGeoColor.Green = 0
                pPolyGeoColor.Blue = 194
            ElseIf sType = "SYNCDB" Then
                pPolyGeoColor.Red = 255
                pPolyGeoColor.Green = 0
                pPolyGeoColor.Blue = 0
            ElseIf (sType = "SPLIT") And (SplitNum = 1) Then
                pPolyGeoColor.Red = 255
                pPolyGeoColor.Green = 0
                pPolyGeoColor.Blue = 0
            ElseIf (sType = "SPLIT") And (SplitNum = 2) Then
                pPolyGeoColor.Red = 0
                pPolyGeoColor.Green = 0
                pPolyGeoColor.Blue = 255
            Else
                pPolyGeoColor.Red = 255
                pPolyGeoColor.Green = 0
                pPolyGeoColor.Blue = 0
            End If
            pSimpleLine.Color = pPolyGeoColor
            pSimpleLine.Width = 1.1

            pSimpleFillSym = New SimpleFillSymbol
            pRGBCol = New RgbColor
            ' A null fill colour keeps the buffered polygon hollow, so features under it stay
            ' visible.
            pRGBCol.NullColor = True
            pSimpleFillSym.Color = pRGBCol
            pSimpleFillSym.Outline = pSimpleLine
            ' If the geometry cannot be cast or buffered, the Sub exits quietly here with no
            ' message and nothing drawn.
            Try
                'Be sure to use the in geometry passed in from ModEventCreate not the FClasses symbolized here
                pTopoOp = pInGeom
                ' Buffering by the small distance pushes the outline slightly outside the
                ' feature's own boundary, so it does not sit on top of the feature's symbol.
                pPolyGeo = pTopoOp.Buffer(dPixels)
                'have to use elementclass instead of polygon to avoid having to pass functions as pointers
                pCurrElementClass = New PolygonElement
                pCurrElementClass.Geometry = pPolyGeo
            Catch ex As Exception
                Exit Sub
            End Try
            pFillShEle = pCurrElementClass
            pFillShEle.Symbol = pSimpleFillSym
            pEleProps = pCurrElementClass

            ' The element name follows sType. An unlisted type, such as "OTHER", is still drawn in
            ' red but has no name.
            If sType = "SYNC" Or sType = "SYNCDB" Then
                pEleProps.Name = "NHD_SYNC_EVENT"
            ElseIf sType = "OVERLAP" Then
                pEleProps.Name = "NHD_EVENT_OVERLAP"
            ElseIf sType = "GAP" Then
                pEleProps.Name = "NHD_EVENT_GAP"
            ElseIf sType = "SPLIT" Then
                pEleProps.Name = "NHD_SPLIT_EVENT"
            ElseIf sType = "MERGE" Then
                pEleProps.Name = "NHD_MERGE_EVENT"
            End If

            pGraphicsConatainer.AddElement(pCurrElementClass, 0)
            pGraphicsConatainer.UpdateElement(pCurrElementClass)
            ' Redraws only the graphics phase across the whole view, which avoids redrawing the
            ' map layers.
            pMxDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, Nothing)
        Catch ex As System.Runtime.InteropServices.COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
            pTopoOp = Nothing
            pPolyGeo = Nothing
            pMxDoc = Nothing
            pCurrElementClass = Nothing
            pFillShEle = Nothing
            pEleProps = Nothing
            pPolyGeoColor = Nothing
            pRGBCol = Nothing
            pGraphicsConatainer = Nothing
            pSimpleLine = Nothing
            pSimpleFillSym = Nothing
            pDispTrans = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' 
    ''' Function takes the input pGeom and returns the SMDate of that given reach: Each Reach within a transport feature has a SMDate value
    ''' There is no ReachCode field in the NHDReachCode_ComID Table so seach filter geom won't work. Currently no spaital index <enter> defined on the table.
    ''' </summary>
    ''' <param name="pWS">IWorkspace is expected to be Route Workspace containing NHDFlowline in geoedit data</param>
    ''' <param name="pReachCode">String ReachCode value to get</param>
    ''' <returns>Date The SMDate value for the reach code passed in</returns>
    ''' <remarks>different calls to NHDReachCode_ComID will be different if transportation features are in multiple workspaces</remarks>
    Public Function GetReachSMDate(ByVal pWS As IWorkspace, ByVal pReachCode As String) As Date
        Dim pQueryFilter As IQueryFilter
        Dim pTable As ITable
        Dim pCursor As ICursor
        Dim pRow As IRow
        Dim pDSet As IDataset
        Dim ipReach_SMDate As Date
        Try
            Dim pFC As IFeatureClass = GetFCFromTOC("ROUTE", "", Application)
            If pFC Is Nothing Then
                pFC = GetFCFromTOC("NHDWATERBODY", "", Application) 'cannot not put nothing here - must return a date
                If pFC Is Nothing Then Return Nothing
                pDSet = pFC
            Else
                pDSet = pFC
            End If

            ' This sets the shared RouteWorkspace as a side effect, even when the lookup later
            ' finds no date.
            RouteWorkspace = pDSet.Workspace
            Dim sql As ISQLSyntax = RouteWorkspace
            Dim sTable As String = pDSet.Name
            Dim sCat As String = ""
            Dim sSchema As String = ""
            Dim sTableName As String = ""
            ' Only the schema part is used. It makes the support table be looked up under the same
            ' owner as the layer's feature class.
            sql.ParseTableName(sTable, sCat, sSchema, sTableName)
            pTable = GetTableByName2("NHDReachCode_ComID", pDSet.Workspace, sSchema, True)
            If pTable Is Nothing Then
                'NHDVersion 1 does not have Table NHDReachCode_ComID
                If m_blnReachSMDateTableErrorShown = False Then
                    MsgBox("Could not find table NHDReachCode_ComID in the database. No date will be set for this row.", MsgBoxStyle.Information, "HEM: ReachSMDate")
                    m_blnReachSMDateTableErrorShown = True
                End If
                Exit Function
            End If
            pQueryFilter = New QueryFilter
            ' Single quotes are doubled so the value stays one SQL literal. For example, AB'1
            ' becomes ReachCode = 'AB''1'.
            pQueryFilter.WhereClause = "ReachCode = '" & Replace(pReachCode, "'", "''") & "'"
            pCursor = pTable.Search(pQueryFilter, False)
            ' Only the first matching row is read, so a duplicate reach code is ignored.
            pRow = pCursor.NextRow
            If pRow Is Nothing Then Exit Function
            If pRow.Fields.FindField("ReachSMDate") = -1 Then
                MsgBox("Could not find ReachSMDate in table NHDReachCode_ComID. No date will be set for this row.", MsgBoxStyle.Information, "HEM: ReachSMDate")
                Exit Function
            End If
            ' DBNull is checked first because converting DBNull to a Date would throw. A null date
            ' therefore falls through to the default return.
            If pRow.Value(pRow.Fields.FindField("ReachSMDate")).GetType Is GetType(System.DBNull) Then Exit Function
            ipReach_SMDate = pRow.Value(pRow.Fields.FindField("ReachSMDate"))

            If Not IsDate(ipReach_SMDate) Then Exit Function 'sometimes the reachcode value is null or an invalid value so leave ReachSMDate null also
            Return ipReach_SMDate
        Catch ex As System.Runtime.InteropServices.COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
            pCursor = Nothing
            pRow = Nothing
            pTable = Nothing
            pQueryFilter = Nothing
            pDSet = Nothing
            ' Forcing a collection lets the COM wrappers for the cursor and row just released be
            ' finalised promptly, rather than at some later collection.
            System.GC.Collect()
        End Try
    End Function

    ''' <summary>
    ''' Runs the trace task chosen by pType (1 find path, 2 upstream, 3 downstream) through the
    ''' Utility Network Analyst extension. It turns the results into a named group element and
    ''' returns the merged polyline. Every early exit returns Nothing.
    ''' </summary>
    Public Function SolveNHDTrace(ByVal pType As Integer) As IPolyline
        'iType = 1 -find path
        'iType = 2 - upstream
        'iTYpe = 3 - downstream
        Dim pGroupElement As IGroupElement
        Dim pPolyline As IPolyline
        Dim pGContainer As IGraphicsContainer

        Try
            Dim pUID As ESRI.ArcGIS.esriSystem.IUID = New UID
            Dim pApp As IApplication = GetHEMApp
            Dim pNetworkAnalysisExt As INetworkAnalysisExt = GetHEMApp.FindExtensionByName("Utility Network Analyst")
            Dim pTraceTasks As ITraceTasks = pNetworkAnalysisExt
            Dim pTraceTask As ITraceTask
            Dim i As Integer
            ' Selects the task whose name matches exactly. Any other pType, or no matching name,
            ' leaves the extension's current task unchanged, so that task is the one solved.
            For i = 0 To pTraceTasks.TaskCount - 1
                pTraceTask = pTraceTasks.Task(i)
                Select Case pType
                    Case 1 ' find path
                        If pTraceTask.Name = "Find Path" Then
                            pTraceTasks.CurrentTask = pTraceTask
                            Exit For
                        End If
                    Case 2 ' upstream
                        If pTraceTask.Name = "Trace Upstream" Then
                            pTraceTasks.CurrentTask = pTraceTask
                            Exit For
                        End If
                    Case 3 ' downstream
                        If pTraceTask.Name = "Trace Downstream" Then
                            pTraceTasks.CurrentTask = pTraceTask
                            Exit For

                        End If
                End Select
            Next

            pUID.Value = "esriEditorExt.TraceSolver"
            ' The solver is run through its toolbar command, found by this identifier. If no
            ' command item is found, pCmdItem is Nothing, so Execute throws and the error handler
            ' reports it.
            Dim pCmdItem As ICommandItem = pApp.Document.CommandBars.Find(pUID, False, False)
            pCmdItem.Execute()
            Dim pTraceTaskResults As ITraceTaskResults = pTraceTasks.CurrentTask
            ' Or evaluates both sides. The trace is rejected if either the edge results or the
            ' junction results are missing.
            If pTraceTaskResults.ResultEdges Is Nothing Or pTraceTaskResults.ResultJunctions Is Nothing Then
                MsgBox("No Trace Results found. No Event will be created.", MsgBoxStyle.Information, "HEM Event Tool")
                Exit Function
            End If
            pApp.StatusBar.Message(0) = "Hashing Junctions..."
            Dim junctionHash As Collection = HashResults(pNetworkAnalysisExt, esriElementType.esriElementTypeJunction)
            ' Each helper that returns Nothing ends the trace here with no further message.
            If junctionHash Is Nothing Then Exit Function

            pApp.StatusBar.Message(0) = "Hashing Edges..."
            Dim edgeHash As Collection = HashResults(pNetworkAnalysisExt, esriElementType.esriElementTypeEdge)
            If edgeHash Is Nothing Then Exit Function

            pApp.StatusBar.Message(0) = "Building Links..."

            'adds all Feature ID junction trace results into collection along with upstream,downstream,valences,geogeom,geometypeofedge
            Dim linkColl As Collection = BuildLinks(pNetworkAnalysisExt.CurrentNetwork, junctionHash, edgeHash)
            If linkColl Is Nothing Then Exit Function
            If linkColl.Count = 0 Then
                ' In import QC mode with no QC form open, an empty result just clears the
                ' graphics. Otherwise the user is first told the likely causes.
                If ImportQCIsOn And m_frmImportQC Is Nothing Then
                    ClearElements()
                Else
                    MsgBox("No links found. " & vbCrLf & "1. You may be trying to create events on a route with no flow" & vbCrLf & "direction specified. Please verify networked route has direction." & vbCr & vbCr & "2. You may have two or more networked featureclasses in the map document." & vbCr & "Remove unnecessary networked featureclasses or open the 'Utility Network Analyst'" & vbCr & "toolbar and select the correct Network.", MsgBoxStyle.Information, "HEM: Create Event")
                    ClearElements()
                End If
                Exit Function
            End If


            pApp.StatusBar.Message(0) = "Calcing Valences for " & linkColl.Count & " links ..."
            ' These steps return nothing and work on linkColl in place. CalcValences also receives
            ' the junction hash built above.
            CalcValences(linkColl, junctionHash)

            pApp.StatusBar.Message(0) = "Calcing IDs..."
            CalcIDs(linkColl, pNetworkAnalysisExt.CurrentNetwork.Network)

            pApp.StatusBar.Message(0) = "Calcing Geometries..."
            CalcGeometries(linkColl, pNetworkAnalysisExt)

            pApp.StatusBar.Message(0) = "Getting Features..."
            CalcFeatures(linkColl, pNetworkAnalysisExt.CurrentNetwork)

            pApp.StatusBar.Message(0) = "Calcing reachcodes..."
            'can just pass in tottallink col because it checks geometry type
            CalcNHD(linkColl, "ReachCode")

            ' MergeReaches builds the reach collection from the completed links. Its result is
            ' what the group element and final polyline are made from.
            Dim reachColl As Collection = MergeReaches(linkColl)
            If reachColl Is Nothing Then
                MsgBox("Unable to merge Reach geometries.")
                Exit Function
            End If


            'on the network analyst extension perform a 'clear results'
            Dim pNetwork As INetworkAnalysisExtResults = pNetworkAnalysisExt
            ' The analyst's results are cleared only after the links and reaches have been built
            ' from them. The data needed afterwards is already held in linkColl and reachColl.
            pNetwork.ClearResults()

            pApp.StatusBar.Message(0) = "Making groupelement..."
            pGroupElement = MakeGroupElement(reachColl)

            pApp.StatusBar.Message(0) = "Making pathprops..."
            Dim pathProps As IPropertySet = GetPathProps(linkColl)

            Dim elemProps As IElementProperties = pGroupElement
            elemProps.Name = "NHD_EVENT_ELEMENT"
            ' The path properties travel with the group element as its custom property, under the
            ' NHD_EVENT_ELEMENT name.
            elemProps.CustomProperty = pathProps

            Dim pDoc As IMxDocument = pApp.Document
            pApp.StatusBar.Message(0) = "Adding element..."
            pGContainer = pDoc.FocusMap
            ' The element is added to the map only when DrawHEMElements is True. The polyline is
            ' still computed and returned either way.
            If DrawHEMElements = True Then pGContainer.AddElement(pGroupElement, 0)
            Dim pActiveView As IActiveView
            pActiveView = pGContainer
            pApp.StatusBar.Message(0) = "Solved Trace..."

            pPolyline = GetFinalPolyline(reachColl)
            ' The shared GetFinalReachColl and GetFinalLinkColl are updated only when a polyline
            ' is produced. Otherwise they keep their earlier values and the function returns
            ' Nothing.
            If Not pPolyline Is Nothing Then
                ' The redraw is limited to the polyline's envelope, where the new element lies.
                pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pPolyline.Envelope)
                GetFinalReachColl = reachColl
                GetFinalLinkColl = linkColl
                SolveNHDTrace = pPolyline

                Exit Function
            End If
        Catch ex As System.Runtime.InteropServices.COMException
            showErrorMessage(True, ex, "COM Error.")
            Return Nothing
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            Return Nothing
        Finally
        End Try
    End Function

End Module
