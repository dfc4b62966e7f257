' Rewrites an existing point or line event feature from new geometry and the route positions held
' by one or two clsEMFlag objects, wrapping each change in an ArcMap editor operation that is
' aborted if an error is caught. Point events, and line events in classes where IsMultiEvent is
' true, are updated in place. Line events in other classes are split into one new record per reach
' taken from the shared GetFinalReachColl collection. UpdateMultiRouteEvtTab reads that same
' collection to rebuild a companion "_M" table, so the collection must describe the current event
' when either is called. Open QC forms receive the affected OIDs, and the result is selected
' through a Permanent_Identifier where clause.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesGDB
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Location

Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.CartoUI
Imports ESRI.ArcGIS.NetworkAnalysis
Partial Module mdlShared

    '=====================================   Variables     ===========================================================

    Public Function UpdateHEMEvent(ByVal pFeatureUpdate As IFeature, ByVal pInGeom As IGeometry, ByVal pType As String, ByVal pStartFLag As clsEMFlag, Optional ByVal pEndFlag As clsEMFlag = Nothing) As String



        Dim pActiveView As IActiveView
        Dim pEnv As IEnvelope
        Dim sFilter As String = ""
        Dim pUpdateFE As IFeature
        Dim GUID As String = ""
        Dim pFeatureBuffer As IFeatureBuffer
        Dim pNewFeatureBuffer As IFeatureBuffer
        Dim pEditor As IEditor
        Dim sRoute As String
        Dim sRouteT As String
        Dim lActiveViewEvents As Long
        Dim logEventID As Long = 0

        Dim pUID As New UID
        Dim pWorkspace As IWorkspace
        Dim pDataset As IDataset
        Dim pFCursor As IFeatureCursor
        Dim pIFCs As IFeatureCursor
        Dim pFeatureClass As IFeatureClass
        Dim pObjectClass As IObjectClass

        ' The feature's class is assigned straight to an IFeatureClass, so the feature must belong
        ' to a feature class and not to a plain table.
        pObjectClass = pFeatureUpdate.Class
        pFeatureClass = pObjectClass

        Try

            pDataset = pFeatureClass
            ' The workspace is kept so the catch blocks can ask IsInEditOp whether an edit
            ' operation is open before aborting.
            pWorkspace = pDataset.Workspace
            Dim pApp As IApplication
            pApp = GetHEMApp
            pUID.Value = "{F8842F20-BB23-11D0-802B-0000F8037368}" 'editor GUID
            pEditor = pApp.FindExtensionByCLSID(pUID)

            ' pType picks the branch. Any value other than "POINT" or "LINE" makes no edit, still
            ' runs the refresh and selection below with an empty filter, and returns an empty
            ' string.
            If pType = "POINT" Then

                ' A fresh point takes only X, Y and the spatial reference from the clone, so any Z
                ' or M values on the input point are not carried onto the stored shape.
                Dim pPointToEN As IPoint = New ESRI.ArcGIS.Geometry.Point
                Dim pPoint As IPoint

                pPoint = Clone(pInGeom)

                pPointToEN.X = pPoint.X
                pPointToEN.Y = pPoint.Y
                pPointToEN.SpatialReference = pPoint.SpatialReference
                pPointToEN.Project(pPoint.SpatialReference)
                ' The edit operation opens only after the geometry is prepared, so a failure in
                ' Clone happens with no operation open and IsInEditOp keeps the catch from
                ' aborting.
                pEditor.StartOperation()

                pFeatureUpdate.Shape = pPointToEN

                sRoute = pStartFLag.Route

                ' ID and Permanent_Identifier each get a new GUID when blank. When both fields
                ' exist, GUID ends up holding Permanent_Identifier, and that is the value returned
                ' and used in the selection filter.
                If pFeatureUpdate.Fields.FindField("ID") > -1 Then
                    GUID = CStr(pFeatureUpdate.Value(pFeatureUpdate.Fields.FindField("ID")))
                    If Trim(GUID) = "" Then
                        GUID = GetNewGuid
                        pFeatureUpdate.Value(pFeatureUpdate.Fields.FindField("ID")) = GUID
                    End If
                End If

                If pFeatureUpdate.Fields.FindField("Permanent_Identifier") > -1 Then
                    GUID = CStr(pFeatureUpdate.Value(pFeatureUpdate.Fields.FindField("Permanent_Identifier")))
                    If Trim(GUID) = "" Then
                        GUID = GetNewGuid()
                        pFeatureUpdate.Value(pFeatureUpdate.Fields.FindField("Permanent_Identifier")) = GUID
                    End If
                End If

                ' A point's ReachCode and Measure come from the start flag only; pEndFlag is not
                ' read in this branch.
                If pFeatureUpdate.Fields.FindField("ReachCode") > -1 Then
                    pFeatureUpdate.Value(pFeatureUpdate.Fields.FindField("ReachCode")) = sRoute
                End If
                If pFeatureUpdate.Fields.FindField("Measure") > -1 Then
                    pFeatureUpdate.Value(pFeatureUpdate.Fields.FindField("Measure")) = pStartFLag.GetPointMeas
                End If

                If pFeatureUpdate.Fields.FindField("EventDate") > -1 Then
                    pFeatureUpdate.Value(pFeatureUpdate.Fields.FindField("EventDate")) = Now
                End If
                If pFeatureUpdate.Fields.FindField("ReachSMDate") > -1 Then
                    pFeatureUpdate.Value(pFeatureUpdate.Fields.FindField("ReachSMDate")) = pStartFLag.ReachSMDate
                End If

                ' Approval flags are set to 1 only while the matching QC form is open.
                If m_frmSyncQC IsNot Nothing Then
                    If pFeatureUpdate.Fields.FindField("SyncApproved") > 0 Then
                        pFeatureUpdate.Value(pFeatureUpdate.Fields.FindField("SyncApproved")) = 1
                    End If
                End If
                If m_frmImportQC IsNot Nothing Then
                    If pFeatureUpdate.Fields.FindField("HEMImpApproved") > 0 Then
                        pFeatureUpdate.Value(pFeatureUpdate.Fields.FindField("HEMImpApproved")) = 1
                    End If
                End If
                If pFeatureUpdate.Fields.FindField("COMID") > -1 Or pFeatureUpdate.Fields.FindField("Permanent_Identifier") > -1 Then
                    ' CalcIDValues runs before Store, so any values it writes onto the feature are
                    ' saved within the same edit operation.
                    CalcIDValues(pFeatureUpdate, GUID, False)
                End If
                pFeatureUpdate.Store()
                pEditor.StopOperation("Update HEM Event")
                pApp.StatusBar.Message(0) = "Update Event " & GUID & " at X: " & pPointToEN.X & ",  Y: " & pPointToEN.Y
                ' Single quotes in the GUID are doubled so they cannot end the SQL literal. The
                ' second term excludes an identifier of a single space.
                sFilter = "Permanent_Identifier = '" & Replace(GUID, "'", "''") & "' AND Permanent_Identifier <> ' '"

                If m_frmSyncQC IsNot Nothing Then
                    ' Each OID is queued, the grid is refreshed, and the list is then cleared so
                    ' the next update starts from an empty list.
                    m_frmSyncQC.NewOIDs.Add(pFeatureUpdate.OID)
                    m_frmSyncQC.UpdateDataGrid()
                    m_frmSyncQC.NewOIDs.RemoveAll()
                End If

                If m_frmImportQC IsNot Nothing Then
                    m_frmImportQC.NewOIDs.Add(pFeatureUpdate.OID)
                    m_frmImportQC.UpdateDataGrid()
                    m_frmImportQC.NewOIDs.RemoveAll()
                End If

            ElseIf pType = "LINE" Then
                ' When true, one feature may span several routes, so the event stays a single
                ' feature whatever routes the two flags fall on.
                Dim bMultiEvent As Boolean = IsMultiEvent(pFeatureClass)
                If bMultiEvent Then
                    Dim pPolyline As IPolyline = Clone(pInGeom)
                    pPolyline.SpatialReference = pInGeom.SpatialReference
                    pPolyline.Project(pInGeom.SpatialReference)
                    ' The polyline is simplified, and its M and Z awareness is turned off, so the
                    ' stored shape carries neither measures nor heights.
                    Simplify(CType(pPolyline, ITopologicalOperator2))

                    pEditor.StartOperation()
                    Dim pMAware As IMAware
                    pMAware = pPolyline
                    pMAware.MAware = False

                    Dim pZaware As IZAware
                    pZaware = pPolyline
                    pZaware.ZAware = False

                    sRoute = pStartFLag.Route
                    ' LINE callers must pass pEndFlag. Because the parameter defaults to Nothing,
                    ' reading Route on it raises an error, which the catch reports.
                    sRouteT = pEndFlag.Route
                    pFeatureUpdate.Shape = pPolyline

                    If pFeatureUpdate.Fields.FindField("ID") > -1 Then
                        GUID = CStr(pFeatureUpdate.Value(pFeatureUpdate.Fields.FindField("ID")))
                        If Trim(GUID) = "" Then
                            GUID = GetNewGuid()
                            pFeatureUpdate.Value(pFeatureUpdate.Fields.FindField("ID")) = GUID
                        End If
                    End If
                    If pFeatureUpdate.Fields.FindField("Permanent_Identifier") > -1 Then
                        GUID = CStr(pFeatureUpdate.Value(pFeatureUpdate.Fields.FindField("Permanent_Identifier")))
                        If Trim(GUID) = "" Then
                            GUID = GetNewGuid
                            pFeatureUpdate.Value(pFeatureUpdate.Fields.FindField("Permanent_Identifier")) = GUID
                        End If
                    End If

                    If pFeatureUpdate.Fields.FindField("FReachCode") > -1 Then
                        pFeatureUpdate.Value(pFeatureUpdate.Fields.FindField("FReachCode")) = sRoute
                    End If
                    If pFeatureUpdate.Fields.FindField("TReachCode") > -1 Then
                        pFeatureUpdate.Value(pFeatureUpdate.Fields.FindField("TReachCode")) = sRouteT
                    End If
                    ' On a single route the measures are ordered so that FMeasure is the smaller
                    ' one. For example, start 70 and end 30 store FMeasure 30 and TMeasure 70.
                    ' Across two routes each measure belongs to its own reach, so the start always
                    ' goes to From and the end to To.
                    If sRoute = sRouteT Then

                        If pStartFLag.GetPointMeas > pEndFlag.GetPointMeas Then
                            If pFeatureUpdate.Fields.FindField("FMeasure") > -1 Then
                                pFeatureUpdate.Value(pFeatureUpdate.Fields.FindField("FMeasure")) = pEndFlag.GetPointMeas
                            End If

                            If pFeatureUpdate.Fields.FindField("TMeasure") > -1 Then
                                pFeatureUpdate.Value(pFeatureUpdate.Fields.FindField("TMeasure")) = pStartFLag.GetPointMeas
                            End If
                        Else
                            If pFeatureUpdate.Fields.FindField("FMeasure") > -1 Then
                                pFeatureUpdate.Value(pFeatureUpdate.Fields.FindField("FMeasure")) = pStartFLag.GetPointMeas
                            End If

                            If pFeatureUpdate.Fields.FindField("TMeasure") > -1 Then
                                pFeatureUpdate.Value(pFeatureUpdate.Fields.FindField("TMeasure")) = pEndFlag.GetPointMeas
                            End If
                        End If
                    Else
                        If pFeatureUpdate.Fields.FindField("FMeasure") > -1 Then
                            pFeatureUpdate.Value(pFeatureUpdate.Fields.FindField("FMeasure")) = pStartFLag.GetPointMeas
                        End If

                        If pFeatureUpdate.Fields.FindField("TMeasure") > -1 Then
                            pFeatureUpdate.Value(pFeatureUpdate.Fields.FindField("TMeasure")) = pEndFlag.GetPointMeas
                        End If

                    End If
                    If pFeatureUpdate.Fields.FindField("EventDate") > -1 Then
                        pFeatureUpdate.Value(pFeatureUpdate.Fields.FindField("EventDate")) = Now
                    End If

                    ' Unlike the point branch, CalcIDValues here depends only on the COMID field
                    ' being present.
                    If pFeatureUpdate.Fields.FindField("COMID") > -1 Then
                        CalcIDValues(pFeatureUpdate, GUID, False)
                    End If

                    'set approved as yes so it will not be reprocessed
                    If m_frmSyncQC IsNot Nothing Then
                        If pFeatureUpdate.Fields.FindField("SyncApproved") > 0 Then
                            pFeatureUpdate.Value(pFeatureUpdate.Fields.FindField("SyncApproved")) = 1
                        End If
                    End If
                    If m_frmImportQC IsNot Nothing Then
                        If pFeatureUpdate.Fields.FindField("HEMImpApproved") > 0 Then
                            pFeatureUpdate.Value(pFeatureUpdate.Fields.FindField("HEMImpApproved")) = 1
                        End If
                    End If

                    pFeatureUpdate.Store()

                    pEditor.StopOperation("Update HEM Line Event")
                    If m_frmRepairCont IsNot Nothing Then
                        ' The repair form's error grid is updated only after the operation is
                        ' committed.
                        m_frmRepairCont.RemoveErrFromGrid()
                    End If

                    If m_frmSyncQC IsNot Nothing Then
                        ' OIDs are only queued here. The grid refresh and the clearing of the list
                        ' happen after the branch, below.
                        m_frmSyncQC.NewOIDs.Add(pFeatureUpdate.OID)
                    End If
                    If m_frmImportQC IsNot Nothing Then
                        m_frmImportQC.NewOIDs.Add(pFeatureUpdate.OID)
                    End If
                    pApp.StatusBar.Message(0) = "Update Line Event " & GUID & " for Start Route ID: " & sRoute & " and End Route ID: " & sRouteT

                    sFilter = "Permanent_Identifier = '" & Replace(GUID, "'", "''") & "' AND Permanent_Identifier <> ' '"
                Else
                    Dim sOidText As String
                    ' The message is built up during the loop, but it is shown only when more than
                    ' one reach is written.
                    sOidText = "Update Event has resulted in an event that spans multiple routes." & vbCrLf & _
                                    "Since this is a Non-MultiRoute featureclass, the original ID will be maintained" & vbCrLf & _
                                    "for the first route but event records for subsequent routes will have new IDs created for them." & vbCrLf & vbCrLf & _
                                    "Event IDs: " & vbCrLf

                    Dim pFinalReachColl As Collection
                    pFinalReachColl = GetFinalReachColl
                    Dim pFinalReachColl2 As New Collection
                    Dim pReach As clsReach
                    ' Reaches whose measures agree to five decimals are dropped. For example,
                    ' 12.000001 and 12.000004 both round to 12.00000.
                    For i As Integer = 1 To pFinalReachColl.Count
                        pReach = pFinalReachColl.Item(i)
                        If Math.Round(pReach.FMeas, 5) <> Math.Round(pReach.TMeas, 5) Then
                            pFinalReachColl2.Add(pReach)
                        End If
                    Next
                    ' If every reach is zero-length, the unfiltered collection is kept so the
                    ' event still produces records.
                    If pFinalReachColl2.Count > 0 Then
                        pFinalReachColl = pFinalReachColl2
                    End If

                    Dim pPolyline As IPolyline
                    ' The filter is left open after a quote. Each insert appends the GUID followed
                    ' by "' OR Permanent_Identifier = '", and the dangling tail is trimmed after
                    ' the loop.
                    sFilter = "Permanent_Identifier <> ' ' AND Permanent_Identifier = '"
                    ' IDs are resolved on the original feature before the loop so AddFields copies
                    ' them into every new buffer. In this branch the original feature is neither
                    ' reshaped nor stored.
                    If pFeatureUpdate.Fields.FindField("ID") > -1 Then
                        GUID = CStr(pFeatureUpdate.Value(pFeatureUpdate.Fields.FindField("ID")))
                        If Trim(GUID) = "" Then
                            GUID = GetNewGuid()
                            pFeatureUpdate.Value(pFeatureUpdate.Fields.FindField("ID")) = GUID
                        End If
                    End If
                    If pFeatureUpdate.Fields.FindField("Permanent_Identifier") > -1 Then
                        GUID = CStr(pFeatureUpdate.Value(pFeatureUpdate.Fields.FindField("Permanent_Identifier")))
                        If Trim(GUID) = "" Then
                            GUID = GetNewGuid()
                            pFeatureUpdate.Value(pFeatureUpdate.Fields.FindField("Permanent_Identifier")) = GUID
                        End If
                    End If
                    Dim addCount As Long = 0

                    pEditor.StartOperation()
                    ' Insert(True) opens a buffered insert cursor, so rows may not reach the table
                    ' until Flush. The final flush below therefore comes before StopOperation.
                    pIFCs = pFeatureClass.Insert(True)
                    Dim pNewFeature As IFeature
                    Dim pNewFeatureID As Long
                    Dim pGUID As String
                    For i As Integer = 1 To pFinalReachColl.Count
                        pReach = pFinalReachColl.Item(i)
                        ' Each reach supplies its own geometry. This is why awareness and
                        ' simplification are applied again here instead of reusing pInGeom.
                        pPolyline = pReach.Geometry
                        'need to do the following in case the
                        'input geometry did not come from
                        'the update geometry. i.e. when dealing with 
                        'multi part features from setting
                        MakeAware(pPolyline, False, False)
                        Simplify(CType(pPolyline, ITopologicalOperator2))
                        pNewFeatureBuffer = pFeatureClass.CreateFeatureBuffer
                        pNewFeatureBuffer.Shape = pPolyline
                        ' Attributes are copied first, so the COMID, Permanent_Identifier,
                        ' ReachCode, measure and date values written afterwards override the
                        ' copied ones.
                        AddFields(pNewFeatureBuffer, pFeatureUpdate)
                        If pFeatureUpdate.Fields.FindField("COMID") > -1 Then
                            ' The first record reuses the original COMID, and later ones take
                            ' GetNextID(1). logEventID also feeds the metadata log.
                            If i = 1 Then
                                ' For the first record the COMID is already in the buffer from
                                ' AddFields, so it is only read here for logging. logEventID stays
                                ' 0 when there is no COMID field.
                                logEventID = pFeatureUpdate.Value(pFeatureUpdate.Fields.FindField("COMID"))
                            Else
                                logEventID = GetNextID(1)
                                pNewFeatureBuffer.Value(pNewFeatureBuffer.Fields.FindField("COMID")) = logEventID
                            End If

                        End If

                        If pFeatureClass.Fields.FindField("Permanent_Identifier") > -1 Then

                            ' The first record keeps the original Permanent_Identifier, and each
                            ' later one gets a new GUID and a line in the message. GUID is
                            ' therefore left at the last reach's identifier, which is what the
                            ' function returns.
                            If i = 1 Then
                                sOidText = sOidText & vbTab & "Original PermID: " & GUID & vbCrLf
                            Else
                                GUID = GetNewGuid()
                                sOidText = sOidText & vbTab & "New PermID: " & GUID & vbCrLf
                            End If
                            ' A blank GUID is left for CalcIDValues to handle. Otherwise the
                            ' identifier is written directly and, during a metadata session,
                            ' logged together with logEventID.
                            If GUID.Trim = "" Then
                                CalcIDValues(pNewFeatureBuffer, GUID, False)
                            Else
                                pNewFeatureBuffer.Value(pNewFeatureBuffer.Fields.FindField("Permanent_Identifier")) = GUID

                                'log current information
                                If MetadataSessionON Then CalcFeatureToMeta(logEventID, GUID)


                            End If

                        End If
                        If pNewFeatureBuffer.Fields.FindField("ReachCode") > -1 Then
                            pNewFeatureBuffer.Value(pNewFeatureBuffer.Fields.FindField("ReachCode")) = pReach.ReachCode
                        End If

                        If pNewFeatureBuffer.Fields.FindField("FMeasure") > -1 Then
                            pNewFeatureBuffer.Value(pNewFeatureBuffer.Fields.FindField("FMeasure")) = pReach.FMeas
                        End If

                        If pNewFeatureBuffer.Fields.FindField("TMeasure") > -1 Then
                            pNewFeatureBuffer.Value(pNewFeatureBuffer.Fields.FindField("TMeasure")) = pReach.TMeas
                        End If
                        If pNewFeatureBuffer.Fields.FindField("EventDate") > -1 Then
                            pNewFeatureBuffer.Value(pNewFeatureBuffer.Fields.FindField("EventDate")) = Now
                        End If
                        If pNewFeatureBuffer.Fields.FindField("ReachSMDate") > -1 Then
                            pNewFeatureBuffer.Value(pNewFeatureBuffer.Fields.FindField("ReachSMDate")) = pReach.ReachSMDate
                        End If

                        If m_frmSyncQC IsNot Nothing Then
                            If pNewFeatureBuffer.Fields.FindField("SyncApproved") > 0 Then
                                pNewFeatureBuffer.Value(pNewFeatureBuffer.Fields.FindField("SyncApproved")) = 1
                            End If
                        End If
                        If m_frmImportQC IsNot Nothing Then
                            If pNewFeatureBuffer.Fields.FindField("HEMImpApproved") > 0 Then
                                pNewFeatureBuffer.Value(pNewFeatureBuffer.Fields.FindField("HEMImpApproved")) = 1
                            End If
                        End If
                        ' InsertFeature returns the new OID, which is what the QC forms receive.
                        pNewFeatureID = pIFCs.InsertFeature(pNewFeatureBuffer)
                        If addCount = 50 Then
                            pIFCs.Flush()
                            addCount = 0
                        End If

                        ' With two reaches whose GUIDs are A and B, the filter reads "... = 'A' OR
                        ' Permanent_Identifier = 'B' OR Permanent_Identifier = '" at the end of
                        ' the loop.
                        sFilter = sFilter & Replace(GUID, "'", "''") & "' OR Permanent_Identifier = '"

                        If m_frmSyncQC IsNot Nothing Then
                            m_frmSyncQC.NewOIDs.Add(pNewFeatureID)
                        End If

                        If m_frmImportQC IsNot Nothing Then
                            m_frmImportQC.NewOIDs.Add(pNewFeatureID)
                        End If
                        If m_frmRepairCont IsNot Nothing Then
                            m_frmRepairCont.RemoveErrFromGrid()

                        End If
                    Next

                    ' The final flush writes any rows still held in the insert buffer before the
                    ' operation is stopped.
                    If Not pIFCs Is Nothing Then
                        pIFCs.Flush()
                    End If

                    pEditor.StopOperation("Update HEM Line Event")

                    'clean up collections for multiroute values

                    Dim deleteevent As New PointEvents
                    ' DeleteEvent runs after StopOperation, so any edits it makes fall outside the
                    ' "Update HEM Line Event" operation.
                    deleteevent.DeleteEvent(GetHEMApp, Nothing)
                    ' 28 is the length of " OR Permanent_Identifier = '". Removing it leaves the
                    ' last GUID's closing quote, e.g. "Permanent_Identifier <> ' ' AND
                    ' Permanent_Identifier = 'A' OR Permanent_Identifier = 'B'".
                    sFilter = Left(sFilter, Len(sFilter) - 28)
                    If pFinalReachColl.Count > 1 Then
                        MsgBox(sOidText, vbInformation, "HEM: Update Line Event")
                    End If

                End If
                ' This runs for both line sub-branches and flushes the OIDs queued in them into
                ' the QC grids.
                If m_frmSyncQC IsNot Nothing Then
                    m_frmSyncQC.UpdateDataGrid()
                    m_frmSyncQC.NewOIDs.RemoveAll()
                End If

                If m_frmImportQC IsNot Nothing Then
                    m_frmImportQC.UpdateDataGrid()
                    m_frmImportQC.NewOIDs.RemoveAll()
                End If

            End If

            ' The envelope is taken from the input geometry and expanded to twice its size in
            ' place.
            pEnv = pInGeom.Envelope
            pEnv.Expand(2, 2, True)
            pActiveView = GetAV()
            ' The old selection is redrawn, the new features are selected through the filter, and
            ' DoEvents lets pending UI messages run before the selection and geography layers are
            ' redrawn.
            pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeoSelection, Nothing, Nothing)
            SelectNewFeature(sFilter, pFeatureClass)
            System.Windows.Forms.Application.DoEvents()
            pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeoSelection, Nothing, Nothing)
            pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeography, Nothing, Nothing)

            ' The returned string is the last identifier resolved. It is empty when no ID field
            ' exists or pType matched neither branch.
            UpdateHEMEvent = GUID

            Exit Function




        Catch COMErr As COMException
            ' AbortOperation is called only when an operation is actually open, which rolls back
            ' everything since StartOperation. One specific COM error code also clears graphic
            ' elements, and after the message the function returns Nothing.
            If pEditor IsNot Nothing AndAlso IsInEditOp(pWorkspace) Then pEditor.AbortOperation()
            If COMErr.ErrorCode = -2147220936 Then
                ClearElements()
            End If
            showErrorMessage(True, COMErr, "COM Error.")
            Exit Function

        Catch err As Exception
            If pEditor IsNot Nothing AndAlso IsInEditOp(pWorkspace) Then pEditor.AbortOperation()
            showErrorMessage(True, err, "HEM Error")
            Exit Function
        Finally
            ' References are dropped and a collection is forced so the COM objects behind the
            ' cursors and buffers can be released.
            pFCursor = Nothing
            pIFCs = Nothing
            pFeatureBuffer = Nothing
            pNewFeatureBuffer = Nothing
            GC.Collect()
        End Try

    End Function

    ''' <summary>
    ''' Returns False for a workspace that is Nothing or does not implement IWorkspaceEdit2, so
    ''' callers can use it as a guard without a type check.
    ''' </summary>
    Public Function IsInEditOp(ByVal pWorkspace As IWorkspace) As Boolean
        Dim pWSEdit2 As IWorkspaceEdit2 = TryCast(pWorkspace, IWorkspaceEdit2)
        Return pWSEdit2 IsNot Nothing AndAlso pWSEdit2.IsInEditOperation
    End Function

    ''' <summary>
    ''' Copies attribute values from an existing feature into a new feature buffer, matching fields
    ''' by name so the two need not share field order.
    ''' </summary>
    Public Sub AddFields(ByVal pFeatureBuffer As IFeatureBuffer, ByVal pFeature As IFeature)

        Dim pField As IField
        Dim pFields As IFields
        Dim lIndex As Long
        Dim lFieldIndex As Integer

        Try
            Dim pNewRowBuffer As IRowBuffer
            Dim pNewFields As IFields
            pNewRowBuffer = pFeatureBuffer
            pNewFields = pNewRowBuffer.Fields
            pFields = pFeature.Fields
            For lFieldIndex = 0 To pFields.FieldCount - 1
                pField = pFields.Field(lFieldIndex)

                ' Geometry and OID fields are skipped because the shape is set separately and the
                ' OID is assigned on insert. Non-editable fields are skipped too, and fields
                ' missing from the target are ignored.
                If pField.Type <> esriFieldType.esriFieldTypeGeometry And pField.Type <> esriFieldType.esriFieldTypeOID And pField.Editable Then
                    lIndex = pNewFields.FindField(pField.Name)
                    If lIndex <> -1 Then
                        pFeatureBuffer.Value(lIndex) = pFeature.Value(lFieldIndex)
                    End If
                End If
            Next

            Exit Sub
        Catch COMErr As COMException
            ' Errors are shown but not rethrown, so the caller continues with a buffer that may be
            ' only partly filled.
            showErrorMessage(True, COMErr, "COM Error.")
            Exit Sub

        Catch err As Exception
            showErrorMessage(True, err, "HEM Error")
            Exit Sub
        Finally


        End Try



    End Sub

    ''' <summary>
    ''' Replaces the rows for one event ID in the class's companion "_M" table with one row per
    ''' non-zero-length reach from GetFinalReachColl. It returns False on any caught error.
    ''' </summary>
    Public Function UpdateMultiRouteEvtTab(ByVal pEvtFC As IFeatureClass, ByVal sEvtID As String) As Boolean
        Dim pZRow As IRow
        Dim pMRow As IRow
        Dim pMTable As ITable
        Dim pActiveView As IActiveView
        Dim pWs As IWorkspace
        Dim pDs As IDataset
        Dim pSQLSyntax As ISQLSyntax
        Dim lHEMTableID As Long
        Dim pEditor As IEditor
        Dim sDBName As String
        Dim sEnt As String
        Dim sOwn As String
        Dim sTable As String

        Dim pEnumDS As IEnumDataset
        Dim pUID As UID
        Dim pApp As IApplication

        Try

            pDs = pEvtFC
            pWs = pDs.Workspace
            pSQLSyntax = pDs.Workspace
            sTable = pDs.Name
            sDBName = ""
            sOwn = ""
            sEnt = ""
            ' ParseTableName splits the qualified dataset name. Only the owner part is used, to
            ' look up the table named after the browse name plus "_M".
            pSQLSyntax.ParseTableName(sTable, sDBName, sOwn, sEnt)
            pMTable = GetTableByName2(pDs.BrowseName & "_M", pWs, sOwn, True)

            If pMTable Is Nothing Then
                ' A class without a companion table counts as success and nothing is changed.
                UpdateMultiRouteEvtTab = True
                Exit Function
            End If

            pUID = New UID
            pApp = GetHEMApp
            pUID.Value = "{F8842F20-BB23-11D0-802B-0000F8037368}"
            pEditor = pApp.FindExtensionByCLSID(pUID)
            pActiveView = GetAV()

            Dim pQFilter As IQueryFilter
            pQFilter = New QueryFilter
            ' The event ID is quoted with doubled single quotes so it stays inside the SQL
            ' literal.
            pQFilter.WhereClause = "Permanent_Identifier = '" & Replace(sEvtID, "'", "''") & "'"
            ' One edit operation covers the delete and the rows created below.
            pEditor.StartOperation()
            ' Existing rows are deleted only when the table has the field and at least one row
            ' matches. The selection is then redrawn.
            If pMTable.Fields.FindField("Permanent_Identifier") > -1 Then
                If pMTable.RowCount(pQFilter) > 0 Then
                    pMTable.DeleteSearchedRows(pQFilter)
                    pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeoSelection, Nothing, Nothing)
                End If
            End If

            Dim pCurrentReach As clsReach
            Dim pFinalReachColl As Collection

            pFinalReachColl = GetFinalReachColl

            For lIndex As Long = 1 To pFinalReachColl.Count
                pCurrentReach = pFinalReachColl.Item(lIndex)
                ' Zero-length reaches are skipped with the same five-decimal test as
                ' UpdateHEMEvent. There is no fallback here, so a collection with only zero-length
                ' reaches leaves no rows for the event.
                If Math.Round(pCurrentReach.FMeas, 5) = Math.Round(pCurrentReach.TMeas, 5) Then
                    Continue For
                End If
                ' Each row is created and stored on its own. CalcAttributes receives the reach
                ' code and event ID to fill the remaining attributes before Store.
                pMRow = pMTable.CreateRow()

                If pMTable.Fields.FindField("ReachCode") > -1 Then
                    pMRow.Value(pMRow.Fields.FindField("ReachCode")) = pCurrentReach.ReachCode
                End If
                If pMTable.Fields.FindField("FMeasure") > -1 Then
                    pMRow.Value(pMRow.Fields.FindField("FMeasure")) = pCurrentReach.FMeas
                End If
                If pMTable.Fields.FindField("TMeasure") > -1 Then
                    pMRow.Value(pMRow.Fields.FindField("TMeasure")) = pCurrentReach.TMeas
                End If
                CalcAttributes(pMRow, pCurrentReach.ReachCode, sEvtID)
                pMRow.Store()

            Next

            ' Stopping the operation commits the delete and all new rows as one undoable step
            ' under this label.
            pEditor.StopOperation("Delete Existing M Rows")
            Try

            Catch err As Exception
            End Try
            ' True means either the table was rebuilt or there was no companion table to rebuild.
            UpdateMultiRouteEvtTab = True

            Exit Function

        Catch COMErr As COMException
            ' Failures return False with no message. Rows removed by the delete step above are
            ' restored when the operation is aborted.
            If pEditor IsNot Nothing AndAlso IsInEditOp(pWs) Then pEditor.AbortOperation()
            UpdateMultiRouteEvtTab = False
            Exit Function

        Catch err As Exception
            If pEditor IsNot Nothing AndAlso IsInEditOp(pWs) Then pEditor.AbortOperation()
            UpdateMultiRouteEvtTab = False
            Exit Function
        Finally

        End Try

    End Function

End Module
