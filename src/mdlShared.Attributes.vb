' Shared helpers for editing hydrography event features in ArcGIS: they copy attributes from a
' source feature onto a newly created one, test which workspace a class is in, build route and
' merged geometries, and find an event class's measure table and the map's waterbody layer.
' UpdateAttributes is the central routine. Its edit-type string ("MERGE", "SPLIT", "COPY",
' "UPDATE" or any other) decides how the Permanent_Identifier, reach code, measure, date and COMID
' fields are carried over. It returns the identifier it wrote, and GetNewGuid supplies fresh
' identifiers. Each routine except GetNewGuid catches COM and general exceptions, reports them
' through showErrorMessage and returns Nothing, False or the type's default instead of rethrowing.
#Region "Imports"
Imports ESRI.ArcGIS.ArcCatalog
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.GeoDatabaseUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Location
#End Region

Partial Module mdlShared

#Region "New Feature Edit Functions"
    ''' <summary>
    ''' Returns the Permanent_Identifier written to pNewFeat. It is "" when no matching identifier
    ''' field was handled, and Nothing if an exception was caught. Polyline sources take a branch
    ''' that sets the linear-referencing fields explicitly and keeps them out of the generic copy.
    ''' All other geometries copy every matching non-geometry, non-OID field.
    ''' </summary>
    Public Function UpdateAttributes(ByVal pNewFeat As IFeature, ByVal pOrigFeat As IFeature, ByVal pType As String, Optional ByVal pRow As IRow = Nothing) As String
        '*****************************************************************************
        'Procedure : UpdateAttributes
        'Purpose   : Updates the attributes of the new feature based on the orig feature
        'Inputs    : pNewFeat - New Feature to be updated with orig feature attributes
        '          : pOrigFeat - the feature to copy/derive the attributes from
        '          : pType - the edit type to decide on special cases that need to be covered
        '          : pRow - optional argument, only used in an EventLayer Split operation when a row is used as a behaviour source
        'Returns   : String
        'Date      : 1/19/2011
        '*****************************************************************************
        Dim reachcode1 As String
        Dim reachcode2 As String
        Dim FMeasure As Double
        Dim TMeasure As Double
        Dim temp_Guid As String
        Dim reach As String
        Dim pFeatClass As IFeatureClass
        Dim pFClass As IFeatureClass
        Dim pCurField As IClone
        Dim pOrigField As IClone
        Dim i As Integer
        Dim temp As String
        Dim ComValue, AreaValue As Long
        Dim EventSMDate As DateTime
        Try

            ' Starting empty makes the function return "" when no Permanent_Identifier field is
            ' processed.
            temp_Guid = ""
            reach = ""
            pFeatClass = CType(pNewFeat.Class, IFeatureClass)
            pFClass = CType(pOrigFeat.Class, IFeatureClass)

            ' Only polyline sources carry reach codes and from/to measures. They are read into
            ' locals first so they can be written in the target's own field layout and skipped by
            ' the copy loop below.
            If pOrigFeat.Shape.GeometryType = esriGeometryType.esriGeometryPolyline Then
                ' Multi-event classes hold separate from and to reach codes. When pRow is supplied
                ' it becomes the source instead: its single ReachCode fills both ends, and it also
                ' supplies ReachSMDate.
                If IsMultiEvent(pFClass) Then
                    If pRow Is Nothing Then
                        reachcode1 = pOrigFeat.Value(pOrigFeat.Fields.FindField("FReachCode"))
                        reachcode2 = pOrigFeat.Value(pOrigFeat.Fields.FindField("TReachCode"))
                        FMeasure = pOrigFeat.Value(pOrigFeat.Fields.FindField("FMeasure"))
                        TMeasure = pOrigFeat.Value(pOrigFeat.Fields.FindField("TMeasure"))
                    Else
                        reachcode1 = pRow.Value(pRow.Fields.FindField("ReachCode"))
                        reachcode2 = pRow.Value(pRow.Fields.FindField("ReachCode"))
                        FMeasure = pRow.Value(pRow.Fields.FindField("FMeasure"))
                        TMeasure = pRow.Value(pRow.Fields.FindField("TMeasure"))
                        EventSMDate = pRow.Value(pRow.Fields.FindField("ReachSMDate"))
                    End If
                Else
                    ' A single-event source has one ReachCode, so both locals get the same value
                    ' and later code can treat the two layouts alike.
                    reachcode1 = pOrigFeat.Value(pOrigFeat.Fields.FindField("ReachCode"))
                    reachcode2 = pOrigFeat.Value(pOrigFeat.Fields.FindField("ReachCode"))
                    TMeasure = pOrigFeat.Value(pOrigFeat.Fields.FindField("TMeasure"))
                    FMeasure = pOrigFeat.Value(pOrigFeat.Fields.FindField("FMeasure"))
                    EventSMDate = pOrigFeat.Value(pOrigFeat.Fields.FindField("ReachSMDate"))
                End If

                ' MERGE writes only ReachSMDate, and only if the new class has that field; it also
                ' keeps the source's identifier. SPLIT writes none of these fields. Any other type
                ' writes them in the new class's layout, so a single-event source copied into a
                ' multi-event target gets FReachCode = TReachCode = ReachCode.
                If pType = "MERGE" Then
                    If pNewFeat.Fields.FindField("ReachSMDate") > -1 Then
                        pNewFeat.Value(pNewFeat.Fields.FindField("ReachSMDate")) = EventSMDate
                        temp_Guid = pOrigFeat.Value(pOrigFeat.Fields.FindField("Permanent_Identifier"))
                    End If
                ElseIf pType = "SPLIT" Then

                Else
                    If IsMultiEvent(pFeatClass) Then
                        pNewFeat.Value(pNewFeat.Fields.FindField("FReachCode")) = reachcode1
                        pNewFeat.Value(pNewFeat.Fields.FindField("TReachCode")) = reachcode2
                        pNewFeat.Value(pNewFeat.Fields.FindField("FMeasure")) = FMeasure
                        pNewFeat.Value(pNewFeat.Fields.FindField("TMeasure")) = TMeasure
                    Else
                        pNewFeat.Value(pNewFeat.Fields.FindField("ReachCode")) = reachcode1
                        pNewFeat.Value(pNewFeat.Fields.FindField("FMeasure")) = FMeasure
                        pNewFeat.Value(pNewFeat.Fields.FindField("TMeasure")) = TMeasure
                        pNewFeat.Value(pNewFeat.Fields.FindField("ReachSMDate")) = EventSMDate
                    End If
                End If

                ' Generic copy: each editable, non-geometry, non-OID source field whose uppercased
                ' name exists on the new feature is copied. The exceptions are the reach, measure
                ' and date fields handled above and the source class's length field, which
                ' describes the old geometry.
                For i = 0 To pOrigFeat.Fields.FieldCount - 1
                    temp = UCase(pOrigFeat.Fields.Field(i).Name)
                    If pOrigFeat.Fields.Field(i).Type <> esriFieldType.esriFieldTypeGeometry And _
                            pOrigFeat.Fields.Field(i).Type <> esriFieldType.esriFieldTypeOID And _
                            pOrigFeat.Fields.Field(i).Editable = True Then
                        If pNewFeat.Fields.FindField(temp) > -1 And temp <> "REACHCODE" And _
                                temp <> "TREACHCODE" And temp <> "FREACHCODE" And _
                            temp <> "FMEASURE" And temp <> "TMEASURE" And temp <> "REACHSMDATE" And _
                            temp <> UCase(pFClass.LengthField.Name) Then
                            pOrigField = CType(pOrigFeat.Fields.Field(i), IClone)
                            pCurField = CType(pNewFeat.Fields.Field(pNewFeat.Fields.FindField(temp)), IClone)
                            ' IClone.IsEqual compares the two field definitions. A value is copied
                            ' only when both classes define the field identically, so a field
                            ' whose type or length differs is skipped without any message.
                            If pOrigField.IsEqual(pCurField) Then 'Still want to query for if they are equal, because field var type may be non adjustable or something
                                ' MERGE keeps the source's identifier, and types other than MERGE
                                ' and SPLIT get a new uppercase GUID. The chosen value is both
                                ' written to the field and returned.
                                If temp = "PERMANENT_IDENTIFIER" Then 'Must handle the GUID case exactly
                                    If pType = "MERGE" Then
                                        temp_Guid = pOrigFeat.Value(pOrigFeat.Fields.FindField("Permanent_Identifier"))
                                    ElseIf pType = "SPLIT" Then
                                        temp_Guid = pNewFeat.Value(pOrigFeat.Fields.FindField("Permanent_Identifier"))
                                    Else
                                        temp_Guid = UCase(GetNewGuid)
                                    End If
                                    pNewFeat.Value(pNewFeat.Fields.FindField(temp)) = temp_Guid
                                ElseIf temp = "EVENTDATE" Then
                                    ' EventDate is never copied; it always records the moment of
                                    ' this edit.
                                    pNewFeat.Value(pNewFeat.Fields.FindField(temp)) = Now
                                ElseIf temp = "COMID" Then
                                    ' On MERGE a non-zero source COMID is carried over, and zero
                                    ' leaves the new feature's value alone. Fields are visited in
                                    ' source order, so CalcIDValues sees the new identifier only
                                    ' if Permanent_Identifier precedes COMID. Otherwise temp_Guid
                                    ' is still "" or the MERGE value. Its third argument is True
                                    ' only for COPY.
                                    If pType = "MERGE" Then

                                        'A merged NHD flowline to any other event layer line feature

                                        ComValue = 0
                                        ComValue = pOrigFeat.Value(pOrigFeat.Fields.FindField("COMID"))
                                        If ComValue <> 0 Then
                                            pNewFeat.Value(pNewFeat.Fields.FindField("COMID")) = ComValue
                                        End If
                                    End If
                                    If pType = "COPY" Then
                                        CalcIDValues(pNewFeat, temp_Guid, True)
                                    Else
                                        CalcIDValues(pNewFeat, temp_Guid, False)
                                    End If
                                Else    'For all other cases



                                    ' Both branches assign the source value by its index i. The
                                    ' target is still located by name, because the two classes may
                                    ' order their fields differently.
                                    If pOrigFeat.Fields.Field(i).Type = esriFieldType.esriFieldTypeString Then
                                        pNewFeat.Value(pNewFeat.Fields.FindField(temp)) = pOrigFeat.Value(i)
                                    Else
                                        pNewFeat.Value(pNewFeat.Fields.FindField(temp)) = pOrigFeat.Value(i)
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            Else
                ' Non-polyline branch: there is no Editable filter and no reach or measure
                ' exclusions. Instead, length and area fields are skipped further down for
                ' non-point targets.
                For i = 0 To pOrigFeat.Fields.FieldCount - 1
                    temp = UCase(pOrigFeat.Fields.Field(i).Name)
                    If pOrigFeat.Fields.Field(i).Type <> esriFieldType.esriFieldTypeGeometry And _
                            pOrigFeat.Fields.Field(i).Type <> esriFieldType.esriFieldTypeOID Then
                        If pNewFeat.Fields.FindField(temp) > -1 Then

                            pOrigField = CType(pOrigFeat.Fields.Field(i), IClone)
                            pCurField = CType(pNewFeat.Fields.Field(pNewFeat.Fields.FindField(temp)), IClone)
                            If pOrigField.IsEqual(pCurField) Then 'Still want to query for if they are equal, because field var type may be non adjustable or something
                                If temp = "PERMANENT_IDENTIFIER" Then 'Must handle the GUID case exactly
                                    ' UPDATE and MERGE keep the source identifier, but a blank one
                                    ' is replaced. For example, a source value of "   " trims to
                                    ' "", so a new GUID is generated. Every other type always gets
                                    ' a new GUID.
                                    If pType = "UPDATE" Or pType = "MERGE" Then
                                        temp_Guid = pOrigFeat.Value(pOrigFeat.Fields.FindField("Permanent_Identifier"))
                                        If Trim(temp_Guid) = "" Then
                                            temp_Guid = UCase(GetNewGuid)
                                        End If
                                    Else
                                        temp_Guid = UCase(GetNewGuid)
                                    End If
                                    pNewFeat.Value(pNewFeat.Fields.FindField(temp)) = temp_Guid
                                ElseIf temp = "EVENTDATE" Then
                                    pNewFeat.Value(pNewFeat.Fields.FindField(temp)) = Now
                                ElseIf temp = "COMID" Then
                                    ' Unlike the polyline branch, a non-zero COMID is carried over
                                    ' for every edit type, not only MERGE.
                                    AreaValue = 0

                                    AreaValue = pOrigFeat.Value(pOrigFeat.Fields.FindField("COMID"))
                                    If AreaValue <> 0 Then
                                        pNewFeat.Value(pNewFeat.Fields.FindField("COMID")) = AreaValue
                                    End If
                                    If pType = "COPY" Then
                                        CalcIDValues(pNewFeat, temp_Guid, True)
                                    Else
                                        CalcIDValues(pNewFeat, temp_Guid, False)
                                    End If
                                Else    'For all other cases


                                    If pOrigFeat.Fields.Field(i).Type = esriFieldType.esriFieldTypeString Then
                                        pNewFeat.Value(pNewFeat.Fields.FindField(temp)) = pOrigFeat.Value(i)
                                    Else
                                        ' Point targets take every matching value. Other targets
                                        ' skip the source class's length and area fields, because
                                        ' those describe the source geometry.
                                        If pNewFeat.Shape.GeometryType = esriGeometryType.esriGeometryPoint Then
                                            pNewFeat.Value(pNewFeat.Fields.FindField(temp)) = pOrigFeat.Value(i)
                                        Else
                                            If temp <> UCase(pFClass.LengthField.Name) And _
                                                    temp <> UCase(pFClass.AreaField.Name) Then
                                                pNewFeat.Value(pNewFeat.Fields.FindField(temp)) = pOrigFeat.Value(i)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If

            ' Releases the class references before the identifier is returned.
            pFClass = Nothing
            pFeatClass = Nothing

            UpdateAttributes = temp_Guid
            Exit Function

        Catch eCOM As System.Runtime.InteropServices.COMException
            showErrorMessage(True, eCOM, "COM Error.")
        Catch eApp As Exception
            showErrorMessage(True, eApp, "HEM Error")
        Finally
        End Try
    End Function
