' Creates, replaces, validates and splits polygon Area Event features against NHDWaterbody
' features inside an ArcMap edit session. UpdateAreaEvent records the selected event as the
' original and switches to the sketch tool. ProcessNewAreaEvent then writes the reach code and
' attributes to the finished sketch in an edit operation, and checks it with ValidateAreaEvent. A
' failed check deletes the new feature; a passed check deletes the original. The calls share
' module-level state (m_Candidate, m_CandidateEvtSelect, m_pOrigAreaFeat, ChangeWaterbody,
' SelEventComplete, ResetSelectableLayerArray), so each method reads what an earlier one left
' behind. SetSelectableLayers must be paired with ResetSelectableLayers, and AcceptAreaSplit lets
' the user review the pieces that UpdateSplitAreaEvents gives new identifiers.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.EditorExt
Imports ESRI.ArcGIS.Location
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.NetworkAnalysis
Imports System.Runtime.InteropServices
Imports System.XML
Partial Module mdlShared

    ''' <summary>
    ''' The reach code source depends on the exact text of the selected edit task. "Create Area
    ''' Event - Partial Waterbody" reads m_Candidate.Route. "Update Area Event" reads m_Candidate
    ''' when ChangeWaterbody is set and m_CandidateEvtSelect otherwise. Every Exit Function path
    ''' returns the Boolean default False, and only the path that reaches the end returns True.
    ''' </summary>
    Public Function ProcessNewAreaEvent(ByVal pFeat As IFeature, ByVal pEditor As ESRI.ArcGIS.Editor.IEditor3) As Boolean
        'Purpose: Create/Update Area Event attributes
        'Called by: clsEditorEvents: EditorEvents_OnSketchFinished

        Dim pDS As IDataset
        Dim pFeatClass As IFeatureClass
        Dim lWBOID As Long = 0
        Dim sPID As String
        Dim sRch As String
        Dim sMsg As String

        Dim pWBFeat As IFeature
        Dim pAV As IActiveView
        Try
            pAV = GetAV()
            pFeatClass = GetFCFromTOC("NHDWATERBODY", "", Nothing)
            If pFeatClass Is Nothing Then
                MsgBox("No waterbody featureclass found in map document.", MsgBoxStyle.Information, "HEM Error")
                Exit Function
            End If

            pDS = pFeatClass
            ' The waterbody class's workspace is kept in shared state, so the reach date lookup
            ' further down reads from the same workspace as the waterbody search.
            RouteWorkspace = pDS.Workspace

            If mUCEditTask.cboEditTask.SelectedItem = "Create Area Event - Partial Waterbody" Then
                sRch = m_Candidate.Route
            ElseIf mUCEditTask.cboEditTask.SelectedItem = "Update Area Event" Then
                If ChangeWaterbody Then
                    sRch = m_Candidate.Route
                Else
                    sRch = m_CandidateEvtSelect.Route
                End If
                ' A blank route, for example "   " after Trim, falls back to the candidate's own
                ' waterbody feature instead of a reach code query.
                If sRch.Trim = "" Then
                    pWBFeat = m_Candidate.Feature
                Else
                    pWBFeat = GetWBFeatByReach(sRch)
                End If
            End If


            'Verify the event reachcode
            If AllowNullBlankReach = False Then
                ' This rejection happens before StartOperation, so there is no operation to abort;
                ' the sketch is deleted directly, and errors during that cleanup are ignored.
                If Trim(sRch) = "" Then
                    MsgBox("Null or Blank values for Reachcode are not permitted." & vbCr & _
                    "Use 'Edit Tools>Options' to adjust Area Event validation rules.", _
                    MsgBoxStyle.Information, "HEM: Area Events")

                    Try
                        'Delete the sketch
                        pFeat.Delete()
                        pAV.PartialRefresh(esriViewDrawPhase.esriViewGeoSelection, Nothing, pAV.Extent)
                        pAV.PartialRefresh(esriViewDrawPhase.esriViewGeography, Nothing, pAV.Extent)
                    Catch ex As Exception
                    End Try

                    Exit Function
                End If
            End If
            'Start the edit operation
            pEditor.StartOperation()

            'Set Reachcode attribute value
            If pFeat.Fields.FindField("ReachCode") > -1 Then pFeat.Value(pFeat.Fields.FindField("ReachCode")) = sRch & ""

            ' The dialog is modal and is opened while the edit operation is still open, so the
            ' operation stays pending until the user closes it.
            If CalcSrcFeatID = True Then
                If pFeat.Fields.FindField("Source_FeatureID") > -1 Then
                    Dim pfrmSrcFeatID As New frmSrcFeatID
                    pfrmSrcFeatID.ShowDialog()
                End If
            End If

            'Update the attributes
            If Not (mUCEditTask.cboEditTask.SelectedItem = "Update Area Event") Then
                ' For creation the Permanent_Identifier comes from CalcAttributes; for updates
                ' sPID is assigned later by UpdateAttributes in the validation branches.
                sPID = CalcAttributes(pFeat, sRch, "")
            End If

            'Store the changes in the edit buffer
            pFeat.Store()

            'Stop editing..save edits.
            pEditor.StopOperation(mUCEditTask.cboEditTask.SelectedItem)
            ' SelEventComplete is cleared as soon as the first operation commits, whatever the
            ' validation result below.
            SelEventComplete = False

            'Validate against the selected NHDWaterbody feature
            If mUCEditTask.cboEditTask.SelectedItem = "Create Area Event - Partial Waterbody" Then
                If ValidateAreaEvents Then
                    ' The new feature has already been stored by this point, so a failed
                    ' validation removes it with a separate delete rather than an abort.
                    If Not ValidateAreaEvent(pFeat, m_Candidate.Feature, False) Then
                        If MetadataSessionON Then
                            If pFeat.Fields.FindField("COMID") > 0 Then
                                ' Before the feature is deleted, its COMID value is cast to Long
                                ' and dropped from metadata tracking.
                                lWBOID = CLng(pFeat.Value(pFeat.Fields.FindField("COMID")))
                                'Remove the COMID value from TRACKCOMID table
                                RemoveIDFromFeat2Meta(lWBOID)
                            End If
                        End If

                        Dim pPE As New PointEvents
                        pPE.DeleteEvent(GetHEMApp, pFeat)
                        pPE = Nothing
                    End If
                End If
            ElseIf mUCEditTask.cboEditTask.SelectedItem = "Update Area Event" Then
                ' The outcome has three cases. A pass copies attributes from the original and
                ' deletes the original. A failure deletes the new feature, restores the select
                ' tool and leaves early with False. With validation switched off, the original is
                ' replaced unconditionally.
                If ValidateAreaEvents Then
                    If ValidateAreaEvent(pFeat, pWBFeat, False) Then
                        'Set the attributes of the Events
                        sPID = UpdateAttributes(pFeat, m_pOrigAreaFeat, "UPDATE", Nothing)
                        'Delete the old event feature
                        Dim pPE As New PointEvents
                        pPE.DeleteEvent(GetHEMApp, m_pOrigAreaFeat)
                        pPE = Nothing
                    Else
                        If MetadataSessionON Then
                            If pFeat.Fields.FindField("COMID") > 0 Then
                                lWBOID = CLng(pFeat.Value(pFeat.Fields.FindField("COMID")))
                                'Remove the COMID value from TRACKCOMID table
                                RemoveIDFromFeat2Meta(lWBOID)
                            End If
                        End If
                        'Delete the new (unsuccessful) Area Event
                        Dim pPE As New PointEvents
                        pPE.DeleteEvent(GetHEMApp, pFeat)
                        pPE = Nothing
                        Dim pItem As ICommandItem
                        ' The command is looked up by its ID and made the active tool, so the user
                        ' is back in event selection after a rejected update.
                        pItem = Application.Document.CommandBars.Find("HEM_Event_Select")
                        Application.CurrentTool = pItem
                        Exit Function
                    End If
                Else
                    'Set the attributes of the Events
                    sPID = UpdateAttributes(pFeat, m_pOrigAreaFeat, "UPDATE", Nothing)
                    'Delete the old event feature
                    Dim pPE As New PointEvents
                    pPE.DeleteEvent(GetHEMApp, m_pOrigAreaFeat)
                    pPE = Nothing
                End If
                'must update reachcode attribute to m_Candidate.Route if change
                'reachcode has been selected from form
                If ChangeWaterbody Then
                    ' These fields are written after UpdateAttributes, so they end up with the
                    ' newly chosen reach's code and date whatever UpdateAttributes set.
                    If pFeat.Fields.FindField("REACHCODE") > -1 Then pFeat.Value(pFeat.Fields.FindField("REACHCODE")) = sRch
                    If pFeat.Fields.FindField("REACHSMDATE") > -1 Then pFeat.Value(pFeat.Fields.FindField("REACHSMDATE")) = GetReachSMDate(RouteWorkspace, sRch)

                End If

                ' A second operation is needed because the first one was already stopped. Clearing
                ' ChangeWaterbody afterwards makes the next update read its reach from
                ' m_CandidateEvtSelect again.
                pEditor.StartOperation()
                'Store the changes in the edit buffer
                pFeat.Store()
                pEditor.StopOperation("HEM: Update Attributes")
                ChangeWaterbody = False

                If Not m_frmEvtSync Is Nothing Then
                    m_frmEvtSync.RefreshGridRow()
                End If

                If Not m_frmSyncQC Is Nothing Then
                    If pFeat.Fields.FindField("SyncApproved") > 0 Then
                        ' Marking the event approved runs in its own operation, so it can be
                        ' undone separately from the attribute update.
                        pEditor.StartOperation()
                        pFeat.Value(pFeat.Fields.FindField("SyncApproved")) = 1
                        pFeat.Store()
                        pEditor.StopOperation("HEM: Set Approved")
                    End If
                    ' The OID is added only for this grid refresh, and the list is emptied right
                    ' after so the next call starts with no entries.
                    m_frmSyncQC.NewOIDs.Add(CStr(pFeat.OID))
                    m_frmSyncQC.UpdateDataGrid()
                    m_frmSyncQC.NewOIDs.RemoveAll()
                End If
            End If

            ' Single quotes in the identifier are doubled for SQL, so ab'c becomes
            ' Permanent_Identifier = 'ab''c'.
            Dim sPIDFilter As String = "Permanent_Identifier = '" & Replace(sPID, "'", "''") & "'"

            'Refresh the view
            pAV.PartialRefresh(esriViewDrawPhase.esriViewGeoSelection, Nothing, Nothing)
            'Select the event and fldCommon with the new PID
            SelectNewFeature(sPIDFilter, pFeat.Class)
            'Refresh TOC
            pAV.PartialRefresh(esriViewDrawPhase.esriViewGeoSelection, Nothing, Nothing)
            pAV.PartialRefresh(esriViewDrawPhase.esriViewGeography, Nothing, Nothing)

            'Reset edit/selection tools
            If Not (mUCEditTask.cboEditTask.SelectedItem = "Create Area Event - Partial Waterbody") Then
                ' Only non-creation tasks switch back to the select tool; creation leaves the
                ' current tool active.
                Dim pItem As ICommandItem
                pItem = Application.Document.CommandBars.Find("HEM_Event_Select")
                Application.CurrentTool = pItem
            End If

            Return True
        Catch eComEx As COMException
            ' Abandons whatever operation may still be open when the error happened.
            Try
                ' The abort is wrapped because the error may come before StartOperation or after
                ' StopOperation, when no operation is open; its own failure is ignored.
                pEditor.AbortOperation()
            Catch
            End Try
            SelEventComplete = False
            showErrorMessage(True, eComEx, "COM Error.")
            Return False
        Catch ex As Exception
            Try
                ' Same guarded abort as for COM errors; SelEventComplete is also cleared, so no
                ' half-finished selection state remains.
                pEditor.AbortOperation()
            Catch
            End Try
            showErrorMessage(True, ex, "HEM Error")
            SelEventComplete = False

            Return False
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Prepares a replacement: the selected event is kept as m_pOrigAreaFeat, which
    ''' ProcessNewAreaEvent later deletes once the new sketch is accepted. If nothing is selected,
    ''' nothing changes.
    ''' </summary>
    Public Sub UpdateAreaEvent()
        'Purpose: Initialize the process for updating an existing Area Event feature
        'Called by: cmdEventSelect_Click() in frmEvents.vb
        Try
            If m_CandidateEvtSelect Is Nothing Then Exit Sub
            m_pOrigAreaFeat = m_CandidateEvtSelect.Feature

            SelEventComplete = True

            'Set the Draw Tool to "HEM_Event_Sketch_Tool_10"
            Dim pItem As ICommandItem
            pItem = Application.Document.CommandBars.Find("HEM_Event_Sketch_Tool_10")
            Application.CurrentTool = pItem

        Catch eComEx As COMException
            showErrorMessage(True, eComEx, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "COM Error.")
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Validation runs in two stages. First a spatial search confirms that the event intersects at
    ''' least one waterbody. Then a Within test runs against the given waterbody, and if that fails,
    ''' a dialog decides the result. Because the intersect check runs first, its message takes
    ''' precedence over the missing-waterbody message.
    ''' </summary>
    Public Function ValidateAreaEvent(ByVal pNewFeat As IFeature, ByVal pWBFeat As IFeature, Optional ByVal bAuto As Boolean = False) As Boolean
        'Purpose: Checks if new event feature is within the selected waterbody
        'Inputs: the feature to check and the waterbody feature
        'Called by: clsEditorEvents: EditorEvents_OnSketchFinished
        Dim pFeatLayer As IFeatureLayer
        Dim pFeatClass As IFeatureClass
        Dim pFeatCur As IFeatureCursor
        Dim pSFilter As ISpatialFilter
        Dim pFeat As IFeature
        Dim pRel As IRelationalOperator
        Dim sMsg As String = ""

        Dim lCount As Integer = 0

        Dim bReturn As Boolean = True
        Try

            'Next make sure NewFeature is within WB feature
            'Get WB feature layers that intersect the new feature
            pFeatLayer = GetWBLayer()
            If pFeatLayer Is Nothing Then
                MsgBox("Could not find NHDWATERBODY layer in TOC.", MsgBoxStyle.Information, "HEM: Validate Area Event")
                Return False
            End If


            pFeatClass = pFeatLayer.FeatureClass

            pSFilter = New SpatialFilter
            With pSFilter
                .Geometry = pNewFeat.ShapeCopy
                ' The geometry field name comes from the event's class but is applied to the
                ' waterbody class, so both classes must use the same shape field name.
                .GeometryField = CType(pNewFeat.Class, IFeatureClass).ShapeFieldName
                .SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
            End With

            pFeatCur = pFeatClass.Search(pSFilter, False)
            ' Only the first row is read, because the search only needs to know whether any
            ' waterbody intersects.
            pFeat = pFeatCur.NextFeature
            If pFeat Is Nothing Then
                MsgBox("New Area Event is not within an existing Waterbody feature." & vbNewLine, MsgBoxStyle.OkOnly)

                Return False
            End If


            'look through all returned WB features in map that are within NewFeat Extent
            If pWBFeat Is Nothing Then
                MsgBox("No waterbody found for this reachcode.", MsgBoxStyle.Information, "HEM: Validate Area Event")
                ' A missing waterbody also cancels any pending waterbody change.
                ChangeWaterbody = False
                Return False
            End If
            Dim frmVldtArea As New frmValidateArea
            pRel = pNewFeat.ShapeCopy
            ' Both operands are shape copies, so the test never touches stored geometry. An event
            ' lying entirely inside the waterbody returns True and skips the dialog.
            If Not pRel.Within(pWBFeat.ShapeCopy) Then
                'Check for split geometries
                With frmVldtArea
                    .NewFeat = pNewFeat
                    .WBFeat = pWBFeat
                    .InputAuto = bAuto
                    .ShowDialog()
                    ' The dialog is modal; its SuccessfulValidation flag is read after it closes
                    ' and becomes the return value.
                    bReturn = .SuccessfulValidation
                End With
            End If
            frmVldtArea = Nothing

            Return bReturn
        Catch eComEx As COMException

            showErrorMessage(True, eComEx, "COM Error.")
            Return False
        Catch ex As Exception
            showErrorMessage(True, ex, "COM Error.")
            Return False
        Finally
            pFeatCur = Nothing
            pFeatClass = Nothing
            pFeatLayer = Nothing
            pSFilter = Nothing
            ' Dropping the references and forcing a collection lets the COM cursor wrappers be
            ' finalized right away.
            System.GC.Collect()
        End Try

    End Function
    ''' <summary>
    ''' Makes each valid feature layer outside EditWorkspace unselectable. Only layers that were
    ''' selectable are recorded, so ResetSelectableLayers never enables a layer the user had
    ''' switched off. A second call records nothing new, because those layers are already
    ''' unselectable.
    ''' </summary>
    Public Sub SetSelectableLayers()
        'Purpose:  Make all layers except currently selected not selectable 
        'Date: 5/8/07

        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim pEnumLayer As IEnumLayer
        Dim pFeatureLayer As IFeatureLayer
        Dim uidEnumLayer As UID
        Dim pDS As IDataset
        Try

            uidEnumLayer = New UID
            pMxDoc = GetHEMApp.Document
            pMap = pMxDoc.FocusMap
            uidEnumLayer.Value = "{40A9E885-5533-11d0-98BE-00805F7CED21}"

            ' Passing True makes the enumeration recursive, so layers inside group layers are
            ' included.
            pEnumLayer = pMap.Layers(uidEnumLayer, True)
            pFeatureLayer = pEnumLayer.Next()

            Do While Not pFeatureLayer Is Nothing
                If pFeatureLayer.Valid Then
                    pDS = pFeatureLayer.FeatureClass
                    ' "Is" compares object references, so a layer counts as editable only when it
                    ' shares the very same workspace object.
                    If Not pDS.Workspace Is EditWorkspace Then
                        If pFeatureLayer.Selectable Then ResetSelectableLayerArray.Add(pFeatureLayer)
                        pFeatureLayer.Selectable = False
                    End If
                End If
                pFeatureLayer = pEnumLayer.Next()
            Loop
            ' Refreshes the table of contents so the changed selectable flags show.
            pMxDoc.UpdateContents()

        Catch eComEx As COMException
            showErrorMessage(True, eComEx, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try


    End Sub
    ''' <summary>
    ''' Restores every recorded layer and then empties the list, so a repeated call does nothing.
    ''' Any error is silently ignored.
    ''' </summary>
    Public Sub ResetSelectableLayers()
        Dim i As Integer = 0
        Dim pFeatureLayer As IFeatureLayer

        Try
            For i = 0 To ResetSelectableLayerArray.Count - 1
                pFeatureLayer = ResetSelectableLayerArray.Element(i)
                pFeatureLayer.Selectable = True
            Next i
            ResetSelectableLayerArray.RemoveAll()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Finds every feature in the current edit layer that still carries the original reach code and
    ''' Permanent_Identifier, which is what the split pieces share. It outlines each in red and
    ''' returns True only when the user answers Yes. Any error returns False without a message.
    ''' </summary>
    Public Function AcceptAreaSplit(ByVal pEditor As ESRI.ArcGIS.Editor.IEditor) As Boolean
        Dim pEditLayers As IEditLayers
        Dim pFeatureClass As IFeatureClass
        Dim pFeatureCursor As IFeatureCursor
        Dim pFeature As IFeature
        Dim pMxDoc As IMxDocument
        Dim pQF As IQueryFilter

        pQF = New QueryFilterClass
        Dim sPID, sRoute As String
        Dim iSelCnt As Integer = 1
        Try

            pMxDoc = pEditor.Parent.Document
            pEditLayers = CType(pEditor, IEditLayers)
            pFeatureClass = pEditLayers.CurrentLayer.FeatureClass

            sRoute = m_CandidateEvtSelect.Route
            sPID = m_CandidateEvtSelect.ID
            With pQF
                ' Both values have their quotes doubled; this is the same filter
                ' UpdateSplitAreaEvents uses, so the user reviews exactly the features that method
                ' rewrites.
                .WhereClause = "ReachCode = '" & Replace(sRoute, "'", "''") & "' AND Permanent_Identifier = '" & Replace(sPID, "'", "''") & "'"
            End With

            pFeatureCursor = pFeatureClass.Search(pQF, False)
            pFeature = pFeatureCursor.NextFeature
            Do While Not pFeature Is Nothing
                DrawPolygon(pFeature.ShapeCopy, RGB(255, 0, 0))
                pFeature = pFeatureCursor.NextFeature
            Loop

            If MsgBox("Accept these split geometries?", MsgBoxStyle.YesNo, "HEM: Split Event") = MsgBoxResult.No Then
                Return False
            End If
            Return True
        Catch ex As Exception
            Return False
        Finally
            pFeatureCursor = Nothing
            System.GC.Collect()
        End Try
    End Function

    ''' <summary>
    ''' Gives each split piece its own identity in one "Split Area Event" operation. Each matching
    ''' row gets a new GUID, ID values, Permanent_Identifier and EventDate, and then the selection
    ''' state and layer selectability are reset.
    ''' </summary>
    Public Sub UpdateSplitAreaEvents(ByVal pEditor As ESRI.ArcGIS.Editor.IEditor)
        'Purpose:  Turn small polygons into Events
        Dim pEditLayers As IEditLayers
        Dim pFeatureClass As IFeatureClass
        Dim pFeatureCursor As IFeatureCursor
        Dim pFeature As IFeature
        Dim pMxDoc As IMxDocument
        Dim pQF As IQueryFilter

        pQF = New QueryFilterClass
        Dim sPID, sRoute As String
        Dim iSelCnt As Integer = 1
        Dim sIDs As String
        Try
            pMxDoc = pEditor.Parent.Document
            ' The header is built from the original event before m_CandidateEvtSelect is cleared.
            ' With OID field OBJECTID and OID 12 it reads "Feature Split  OBJECTID: 12".
            sIDs = "Feature Split  " & m_CandidateEvtSelect.Feature.Class.OIDFieldName & _
                    ": " & CStr(m_CandidateEvtSelect.Feature.OID) & vbCr & vbCr & _
                    "Split Results:" & vbCr
            pEditLayers = CType(pEditor, IEditLayers)
            pFeatureClass = pEditLayers.CurrentLayer.FeatureClass

            sRoute = m_CandidateEvtSelect.Route
            sPID = m_CandidateEvtSelect.ID
            With pQF
                .WhereClause = "ReachCode = '" & Replace(sRoute, "'", "''") & "' AND Permanent_Identifier = '" & Replace(sPID, "'", "''") & "'"
            End With

            ' The filter text is fixed when the cursor is opened, so reassigning sPID inside the
            ' loop doesn't change which rows are returned.
            pFeatureCursor = pFeatureClass.Search(pQF, False)
            pEditor.StartOperation()
            pFeature = pFeatureCursor.NextFeature
            Do While Not pFeature Is Nothing

                'Create new PID
                sPID = GetNewGuid
                'Fill out attributes
                CalcIDValues(pFeature, sPID, True)
                ' ID and Permanent_Identifier are written only when those fields exist, and both
                ' get the same new GUID.
                If pFeature.Fields.FindField("ID") > -1 Then pFeature.Value(pFeature.Fields.FindField("ID")) = sPID

                If pFeature.Fields.FindField("Permanent_Identifier") > -1 Then pFeature.Value(pFeature.Fields.FindField("Permanent_Identifier")) = sPID
                ' EventDate is written without a FindField check, so the class must have it;
                ' otherwise the write raises and the catch aborts the whole split operation.
                pFeature.Value(pFeature.Fields.FindField("EventDate")) = Now
                pFeature.Store()
                ' Each piece adds a numbered line, so two pieces produce lines "1." and "2." with
                ' their upper-cased GUIDs.
                sIDs &= "   " & iSelCnt & ". ReachCode: " & sRoute & "  PermID: " & UCase(sPID) & vbCrLf
                iSelCnt += 1

                pFeature = pFeatureCursor.NextFeature
            Loop
            pEditor.StopOperation("Split Area Event")

            ' The selection is finished here, so the shared candidate is cleared and the layers
            ' that SetSelectableLayers turned off become selectable again.
            SelEventComplete = False
            m_CandidateEvtSelect = Nothing
            ResetSelectableLayers()
            pMxDoc.UpdateContents()

            MsgBox(sIDs, MsgBoxStyle.Information, "HEM: Split Event")
        Catch eComEx As COMException
            Try
                pEditor.AbortOperation()
            Catch
            End Try
            showErrorMessage(True, eComEx, "COM Error.")
        Catch ex As Exception
            Try
                pEditor.AbortOperation()
            Catch
            End Try
            showErrorMessage(True, ex, "HEM Error")
        Finally
            pFeatureCursor = Nothing
            System.GC.Collect()
        End Try

    End Sub

    ''' <summary>
    ''' Returns the first waterbody whose ReachCode matches, in cursor order, or Nothing if none
    ''' matches or an error is shown. Setting pFeat to Nothing in Finally doesn't affect the result,
    ''' because the Return value is evaluated before Finally runs.
    ''' </summary>
    Public Function GetWBFeatByReach(ByVal sRch As String) As IFeature
        Dim pFLayer As IFeatureLayer
        Dim pQF As IQueryFilter = New QueryFilter
        Dim pFC As IFeatureClass
        Dim pFCur As IFeatureCursor
        Dim pFeat As IFeature

        Try

            pFLayer = GetWBLayer()
            pFC = pFLayer.FeatureClass
            If pFC Is Nothing Then Return Nothing

            ' Quotes are doubled, so a reach code containing ' still forms a valid filter.
            pQF.WhereClause = "ReachCode = '" & Replace(sRch, "'", "''") & "'"
            pFCur = pFC.Search(pQF, False)
            pFeat = pFCur.NextFeature
            If pFeat Is Nothing Then Return Nothing
            Return pFeat

        Catch eComEx As COMException
            showErrorMessage(True, eComEx, "COM Error.")
            Return Nothing
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            Return Nothing
        Finally
            pFC = Nothing
            pFLayer = Nothing
            pFCur = Nothing
            pFeat = Nothing
            GC.Collect()
        End Try

    End Function

    ''' <summary>
    ''' Searches the waterbodies that intersect the geometry. No match returns Nothing, and exactly
    ''' one match returns that feature directly. Two or more, for example three, are all put in a
    ''' set and handed to SelEvents, and the result is then read from m_Candidate.
    ''' </summary>
    Public Function GetWBFeatByShape(ByVal pInGeom As IGeometry) As IFeature

        Try

            Dim pFC As IFeatureClass
            Dim pFLayer As IFeatureLayer
            Dim pFeat As IFeature
            Dim pFeatCur As IFeatureCursor
            Dim pSpatialFilter As ISpatialFilter
            Dim pSet As ESRI.ArcGIS.esriSystem.ISet

            pSpatialFilter = New ESRI.ArcGIS.Geodatabase.SpatialFilter
            pSet = New ESRI.ArcGIS.esriSystem.Set
            ' The candidate is cleared first, so if SelEvents assigns none, Nothing is returned
            ' rather than an earlier candidate; the zero and one match paths also leave it
            ' cleared.
            m_Candidate = Nothing
            pFLayer = GetWBLayer()
            pFC = pFLayer.FeatureClass
            With pSpatialFilter
                .Geometry = pInGeom
                .GeometryField = "SHAPE"
                .SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
            End With

            pFeatCur = pFC.Search(pSpatialFilter, False)
            pFeat = pFeatCur.NextFeature
            If pFeat Is Nothing Then Return Nothing

            ' FeatureCount runs a second query with the same filter; a count of 1 means the row
            ' already fetched is the only match.
            If pFC.FeatureCount(pSpatialFilter) = 1 Then Return pFeat

            Do While Not pFeat Is Nothing
                pSet.Add(pFeat)
                pFeat = pFeatCur.NextFeature
            Loop

            'Loop through and add any perm streams in range to the candidate set
            SelEvents(pSet)
            ' SelEventComplete is cleared once the candidate choice is done, whatever candidate
            ' SelEvents picked.
            SelEventComplete = False
            If m_Candidate Is Nothing Then Return Nothing
            If Not m_Candidate.Feature Is Nothing Then
                Return m_Candidate.Feature
            Else
                Return Nothing
            End If
        Catch eComEx As COMException
            showErrorMessage(True, eComEx, "COM Error.")
            Return Nothing
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            Return Nothing
        Finally
        End Try

    End Function

End Module
