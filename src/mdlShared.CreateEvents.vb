' Turns a mapped geometry and its start and end flags into new event features, then selects and
' redraws them. CreateHEMEvent writes a point event, one multipart line event, or one line event
' per reach from GetFinalReachColl, choosing by the type string and by IsMultiEvent.
' CreateMultipleEvents takes a reach collection directly. When a companion "_M" table exists, it
' writes one combined feature plus one measure row per reach, all sharing a Permanent_Identifier.
' Both wrap their writes in editor operations, fill attributes through CalcAttributes, and build a
' where clause on Permanent_Identifier that SelectNewFeature uses to select the results in the
' focus map.
Imports Microsoft.VisualBasic
Imports System
Imports System.Environment
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcCatalog
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.NetworkAnalysis
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS
Imports System.Windows.Forms
Imports ESRI.ArcGIS.CartoUI
Imports ESRI.ArcGIS.Location
Imports ESRI.ArcGIS.GeoDatabaseUI

Partial Module mdlShared
#Region "Public Shared Values"
    'Application

    'Repair Rivers 

#End Region

#Region "Functions"
    ''' <summary>
    ''' Creates an EM Event feature from the given geometry: a point event, a multipart line event,
    ''' or one single-part line event for every reach.
    ''' </summary>
    ''' <param name="pInGeom">The geometry that represents the new feature's shape and from which is derived the event's attributes.</param>
    ''' <param name="pEvtFC">The EM Event FeatureClass to which the event will be added.</param>
    ''' <returns>A String that is the Permanent_Identifier of the newly created feature.</returns>
    ''' <remarks>The new features are selected afterwards.</remarks>
    Public Function CreateHEMEvent(ByVal pInGeom As IGeometry, _
                                   ByVal pEvtFC As IFeatureClass, ByVal pType As String, _
                                   ByVal pStartFLag As clsEMFlag, Optional ByVal pEndFlag As clsEMFlag = Nothing) As String
        ' pFeature holds the last feature created; if no branch creates one it stays Nothing, and
        ' the function returns before the extension check near the end.
        Dim pFeature As IFeature
        Dim pEditor As IEditor
        Dim oUID As UID = New UID
        Dim pWS As IWorkspace
        Dim pWSEdit As IWorkspaceEdit
        Dim strWhere As String
        Dim pPolyline As IPolyline
        Dim pPoint As IPoint
        Dim pPointNew As IPoint
        Dim strReach As String
        Dim strNextReach As String
        Dim pApp As IApplication
        Dim pActiveView As IActiveView
        Dim pDataset As IDataset
        Dim strTemp As String
        Dim pEnvInput As IEnvelope
        Dim pFBuffer As IFeatureBuffer
        Dim pFCursor As IFeatureCursor

        Try
            ' The workspace is kept so both error handlers can ask IsInEditOp whether an operation
            ' on it is still open before aborting.
            pDataset = CType(pEvtFC, IDataset)
            pWS = pDataset.Workspace

            pApp = GetHEMApp
            oUID.Value = "{F8842F20-BB23-11D0-802B-0000F8037368}"
            ' The extension found by this class id is used as the editor, and its
            ' StartOperation/StopOperation pairs below bracket each write so that every event is
            ' an undoable step.
            pEditor = pApp.FindExtensionByCLSID(oUID)

            ' The modal dialog runs before any edit operation opens, and only when the global
            ' CalcSrcFeatID flag is set and the class has a Source_FeatureID field.
            If CalcSrcFeatID = True And pEvtFC.Fields.FindField("Source_FeatureID") > -1 Then
                Dim frmSrcID As New frmSrcFeatID
                frmSrcID.ShowDialog()
            End If
            If pType = "POINT" Then 'Hydro Point Event
                pPoint = New PointClass
                ' The stored shape is a new point that takes only X, Y and the spatial reference
                ' from the value Clone returns, so the caller's geometry object is not assigned as
                ' the feature shape.
                pPointNew = Clone(pInGeom)
                pPoint.X = pPointNew.X
                pPoint.Y = pPointNew.Y
                pPoint.SpatialReference = pPointNew.SpatialReference
                pPoint.Project(pPointNew.SpatialReference) 'this is needed so that conversion to decimal degrees is not done on X,Y during the Store statement.

                pEditor.StartOperation()
                pFeature = pEvtFC.CreateFeature
                pFeature.Shape = pPoint
                strReach = pStartFLag.Route
                ' Each field is written only if the class has it, so the same code serves event
                ' classes with differing schemas; ReachCode and Measure come from the start flag.
                If pFeature.Fields.FindField("ReachCode") > -1 Then pFeature.Value(pFeature.Fields.FindField("ReachCode")) = strReach
                If pFeature.Fields.FindField("Measure") > -1 Then pFeature.Value(pFeature.Fields.FindField("Measure")) = pStartFLag.GetPointMeas
                ' CalcAttributes fills the remaining attributes; its returned string is what the
                ' where clause below matches against Permanent_Identifier and what the function
                ' returns.
                strTemp = CalcAttributes(pFeature, strReach, "")
                pFeature.Store()
                pEditor.StopOperation("Create HEM Event")
                pApp.StatusBar.Message(0) = "Create Event at X: " & pPoint.X & ",  Y: " & pPoint.Y
                strWhere = "Permanent_Identifier = '" & strTemp & "'"
            ElseIf pType = "LINE" Then
                Dim isMulti As Boolean
                Dim iCt As Integer
                Dim pRC As Microsoft.VisualBasic.Collection

                'Line Event
                isMulti = IsMultiEvent(pEvtFC) 'check to see if it is a multi-part feature or multiple single-part features

                If isMulti = True Then 'create a multipart line event
                    pPolyline = Clone(pInGeom)
                    pPolyline.SpatialReference = pInGeom.SpatialReference
                    pPolyline.Project(pInGeom.SpatialReference) 'this is needed so that conversion to decimal degrees is not done on X,Y during the Store statement.

                    pEditor.StartOperation()
                    pFeature = pEvtFC.CreateFeature
                    MakeAware(pPolyline, False, False)
                    strReach = pStartFLag.Route
                    ' pEndFlag is optional in the signature, but this branch reads its Route, so a
                    ' multipart line event needs both flags.
                    strNextReach = pEndFlag.Route

                    pFeature.Shape = pPolyline
                    If pFeature.Fields.FindField("FReachCode") > -1 Then pFeature.Value(pFeature.Fields.FindField("FReachCode")) = strReach
                    If pFeature.Fields.FindField("TReachCode") > -1 Then pFeature.Value(pFeature.Fields.FindField("TReachCode")) = strNextReach
                    ' On a single reach the lower measure always goes to FMeasure. Example: a
                    ' start flag at 62.5 and an end flag at 40 take the downstream branch and give
                    ' FMeasure 40 and TMeasure 62.5; swapping the flags gives the same pair.
                    If strReach = strNextReach Then
                        If pStartFLag.GetPointMeas > pEndFlag.GetPointMeas Then 'downstream 
                            If pFeature.Fields.FindField("FMeasure") > -1 Then pFeature.Value(pFeature.Fields.FindField("FMeasure")) = pEndFlag.GetPointMeas
                            If pFeature.Fields.FindField("TMeasure") > -1 Then pFeature.Value(pFeature.Fields.FindField("TMeasure")) = pStartFLag.GetPointMeas
                        Else 'upstream
                            If pFeature.Fields.FindField("FMeasure") > -1 Then pFeature.Value(pFeature.Fields.FindField("FMeasure")) = pStartFLag.GetPointMeas
                            If pFeature.Fields.FindField("TMeasure") > -1 Then pFeature.Value(pFeature.Fields.FindField("TMeasure")) = pEndFlag.GetPointMeas
                        End If
                    Else
                        ' With the flags on different reaches, a final reach collection of exactly
                        ' one reach overrides both reach codes and both measures with that reach's
                        ' values. With any other count, the codes stay from the flags and the
                        ' measures are the start and end flag measures, unordered.
                        Dim pReach As clsReach
                        pRC = GetFinalReachColl
                        If pRC.Count = 1 Then
                            pReach = pRC.Item(1)
                            If pFeature.Fields.FindField("FReachCode") > -1 Then pFeature.Value(pFeature.Fields.FindField("FReachCode")) = pReach.ReachCode
                            If pFeature.Fields.FindField("TReachCode") > -1 Then pFeature.Value(pFeature.Fields.FindField("TReachCode")) = pReach.ReachCode
                            If pFeature.Fields.FindField("FMeasure") > -1 Then pFeature.Value(pFeature.Fields.FindField("FMeasure")) = pReach.FMeas
                            If pFeature.Fields.FindField("TMeasure") > -1 Then pFeature.Value(pFeature.Fields.FindField("TMeasure")) = pReach.TMeas
                        Else
                            If pFeature.Fields.FindField("FMeasure") > -1 Then pFeature.Value(pFeature.Fields.FindField("FMeasure")) = pStartFLag.GetPointMeas
                            If pFeature.Fields.FindField("TMeasure") > -1 Then pFeature.Value(pFeature.Fields.FindField("TMeasure")) = pEndFlag.GetPointMeas
                        End If

                        pRC = Nothing
                        pReach = Nothing
                    End If

                    strTemp = CalcAttributes(pFeature, "", "")
                    pFeature.Store()

                    ' NewHEMFeat is set only in this multipart branch; the point and per-reach
                    ' branches leave it unchanged.
                    NewHEMFeat = pFeature
                    pEditor.StopOperation("Create HEM Line Event")
                    ' If the repair form is open, it is told to remove its current error row once
                    ' the event exists.
                    If Not m_frmRepairCont Is Nothing Then m_frmRepairCont.RemoveErrFromGrid()
                    pApp.StatusBar.Message(0) = "Create Line Event for Start Route ID: " & strReach & " and End Route ID: " & strNextReach
                    strWhere = "Permanent_Identifier = '" & strTemp & "'"
                Else 'create single-part line events for every line segment of the multipart geometry
                    pRC = GetFinalReachColl
                    ' strWhere starts as the bare 24-character prefix. Each created event appends
                    ' its identifier plus the opening of the next OR term, so the text stays open
                    ' until it is trimmed after the loop.
                    strWhere = "Permanent_Identifier = '"
                    ' NewHemFeatArray is replaced with a fresh array on each run and receives
                    ' every feature this loop stores.
                    NewHemFeatArray = New ESRI.ArcGIS.esriSystem.ArrayClass
                    For iCt = 1 To pRC.Count
                        Dim pReach As clsReach = pRC.Item(iCt)
                        ' Reaches whose from and to measures agree to five decimals are skipped.
                        ' Example: 12.345671 and 12.345674 both round to 12.34567, so no event is
                        ' written for that reach.
                        If Math.Round(pReach.FMeas, 5) = Math.Round(pReach.TMeas, 5) Then 
                            'Don't create "0" length event....
                        Else
                            ' Each reach gets its own edit operation, so each event is a separate
                            ' undo step and an error aborts only the operation still open.
                            pEditor.StartOperation()
                                pFeature = pEvtFC.CreateFeature()
                                pPolyline = pReach.Geometry
                                MakeAware(pPolyline, False, False)
                                pFeature.Shape = pPolyline
                                If pFeature.Fields.FindField("ReachCode") > -1 Then pFeature.Value(pFeature.Fields.FindField("ReachCode")) = pReach.ReachCode
                                If pFeature.Fields.FindField("FMeasure") > -1 Then pFeature.Value(pFeature.Fields.FindField("FMeasure")) = pReach.FMeas
                                If pFeature.Fields.FindField("TMeasure") > -1 Then pFeature.Value(pFeature.Fields.FindField("TMeasure")) = pReach.TMeas
                                strTemp = CalcAttributes(pFeature, pReach.ReachCode, "")
                                pFeature.Store()
                                NewHemFeatArray.Add(pFeature)
                                strWhere = strWhere & strTemp & "' OR Permanent_Identifier = '"

                                pEditor.StopOperation("Create HEM Line Event")
                        End If
                    Next

                    If Not m_frmRepairCont Is Nothing Then m_frmRepairCont.RemoveErrFromGrid()
                    ' The appended text "' OR Permanent_Identifier = '" is 29 characters long, so
                    ' cutting 28 keeps its leading quote as the closing quote of the last
                    ' identifier. Example: the prefix plus "A' OR Permanent_Identifier = '"
                    ' becomes "Permanent_Identifier = 'A'". If no reach produced an event, the
                    ' string is still exactly 24 characters and is left alone.
                    If strWhere.Length > 24 Then strWhere = Left(strWhere, Len(strWhere) - 28) '28 is difference taken off of "Permanent_Identifier = '" by adding " or " part.
                End If
            End If

            pEnvInput = pInGeom.Envelope
            ' Each bound moves outward by 0.0001 times its own size, and then Expand scales the width and
            ' height by 1.5 about the centre. Example: XMin 200000 and XMax 200100 become 199980
            ' and about 200120, and that span of about 140 then grows to about 210.
            pEnvInput.XMin = pEnvInput.XMin - (Math.Abs(pEnvInput.XMin) * 0.0001)
            pEnvInput.YMin = pEnvInput.YMin - (Math.Abs(pEnvInput.YMin) * 0.0001)
            pEnvInput.XMax = pEnvInput.XMax + (Math.Abs(pEnvInput.XMax) * 0.0001)
            pEnvInput.YMax = pEnvInput.YMax + (Math.Abs(pEnvInput.YMax) * 0.0001)
            pEnvInput.Expand(1.5, 1.5, True)

            pActiveView = GetAV()

            ' Selection and redraw happen only when the where clause is longer than the bare
            ' prefix, that is, when it names at least one identifier.
            If strWhere.Length > 24 Then
                ' The selection phase is redrawn before and after SelectNewFeature so both the old
                ' and the new selections are repainted; the geography redraw is limited to the
                ' enlarged envelope.
                pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeoSelection, Nothing, Nothing)
                SelectNewFeature(strWhere, pEvtFC)
                pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeoSelection, Nothing, Nothing)
                pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeography, Nothing, pEnvInput)
            End If

            Dim pTable As IFeatureClass
            Dim pPropertySet As IPropertySet

            ' When no feature was created, the extension step is skipped and strTemp is returned
            ' as it stands.
            If pFeature Is Nothing Then Return strTemp
            pTable = CType(pFeature.Class, IFeatureClass)
            pPropertySet = pTable.ExtensionProperties
            ' The follow-up command runs only under three conditions. The class must carry
            ' extension properties, its extension class id must match, and its BUSINESSAREA
            ' property, compared in upper case, must be one of the two listed areas. The command
            ' with that UID is then looked up on the document's command bars and executed.
            If Not pPropertySet Is Nothing Then
                Dim pClsid As String
                pClsid = CType(pTable.EXTCLSID, UID).Value.ToString 'data change extension
                If pClsid = "{DCB18B58-23F7-404B-ACE5-0F1C185EAAFF}" Then ' data change extension
                    Dim BusArea As String
                    BusArea = pPropertySet.GetProperty("BUSINESSAREA").ToString
                    If Not BusArea Is Nothing Then
                        If BusArea.ToUpper = "AQUATIC_SURVEYS" Or BusArea.ToUpper = "NRWI_LOCALLFC" Then
                            Dim pUID As UID = New UIDClass
                            Dim pCmdItem As ICommandItem
                            pUID.Value = "NedApplicationExt.NedCmdEditor"
                            pCmdItem = pApp.Document.CommandBars.Find(pUID, False, False)
                            pCmdItem.Execute()
                        End If
                    End If
                End If
            End If
            Return strTemp   'return the Permanent_Identifier of feature.

        Catch ex As COMException
            ' Only this error code deletes the feature before the open operation is aborted.
            If ex.ErrorCode = -2147220936 Then
                pFeature.Delete()
            End If
            ' Both handlers clear drawn elements and abort any edit operation still open on the
            ' event workspace, so a failure does not leave an operation open.
            Call ClearElements()
            If IsInEditOp(pWS) Then pEditor.AbortOperation()
            showErrorMessage(True, ex, "COM Error.")
            Return Nothing
        Catch ex As Exception
            Call ClearElements()
            If IsInEditOp(pWS) Then pEditor.AbortOperation()
            ' An exception carrying the standard null-reference message shows no message box and
            ' reaches no Return, so the function ends and returns Nothing. Every other exception
            ' is reported.
            If ex.Message.ToString.ToUpper = "OBJECT REFERENCE NOT SET TO AN INSTANCE OF AN OBJECT." Then
            Else
                showErrorMessage(True, ex, "HEM Error")
                Return Nothing
            End If
        Finally
            ' The Finally block drops the cursor and buffer references and forces a garbage
            ' collection, whether the function succeeded or failed.
            pFCursor = Nothing
            pFBuffer = Nothing
            GC.Collect()
        End Try
    End Function

    ''' <summary>
    ''' Sets the newly created event to be selectable and then selects it.  This will facilitated the usability of the 
    ''' Editing toolbar 'Continue Line Feature' Tool.
    ''' </summary>
    ''' <param name="pWhere">The where clause of the created feature.</param>
    ''' <param name="pEvtFC">The feature class to which the created feature belongs.</param>
    Public Sub SelectNewFeature(ByVal pWhere As String, ByVal pEvtFC As IFeatureClass)
        Try
            Dim pQFilter As IQueryFilter
            Dim pUID As UID
            Dim pMxDoc As IMxDocument
            Dim pFeatLayers As IEnumLayer
            Dim pFeatLayer As IFeatureLayer
            Dim pLayer As ILayer
            Dim pMap As IMap
            Dim pFeatSelection As IFeatureSelection
            Dim pSelEvents As ISelectionEvents

            pUID = New UID
            pQFilter = New QueryFilter
            pUID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}"
            pMxDoc = m_pApp.Document
            pMap = pMxDoc.FocusMap

            ' The UID filters the focus map's layers, and True makes the search recurse into group
            ' layers. The first valid layer whose feature class alias equals the event class alias
            ' is made selectable and used, and the search stops there.
            pFeatLayers = pMap.Layers(pUID, True)
            pFeatLayers.Reset()
            pLayer = pFeatLayers.Next
            Do While Not pLayer Is Nothing
                If pLayer.Valid Then
                    pFeatLayer = pLayer
                    If pFeatLayer.FeatureClass.AliasName = pEvtFC.AliasName Then
                        pFeatLayer.Selectable = True
                        pFeatSelection = pFeatLayer
                        Exit Do
                    End If
                End If
                pLayer = pFeatLayers.Next
            Loop

            ' If no layer matches, the routine leaves without clearing the current selection.
            If pFeatSelection Is Nothing Then Exit Sub
            ' Every selection in the map is cleared first, so afterwards only the rows matched by
            ' pWhere are selected.
            pMap.ClearSelection()

            pQFilter.WhereClause = pWhere
            ' esriSelectionResultNew replaces the layer's selection with all rows matching the
            ' where clause; False means the selection is not limited to one feature.
            pFeatSelection.SelectFeatures(pQFilter, esriSelectionResultEnum.esriSelectionResultNew, False)
            ' Both the layer and the map raise their selection-changed notification, so listeners
            ' on either one see the new selection.
            pFeatSelection.SelectionChanged()
            pSelEvents = pMap
            pSelEvents.SelectionChanged()

            pMxDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeoSelection, Nothing, pMxDoc.ActiveView.Extent)

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Creates multiple Create Event features and table records for EM Event layers whose polyline or point layers
    ''' were used in a mapping task whose rows in the corresponding "_M" table do not equally match the M values of the feature's vertices.
    ''' </summary>
    ''' <param name="pReachColl">The collection of reaches for which the events are created.</param>
    ''' <param name="pEvtFC">The EM Event FeatureClass to which the event will be added.</param>
    ''' <param name="pStartFlag">The StartFlag object that was placed during the mapping task.</param>
    ''' <returns>"0" if an error occurred, otherwise Nothing.</returns>
    ''' <remarks>Will create rows in M tables if pEvtFC has one.</remarks>
    Public Function CreateMultipleEvents(ByVal pReachColl As Microsoft.VisualBasic.Collection, ByVal pEvtFC As IFeatureClass, ByVal pStartFlag As clsEMFlag) As String
        Dim pFeature As IFeature
        Dim pEditor As IEditor
        Dim oUID As UID
        Dim pWS As IWorkspace
        Dim strTableName As String
        Dim strSource As String
        Dim strWhere As String
        Dim pPolyline As IPolyline

        Dim pActiveView As IActiveView
        Dim pDataset As IDataset
        Dim lIdx As Integer
        Dim pReach As clsReach
        Dim pFeatureWorkspaceM As IFeatureWorkspace
        Dim strDSName As String
        Dim pOwner As String
        Dim pName As String
        Dim pTableM As ITable
        Dim pSQLSyntax As ISQLSyntax
        Dim strPermID As String
        Dim pRowM As IRow
        Dim pApp As IApplication
        Dim strSelMult As String
        Dim pEnv As IEnvelope
        ' bOpStarted is True exactly while the edit operation is open. Finally uses it to abort an
        ' operation left open by an error, while a normal run clears it right after StopOperation.
        Dim bOpStarted As Boolean = False

        Try
            oUID = New UIDClass
            strSelMult = ""
            pApp = GetHEMApp
            oUID.Value = "{F8842F20-BB23-11D0-802B-0000F8037368}"
            pEditor = pApp.FindExtensionByCLSID(oUID)
            pEnv = New EnvelopeClass

            If CalcSrcFeatID = True And pEvtFC.Fields.FindField("Source_FeatureID") > -1 Then
                Dim frmSrcID As New frmSrcFeatID
                frmSrcID.ShowDialog()
            End If

            pDataset = CType(pEvtFC, IDataset)
            strDSName = pDataset.BrowseName
            pWS = pDataset.Workspace
            pFeatureWorkspaceM = CType(pWS, IFeatureWorkspace)

            pSQLSyntax = CType(pDataset.Workspace, ISQLSyntax)
            strSource = pDataset.Name
            ' ParseTableName splits the class's qualified name; only the owner is used, to look up
            ' the companion table named after the browse name plus "_M".
            pSQLSyntax.ParseTableName(strSource, pName, pOwner, strTableName)
            ' When this lookup yields Nothing, every reach becomes its own feature. Otherwise, one
            ' feature plus one measure row per reach is written.
            pTableM = GetTableByName2(strDSName & "_M", pWS, pOwner, True)

            SetHourglass(True)

            ' One edit operation covers the whole collection, so all features and measure rows are
            ' undone together.
            pEditor.StartOperation()
            bOpStarted = True

            For lIdx = 1 To pReachColl.Count
                pReach = pReachColl.Item(lIdx)
                pPolyline = CType(pReach.Geometry, IPolyline)
                MakeAware(pPolyline, False, False)
                Simplify(CType(pPolyline, ITopologicalOperator2))

                If Not pTableM Is Nothing Then 'write measure table
                    ' With a measure table, the feature is created and its identifier generated on
                    ' the first reach. Its shape and attributes are set and stored only on the
                    ' last reach, using the polyline GetFinalPolyline builds from the whole
                    ' collection.
                    If lIdx = 1 Then
                        pFeature = pEvtFC.CreateFeature()
                        strPermID = GetNewGuid()
                    End If
                    If lIdx = pReachColl.Count Then
                        Dim pFinalPolyline As IPolyline = GetFinalPolyline(pReachColl)
                        pEnv = pFinalPolyline.Envelope
                        pFeature.Shape = pFinalPolyline
                        If pFeature.Fields.FindField("FReachCode") > -1 Then pFeature.Value(pFeature.Fields.FindField("FReachCode")) = pStartFlag.Route
                        ' The combined feature records only the start flag's route and measure;
                        ' its to-values get the fixed markers "NA" and -1, and the per-reach
                        ' ranges go to the measure rows.
                        If pFeature.Fields.FindField("TReachCode") > -1 Then pFeature.Value(pFeature.Fields.FindField("TReachCode")) = "NA"
                        If pFeature.Fields.FindField("FMeasure") > -1 Then pFeature.Value(pFeature.Fields.FindField("FMeasure")) = pStartFlag.GetPointMeas
                        If pFeature.Fields.FindField("TMeasure") > -1 Then pFeature.Value(pFeature.Fields.FindField("TMeasure")) = -1
                        CalcAttributes(pFeature, "", strPermID)
                        pFeature.Store()
                        ' Only the combined feature's identifier is queued for selection, once,
                        ' because the measure rows are not features.
                        strSelMult = strSelMult & "'" & strPermID & "',"
                    End If
                    pRowM = pTableM.CreateRow()
                    If pTableM.Fields.FindField("ReachCode") > -1 Then pRowM.Value(pRowM.Fields.FindField("ReachCode")) = pReach.ReachCode
                    If pTableM.Fields.FindField("FMeasure") > -1 Then pRowM.Value(pRowM.Fields.FindField("FMeasure")) = pReach.FMeas
                    If pTableM.Fields.FindField("TMeasure") > -1 Then pRowM.Value(pRowM.Fields.FindField("TMeasure")) = pReach.TMeas
                    ' Passing the shared strPermID ties each measure row to the feature. Example:
                    ' three reaches give one feature and three rows carrying the same identifier.
                    CalcAttributes(CType(pRowM, IObject), pReach.ReachCode, strPermID)
                    pRowM.Store()
                Else
                    pFeature = pEvtFC.CreateFeature()
                    pFeature.Shape = pPolyline
                    Dim pEnvTemp As IEnvelope
                    pEnvTemp = pPolyline.Envelope
                    ' In this branch the redraw extent is the union of every reach envelope; with
                    ' a measure table it is the final polyline's envelope instead.
                    pEnv.Union(pEnvTemp)
                    If pFeature.Fields.FindField("ReachCode") > -1 Then pFeature.Value(pFeature.Fields.FindField("ReachCode")) = pReach.ReachCode
                    If pFeature.Fields.FindField("FMeasure") > -1 Then pFeature.Value(pFeature.Fields.FindField("FMeasure")) = pReach.FMeas
                    If pFeature.Fields.FindField("TMeasure") > -1 Then pFeature.Value(pFeature.Fields.FindField("TMeasure")) = pReach.TMeas
                    ' Here CalcAttributes gets an empty identifier, and its return value is queued
                    ' as this feature's Permanent_Identifier for selection.
                    strPermID = CalcAttributes(pFeature, pReach.ReachCode, "")
                    pFeature.Store()
                    strSelMult = strSelMult & "'" & strPermID & "',"
                End If
            Next

            pEditor.StopOperation("Create HEM Events")
            bOpStarted = False
            SetHourglass(False)
            ' The trailing comma is dropped, so "'A','B'," becomes the clause Permanent_Identifier
            ' in ('A','B').
            strWhere = "Permanent_Identifier in (" & Left(strSelMult, strSelMult.Length - 1) & ")"

            pActiveView = GetAV()

            ' Selection and redraw happen only for a non-empty extent, which is first grown by 1.1
            ' about its centre; for example, a width of 100 becomes 110.
            If pEnv.IsEmpty = False Then
                pEnv.Expand(1.1, 1.1, True)
                pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeoSelection, Nothing, Nothing)

                SelectNewFeature(strWhere, pEvtFC)
                ' DoEvents lets pending window messages be processed between the selection and the
                ' redraws.
                System.Windows.Forms.Application.DoEvents()

                pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeoSelection, Nothing, Nothing)
                pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeography, Nothing, pEnv)
            End If

        Catch ex As COMException
            ' Both handlers return 0, which the String return type turns into "0"; a successful
            ' run reaches the end without a Return and yields Nothing.
            showErrorMessage(True, ex, "COM Error.")
            Return 0
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            Return 0
        Finally
            ' This abort fires only when an error left the operation open, because a successful
            ' run has already cleared the flag.
            If bOpStarted Then pEditor.AbortOperation()
            SetHourglass(False)
        End Try
    End Function
#End Region
End Module