#End Region

#Region "EditWorkspace Functions"
    ''' <summary>
    ''' Compares object identity with Is, so the result is True only when the class's workspace is
    ''' the very same object as EditWorkspace. An equal but separately opened workspace gives False,
    ''' and so does any error.
    ''' </summary>
    Public Function IsInEditworkspace(ByVal pFC As IFeatureClass) As Boolean
        Try
            Dim pDataset As IDataset

            pDataset = CType(pFC, IDataset)
            IsInEditworkspace = (pDataset.Workspace Is EditWorkspace)
        Catch eCOM As System.Runtime.InteropServices.COMException
            showErrorMessage(True, eCOM, "COM Error.")
            IsInEditworkspace = False
        Catch eApp As Exception
            showErrorMessage(True, eApp, "HEM Error")
            IsInEditworkspace = False
        Finally
        End Try
    End Function
#End Region

#Region "Geometry Functions"
    ''' <summary>
    ''' Builds a route measure locator over pRtFc keyed on pSrcRtField and locates one event on
    ''' route pRt. The default pTMeas of -9999 selects a point event at pFMeas. Any other value
    ''' selects a line event: pFMeas=100 with pTMeas=500 returns the route piece between measures
    ''' 100 and 500. A real to-measure of -9999 would therefore be treated as a point request. The
    ''' result is Nothing when the locator returns no geometry or an empty one.
    ''' </summary>
    Public Function GetRouteGeom(ByVal pRtFc As IFeatureClass, ByVal pRt As String, ByVal pSrcRtField As String, ByVal pFMeas As Double, _
        Optional ByVal pTMeas As Double = -9999) As IGeometry
        '*******************************************************************************************
        'Purpose: Create a route geometry based upon the route ID and the begin and end measures
        'Returns: IGeometry for the portion of the route
        'History:
        Try
            Dim pDs As IDataset
            Dim geoRoute As IGeometry
            Dim locError As esriLocatingError
            Dim pNm As IName
            Dim pRouteLine As IRouteMeasureLineLocation
            Dim pRouteLocator As IRouteLocator2
            Dim pRouteEvent As IRouteLocation
            Dim pRtLocName As IRouteLocatorName
            Dim pRoutePoint As IRouteMeasurePointLocation
            Dim pPointCol As IPointCollection

            pDs = CType(pRtFc, IDataset)
            pNm = pDs.FullName
            pRtLocName = New RouteMeasureLocatorName
            With pRtLocName
                .RouteFeatureClassName = pNm
                ' The route ID field name is lowercased before being handed to the locator.
                .RouteIDFieldName = LCase(pSrcRtField)
                ' The locator treats route IDs as unique and works in feet. Events are given
                ' unknown units so their measures are read as they are, with no unit conversion.
                .RouteIDIsUnique = True
                .RouteMeasureUnit = esriUnits.esriFeet
                .RouteWhereClause = ""
            End With
            pNm = CType(pRtLocName, IName)
            pRouteLocator = CType(pNm.Open, IRouteLocator2)
            If pTMeas = -9999 Then
                pRouteEvent = New RouteMeasurePointLocation
                With pRouteEvent
                    .MeasureUnit = esriUnits.esriUnknownUnits
                    .RouteID = pRt
                    .LateralOffset = 0
                End With
                pRoutePoint = CType(pRouteEvent, IRouteMeasurePointLocation)
                pRoutePoint.Measure = pFMeas
                ' locError is not examined; success is judged only by whether geoRoute comes back
                ' non-empty.
                pRouteLocator.Locate(pRouteEvent, geoRoute, locError)
            Else
                pRouteEvent = New RouteMeasureLineLocation
                With pRouteEvent
                    .MeasureUnit = esriUnits.esriUnknownUnits
                    .RouteID = pRt
                    .LateralOffset = 0
                End With
                pRouteLine = CType(pRouteEvent, IRouteMeasureLineLocation)
                pRouteLine.FromMeasure = pFMeas
                pRouteLine.ToMeasure = pTMeas
                pRouteLocator.Locate(pRouteEvent, geoRoute, locError)
            End If
            If Not geoRoute Is Nothing Then
                If Not geoRoute.IsEmpty Then
                    ' A point event can come back as a multipoint, for example when the measure
                    ' falls at more than one place on the route. Only the first point is returned,
                    ' so callers always receive a single point or a line.
                    If geoRoute.GeometryType = esriGeometryType.esriGeometryMultipoint Then
                        pPointCol = CType(geoRoute, IPointCollection)
                        geoRoute = pPointCol.Point(0)
                    End If
                    GetRouteGeom = geoRoute
                Else
                    GetRouteGeom = Nothing
                End If
            Else
                GetRouteGeom = Nothing
            End If

            ' Releases the COM references. The return value was already assigned, so clearing
            ' geoRoute does not affect it.
            pNm = Nothing
            pRtLocName = Nothing
            pRouteLocator = Nothing
            pRouteEvent = Nothing
            pRouteLine = Nothing
            pRoutePoint = Nothing
            pPointCol = Nothing
            geoRoute = Nothing
            pDs = Nothing

        Catch eCOM As System.Runtime.InteropServices.COMException
            showErrorMessage(True, eCOM, "COM Error.")
            GetRouteGeom = Nothing
        Catch eApp As Exception
            showErrorMessage(True, eApp, "HEM Error")
            GetRouteGeom = Nothing
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Always a fresh value in braced, uppercase form. Guid.ToString gives 36 characters, so the
    ''' result is 38 characters long.
    ''' </summary>
    Public Function GetNewGuid() As String
        '*****************************************************************************
        'Procedure : GetNewGuid
        'Purpose   : Gets a new GUID string and returns to the calling process
        '            "Permanent_Identifier" was previously generated in a
        '             - common trigger on each of the event layers
        '             - newly added events to the NHD and Waterbody layers
        '             - in the WATERBODY procedure
        'Inputs    : None
        'Returns   : GUID as a String
        '*****************************************************************************
        Dim guid As System.Guid
        guid = System.Guid.NewGuid
        GetNewGuid = UCase("{" & guid.ToString & "}")
    End Function

    ''' <summary>
    ''' Reads the cursor to its end. Each shape is copied, cast to a polyline, simplified and added
    ''' to a geometry bag that takes the first feature's spatial reference. One feature returns its
    ''' simplified copy without a union. Two or more return the simplified union of all of them. An
    ''' empty cursor leaves tGeo unset, so the result is Nothing.
    ''' </summary>
    Public Function GetGeomFromCur(ByVal pFCur As IFeatureCursor) As IGeometry
        '*******************************************************************************************
        'Purpose: Create a segmented geometry from a feature cursor
        'Returns: IGeometry for the portion of the segments
        'History:
        Try

            Dim pGeoOp As ITopologicalOperator2
            Dim pSegmentGeo As IGeometry
            Dim tGeo As IPolyline
            Dim i As Integer
            Dim pGeoBag As IGeometryBag
            Dim pFeat As IFeature
            Dim pGeoColl As IGeometryCollection

            pGeoOp = New Polyline
            pGeoBag = New GeometryBag
            pGeoColl = pGeoBag

            i = 0

            pFeat = pFCur.NextFeature
            Do Until pFeat Is Nothing
                If i = 0 Then
                    pGeoBag.SpatialReference = pFeat.Shape.SpatialReference
                End If
                tGeo = CType(pFeat.ShapeCopy, IPolyline)
                Simplify(CType(tGeo, ITopologicalOperator2))
                pGeoColl.AddGeometry(tGeo)
                i = i + 1
                pFeat = pFCur.NextFeature
            Loop
            If i > 1 Then
                pGeoOp.ConstructUnion(CType(pGeoBag, IEnumGeometry))
                ' Clearing IsKnownSimple forces Simplify to clean the union rather than trust a
                ' cached flag.
                pGeoOp.IsKnownSimple_2 = False
                pGeoOp.Simplify()
                tGeo = pGeoOp
            End If
            GetGeomFromCur = tGeo
        Catch eCOM As System.Runtime.InteropServices.COMException
            showErrorMessage(True, eCOM, "COM Error.")
        Catch eApp As Exception
            showErrorMessage(True, eApp, "HEM Error")
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when the geometry has exactly one part. A geometry that does not implement
    ''' IGeometryCollection, such as a single point, fails the cast, which is reported and yields
    ''' False.
    ''' </summary>
    Public Function TestMultiGeom(ByVal pGeom As IGeometry) As Boolean
        '*****************************************************************************
        'Procedure : TestMultiGeom
        'Purpose   : Tests to see if the geometry is unsegmented (1 part)
        'Inputs    : pGeom
        'Returns   : Boolean
        '*****************************************************************************
        Try
            Dim pGeomCol As IGeometryCollection

            pGeomCol = CType(pGeom, IGeometryCollection)
            If pGeomCol.GeometryCount = 1 Then
                TestMultiGeom = True
            Else
                TestMultiGeom = False
            End If
        Catch eCOM As System.Runtime.InteropServices.COMException
            showErrorMessage(True, eCOM, "COM Error.")
            TestMultiGeom = False
        Catch eApp As Exception
            showErrorMessage(True, eApp, "HEM Error")
            TestMultiGeom = False
        Finally
        End Try
    End Function

#End Region

#Region "Event Measure Table Functions"

    ''' <summary>
    ''' Looks up the measure table named after the event class's browse name plus "_M" in the same
    ''' workspace. A class browsed as "Events" leads to "Events_M". blnUseCache is passed straight
    ''' through to GetTableByName2. Nothing is returned on error.
    ''' </summary>
    Public Function GetMTabForEvtFC(ByVal pFC As IFeatureClass, Optional ByVal blnUseCache As Boolean = True) As ITable
        '****************************************************************
        'Purpose: find event measure table
        'Inputs : pFC - event feature class
        'Outputs: Itable for measure table or nothing
        'History: date, name, change made
        Try
            Dim pDS As IDataset
            Dim pSQLSynt As ISQLSyntax
            Dim pTab As ITable
            Dim pTableName As String
            Dim DBName As String
            Dim OwnerName As String
            Dim TableName As String

            pDS = CType(pFC, IDataset)
            pSQLSynt = CType(pDS.Workspace, ISQLSyntax)

            pTableName = pDS.Name
            DBName = ""
            OwnerName = ""
            TableName = ""

            ' Splits a possibly owner-qualified name so the owner name can be passed to the
            ' lookup.
            pSQLSynt.ParseTableName(pTableName, DBName, OwnerName, TableName)
            ' The unqualified browse name is used for the table name, while the owner parsed from
            ' the full name is passed separately.
            pTab = GetTableByName2(pDS.BrowseName & "_M", pDS.Workspace, OwnerName, blnUseCache)

            GetMTabForEvtFC = pTab
        Catch eCOM As System.Runtime.InteropServices.COMException
            showErrorMessage(True, eCOM, "COM Error.")
        Catch eApp As Exception
            showErrorMessage(True, eApp, "HEM Error")
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Returns the first valid feature layer in the focus map whose class browse name ends with
    ''' "WATERBODY" in any case. "NHDWaterbody" matches, but "Waterbody_M" does not. The result is
    ''' Nothing when there is no focus map or no layer matches.
    ''' </summary>
    Public Function GetWBLayer() As IFeatureLayer
        '*****************************************************************************
        'Procedure : GetWBLayer
        'Method    : function
        'Purpose   : Finds the waterbody layer in the current ArcMap session
        'Inputs    : None
        'Outputs   : None
        'Returns   : IFeatureLayer for the waterbody layer
        'History   :
        '*****************************************************************************
        Dim pApp As IApplication
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim pLayer As ILayer
        Dim pEnumLayer As IEnumLayer
        Dim pDS As IDataset
        Dim pFLayer As IFeatureLayer

        Try
            If pApp Is Nothing Then
                pApp = GetHEMApp()
            End If
            'set the map document to a mxdocument where we are sure
            'the application document derives from.
            pMxDoc = CType(pApp.Document(), IMxDocument)
            pMap = pMxDoc.FocusMap
            If Not pMap Is Nothing Then

                'Get an IEnumLayer interface for the feature layers
                'in the map, loop through all the layers in the map
                pEnumLayer = pMap.Layers(Nothing, True)
                pEnumLayer.Reset()
                pLayer = pEnumLayer.Next
                Do Until pLayer Is Nothing
                    ' Invalid layers are skipped before their FeatureClass is read for its name.
                    If pLayer.Valid Then
                        If TypeOf pLayer Is IFeatureLayer Then
                            pFLayer = CType(pLayer, IFeatureLayer)
                            pDS = CType(pFLayer.FeatureClass, IDataset)
                            ' Right returns the whole name when it is shorter than nine
                            ' characters, so short names simply fail the comparison.
                            If UCase(Microsoft.VisualBasic.Right(pDS.BrowseName, 9)) = UCase("WATERBODY") Then
                                GetWBLayer = CType(pLayer, IFeatureLayer)
                                Exit Function
                            End If
                        End If
                    End If
                    pLayer = pEnumLayer.Next
                Loop
            End If

            GetWBLayer = Nothing
        Catch eCOM As System.Runtime.InteropServices.COMException
            showErrorMessage(True, eCOM, "COM Error.")
            GetWBLayer = Nothing
        Catch eApp As Exception
            showErrorMessage(True, eApp, "HEM Error")
            GetWBLayer = Nothing
        Finally
        End Try
    End Function
#End Region

End Module
