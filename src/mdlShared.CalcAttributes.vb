' Holds shared editing helpers that stamp identifiers, dates and default values on new features
' and copy linked values between features. They also zoom the map to a geometry and fill the edit
' task and edit target lists on two lazily created user controls. They find feature classes by
' name in a workspace. The handle functions create the controls, so they must run before
' SetEditTask, SetEditTarget, LoadEditTasks or LoadEditTargets touch them. Most routines report
' failures through showErrorMessage or logError and return Nothing, 0 or True instead of raising.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Location
Imports ESRI.ArcGIS.GeoDatabaseUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Display

Partial Module mdlShared

#Region "**** Shared Variables/Objects ****"
#End Region

#Region "Sub/Functions"

    Sub CalcLinkField(ByVal pNewFeat As IFeature, ByVal pFeat As IFeature, ByVal sFromField As String, ByVal sToField As String)
        '*******************************************************************************************************************
        'Purpose:   Copies a value from the feature linked to the source feature to the new feature.
        '           Only Whole Numbers and Text can be copied using this method
        '
        'Inputs:    ByVal pFeat As ESRI.ArcGIS.Geodatabase.IFeature.  ;Source feature
        '           ByVal pNewFeat As ESRI.ArcGIS.Geodatabase.IFeature.  ; New target feature
        '*******************************************************************************************************************

        Try

            ' The target field's type chooses the conversion. Only integer, small integer and
            ' string targets are written. For any other type no value is assigned, but Store still
            ' runs.
            If pNewFeat.Fields.Field(pNewFeat.Fields.FindField(sToField)).Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger Or _
            pNewFeat.Fields.Field(pNewFeat.Fields.FindField(sToField)).Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSmallInteger Then
                ' A null source never reaches CInt or CStr. Those would throw on DBNull.
                If IsDBNull(pFeat.Value(pFeat.Fields.FindField(sFromField))) = False Then
                    ' CInt rounds fractional source values to the nearest whole number, with
                    ' halves going to the even number. For example, 2.5 becomes 2 and 3.5 becomes
                    ' 4.
                    pNewFeat.Value(pNewFeat.Fields.FindField(sToField)) = CInt(pFeat.Value(pFeat.Fields.FindField(sFromField)))
                Else
                    ' When the source is null, the target gets null only if it allows it.
                    ' Otherwise it gets a neutral value: 0 here and an empty string in the string
                    ' branch.
                    If pNewFeat.Fields.Field(pNewFeat.Fields.FindField(sToField)).IsNullable Then
                        pNewFeat.Value(pNewFeat.Fields.FindField(sToField)) = DBNull.Value
                    Else
                        pNewFeat.Value(pNewFeat.Fields.FindField(sToField)) = 0
                    End If
                End If
            ElseIf pNewFeat.Fields.Field(pNewFeat.Fields.FindField(sToField)).Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString Then
                If IsDBNull(pFeat.Value(pFeat.Fields.FindField(sFromField))) = False Then
                    pNewFeat.Value(pNewFeat.Fields.FindField(sToField)) = CStr(pFeat.Value(pFeat.Fields.FindField(sFromField)))
                Else
                    If pNewFeat.Fields.Field(pNewFeat.Fields.FindField(sToField)).IsNullable Then
                        pNewFeat.Value(pNewFeat.Fields.FindField(sToField)) = DBNull.Value
                    Else
                        pNewFeat.Value(pNewFeat.Fields.FindField(sToField)) = ""
                    End If
                End If
            End If
            ' Store persists the new feature, so each call to this routine is one write to the
            ' feature class.
            pNewFeat.Store()

        Catch MyCOMException As System.Runtime.InteropServices.COMException
            ' Any failure, including a field name that FindField cannot resolve, ends up here and
            ' skips Store.
            showErrorMessage(True, MyCOMException, "COM Error.")
        Catch exc As Exception
            showErrorMessage(True, exc, "HEM Error")
        Finally

        End Try


    End Sub

    ''' <summary>
    ''' Sets the values on pObj but does not call Store; the caller must persist the object. It
    ''' returns the last identifier it assigned, or an empty string if the object has neither an ID
    ''' nor a Permanent_Identifier field. It returns Nothing on error.
    ''' </summary>
    Public Function CalcAttributes(ByVal pObj As ESRI.ArcGIS.Geodatabase.IObject, Optional ByVal sRch As String = "", Optional ByVal sID As String = "") As String
        '*******************************************************************************************************************
        'Purpose: Calculates common atttributes (ComID, EventDate, ReachSMDate, ReachResolution, Source_FeatureID, FeatureClassRef)
        '*******************************************************************************************************************


        Try
            Dim ID As String = ""
            Dim ReachSMDate As Date

            ' The reach date is looked up only when a reach code is given. A blank or all-space
            ' sRch leaves ReachSMDate at its default Date value, and that value is never written.
            If Trim(sRch) <> "" Then
                ReachSMDate = GetReachSMDate(RouteWorkspace, sRch)
            End If

            'to apply GUID ID
            If pObj.Fields.FindField("ID") > -1 Then
                ' With no sID supplied, each identifier field gets its own fresh GUID. When both
                ' fields exist, the returned ID is the Permanent_Identifier value, because it
                ' overwrites the ID one.
                If sID = "" Then
                    ID = GetNewGuid()
                Else
                    ID = sID
                End If
                pObj.Value(pObj.Fields.FindField("ID")) = ID
            End If

            ' If sID is supplied, ID and Permanent_Identifier both receive that same string.
            If pObj.Fields.FindField("Permanent_Identifier") > -1 Then
                If sID = "" Then
                    ID = GetNewGuid()
                Else
                    ID = sID
                End If
                pObj.Value(pObj.Fields.FindField("Permanent_Identifier")) = ID
            End If

            ' CalcIDValues receives the identifier chosen above. That may be an empty string when
            ' neither identifier field exists.
            If pObj.Fields.FindField("ComID") > -1 Or pObj.Fields.FindField("PERMANENT_IDENTIFIER") > -1 Then
                CalcIDValues(pObj, ID, False)
            End If

            If pObj.Fields.FindField("EventDate") > -1 Then
                ' EventDate is stamped with the local clock time at the moment this routine runs.
                pObj.Value(pObj.Fields.FindField("EventDate")) = Now
            End If

            If pObj.Fields.FindField("ReachSMDate") > -1 And Trim(sRch) <> "" Then
                pObj.Value(pObj.Fields.FindField("ReachSMDate")) = ReachSMDate
            End If

            ' ReachResolution and FeatureClassRef are reset to their schema default values. Any
            ' value already on the object is overwritten.
            If pObj.Fields.FindField("ReachResolution") > -1 Then
                pObj.Value(pObj.Fields.FindField("ReachResolution")) = pObj.Fields.Field(pObj.Fields.FindField("ReachResolution")).DefaultValue
            End If

            If pObj.Fields.FindField("Source_FeatureID") > -1 Then
                ' Source_FeatureID is written only when the shared CalcSrcFeatID flag is set. In
                ' that case an empty SrcFeatID is stored as null rather than as an empty string.
                If CalcSrcFeatID Then
                    If SrcFeatID = "" Then
                        pObj.Value(pObj.Fields.FindField("Source_FeatureID")) = DBNull.Value
                    Else
                        pObj.Value(pObj.Fields.FindField("Source_FeatureID")) = SrcFeatID
                    End If
                End If
            End If

            If pObj.Fields.FindField("FeatureClassRef") > -1 Then
                pObj.Value(pObj.Fields.FindField("FeatureClassRef")) = pObj.Fields.Field(pObj.Fields.FindField("FeatureClassRef")).DefaultValue
            End If

            Return ID

        Catch MyCOMException As System.Runtime.InteropServices.COMException
            showErrorMessage(True, MyCOMException, "COM Error.")
            Return Nothing
        Catch exc As Exception
            showErrorMessage(True, exc, "HEM Error")
            Return Nothing
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Both flags are always applied, so passing False actively turns that awareness off. pGeom
    ''' must support both the M and Z awareness interfaces, or the cast fails and is reported.
    ''' </summary>
    Public Sub MakeAware(ByVal pGeom As ESRI.ArcGIS.Geometry.IGeometry, ByVal bMAware As Boolean, ByVal bZAware As Boolean)
        '*******************************************************************************************************************
        'Purpose: Makes a geometry M and/or Z Aware
        'Inputs: 
        '   pGeom -  ESRI.ArcGIS.Geometry.IGeometry.  ;Geometry to handle
        '   bMAware - Boolean  ;Make M Aware
        '   bZAware - Boolean  ;Make Z Aware
        '*******************************************************************************************************************

        Try
            Dim lMAware As ESRI.ArcGIS.Geometry.IMAware
            Dim lZAware As ESRI.ArcGIS.Geometry.IZAware
            lMAware = pGeom
            lMAware.MAware = bMAware
            lZAware = pGeom
            lZAware.ZAware = bZAware
        Catch MyCOMException As System.Runtime.InteropServices.COMException
            showErrorMessage(True, MyCOMException, "COM Error.")
        Catch exc As Exception
            showErrorMessage(True, exc, "HEM Error")
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Sets the map extent around a geometry and redraws. Lines and polygons get margin, and points
    ''' are widened to a minimum surrounding area.
    ''' </summary>
    Sub ZoomToGeom(ByVal pGeom As IGeometry)
        '*******************************************************************************************************************
        'Purpose:   Zooms to a geometry object
        'Inputs:    ByVal pGeom as IGeometry
        'Returns:   Nothing
        '****************************************************************************************************************

        Try
            Dim qEnv As IEnvelope
            Dim pMxDoc As IMxDocument
            Dim pTmpGeom As IGeometry
            pMxDoc = GetHEMApp.Document
            ' The geometry is cloned so that projecting it to the map's spatial reference does not
            ' alter the caller's geometry.
            pTmpGeom = Clone(pGeom)
            pTmpGeom.Project(pMxDoc.FocusMap.SpatialReference)
            pTmpGeom.SpatialReference = pMxDoc.FocusMap.SpatialReference
            qEnv = pTmpGeom.Envelope
            ' The original geometry's type decides the expansion. Other types, such as
            ' multipoints, keep their plain envelope.
            If pGeom.GeometryType = esriGeometryType.esriGeometryPolyline Or pGeom.GeometryType = esriGeometryType.esriGeometryPolygon Then
                ' With the ratio flag True, the envelope grows to 1.2 times its width and height
                ' around its centre. For example, a 1000 by 500 extent becomes 1200 by 600.
                qEnv.Expand(1.2, 1.2, True)
            ElseIf pGeom.GeometryType = esriGeometryType.esriGeometryPoint Then
                'Pan to Point
                'Allow at least 100' radius around point for street/image level zooms
                If pMxDoc.FocusMap.MapUnits = esriUnits.esriDecimalDegrees Then
                    ' A point's envelope has no size, so it is expanded by a fixed distance in map
                    ' units rather than by a ratio.
                    qEnv.Expand(0.00125, 0.00125, False)
                Else
                    ' In projected map units 100 feet, converted to map units, is added either side of
                    ' the point.
                    Dim pUnitConverter As IUnitConverter = New UnitConverter
                    ' For example, in a map whose units are metres, 100 feet converts to about
                    ' 30.48. That distance is then added on each side of the point.
                    Dim dRadius As Double = pUnitConverter.ConvertUnits(100, esriUnits.esriFeet, pMxDoc.FocusMap.MapUnits)
                    qEnv.Expand(dRadius, dRadius, False)
                End If
            End If
            pMxDoc.ActiveView.Extent = qEnv
            pMxDoc.ActiveView.Refresh()
            ' DoEvents lets the refresh be processed before control returns to the caller.
            System.Windows.Forms.Application.DoEvents()

        Catch MyCOMException As System.Runtime.InteropServices.COMException
            showErrorMessage(True, MyCOMException, "COM Error.")
        Catch exc As Exception
            showErrorMessage(True, exc, "HEM Error")
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Holds the host application that other routines use, for example LoadEditTargets, which uses
    ''' it to find the editor extension.
    ''' </summary>
    Public Property Application() As ESRI.ArcGIS.Framework.IApplication
        Get
            Application = m_pApp
        End Get
        Set(ByVal Value As ESRI.ArcGIS.Framework.IApplication)
            m_pApp = Value
        End Set
    End Property

    ''' <summary>
    ''' Shared flag that sketch handling sets and reads through the module-level backing field.
    ''' </summary>
    Public Property GetShiftPressed() As Boolean
        '*******************************************************************************************************************
        'Purpose:   Returns whether or not the shift key has been pressed during a Sketch Motion event
        'Inputs:    Nothing
        'Returns:   Nothing
        '****************************************************************************************************************

        Get
            GetShiftPressed = m_pShiftPressed
        End Get
        Set(ByVal Value As Boolean)
            m_pShiftPressed = Value
        End Set

    End Property

    ''' <summary>
    ''' The value is stored by a setter; this property does no distance test of its own.
    ''' </summary>
    Public Property IsSketchDotOnRoute() As Boolean
        '*******************************************************************************************************************
        'Purpose:   Indicates whether or not the current location of the mouse is within 3 meters of a route
        'Inputs:    Nothing
        'Returns:   True if it is, false if not
        '****************************************************************************************************************

        Get
            IsSketchDotOnRoute = m_bSketchDotOnRoute
        End Get
        Set(ByVal Value As Boolean)
            m_bSketchDotOnRoute = Value
        End Set

    End Property

    ''' <summary>
    ''' Backing store for the cursor point. It holds a reference to whatever point was assigned, not
    ''' a copy.
    ''' </summary>
    Public Property SetSketchPoint() As ESRI.ArcGIS.Geometry.IPoint
        '*******************************************************************************************************************
        'Purpose:   Gets or sets the coordinates under the cursor during sketch motion
        'Inputs:    Nothing
        'Returns:   Nothing
        '****************************************************************************************************************

        Get
            SetSketchPoint = m_pSketchPoint
        End Get
        Set(ByVal Value As ESRI.ArcGIS.Geometry.IPoint)
            m_pSketchPoint = Value
        End Set

    End Property

    ''' <summary>
    ''' Creates the edit target control on first use and returns its window handle as an integer. It
    ''' returns 0 if creating the control or its handle fails.
    ''' </summary>
    Function GetEditTargetHandle() As Integer

        Try
            ' Later calls reuse the same control instance, so the handle stays stable for the
            ' session.
            If mUCEditTarget Is Nothing Then
                mUCEditTarget = New ucEditTarget
            End If
            GetEditTargetHandle = mUCEditTarget.Handle.ToInt32
        Catch ex As Exception
            logError(ex)
            GetEditTargetHandle = 0
        End Try

    End Function

    ''' <summary>
    ''' Same lazy pattern as GetEditTargetHandle. It must run before SetEditTask or LoadEditTasks,
    ''' which assume the control exists.
    ''' </summary>
    Function GetEditTaskHandle() As Integer

        Try
            If mUCEditTask Is Nothing Then
                mUCEditTask = New ucEditTask
            End If
            GetEditTaskHandle = mUCEditTask.Handle.ToInt32
        Catch ex As Exception
            logError(ex)
            GetEditTaskHandle = 0
        End Try

    End Function

    Sub SetEditTask(ByVal TaskName As String)
        ' Setting SelectedItem to text that is not in the list leaves the selection unchanged.
        mUCEditTask.cboEditTask.SelectedItem = TaskName
    End Sub

    Sub SetEditTarget(ByVal TargetName As String)
        ' Requires GetEditTargetHandle to have created the control first.
        mUCEditTarget.cboEditTarget.SelectedItem = TargetName
    End Sub

    ''' <summary>
    ''' Rebuilds the task list from scratch each call. The order of the Add calls here is the
    ''' display order.
    ''' </summary>
    Sub LoadEditTasks()

        With mUCEditTask.cboEditTask
            .Items.Clear()

            .Items.Add("Create Point Event")
            .Items.Add("Update Point Event")
            .Items.Add("Create Line Event")
            .Items.Add("Update Line Event")
            .Items.Add("Create Area Event - Entire Waterbody")
            .Items.Add("Create Area Event - Partial Waterbody")
            .Items.Add("Update Area Event")
            .Items.Add("Create Multiple Events Upstream")
            .Items.Add("Create Multiple Events Downstream")
            .Items.Add("Copy Event")
            .Items.Add("Delete Event")
            .Items.Add("Merge Events")
            .Items.Add("Split Event")
            .Items.Add("Measure Linear Distance")
            .Items.Add("Go X Distance")

            ' The list is never empty after the adds above, so the first task, "Create Point
            ' Event", always ends up selected.
            If .Items.Count > 0 Then
                .SelectedIndex = 0
            End If
        End With

    End Sub

    ''' <summary>
    ''' Fills the edit target list with editable, non-NHD layers that have a Permanent_Identifier
    ''' field and match the requested geometry type.
    ''' </summary>
    Sub LoadEditTargets(ByVal TargetType As String)
        Dim iGeomType As Integer

        Try

            Dim qID As UID
            Dim qEditor As IEditor
            Dim qEditLayers As IEditLayers
            Dim qEditWorkspace As IWorkspace
            Dim qMap As IMap
            Dim qDataset As IDataset
            Dim qFLayer As IFeatureLayer
            Dim qLayers As IEnumLayer
            Dim qLayer As ILayer
            Dim qLayerFields As ILayerFields

            mUCEditTarget.cboEditTarget.Items.Clear()

            mUCEditTarget.cboEditTarget.Refresh()

            ' The type comparison ignores case. For example, "point" maps to the point geometry
            ' type. "LINE/AREA" leaves iGeomType at 0 and is handled by its own branch below. Any
            ' other text sets the value 99, which matches every shape type.
            If UCase(TargetType) = "LINE" Then
                iGeomType = esriGeometryType.esriGeometryPolyline
            ElseIf UCase(TargetType) = "POINT" Then
                iGeomType = esriGeometryType.esriGeometryPoint
            ElseIf UCase(TargetType) = "AREA" Then
                iGeomType = esriGeometryType.esriGeometryPolygon
            ElseIf UCase(TargetType) = "LINE/AREA" Then
                'do nothing
            Else
                iGeomType = 99
            End If

            'Loop through all available layers.
            'Check to see if the layer is editable.
            'Check to see if the layer is a line, point or area type layer.
            'Check to ensure the layer is not an NHD layer.
            'Check to see if the layer has a "Permanent_Identifier" Field
            'If all tests pass, then add the layer name to the list of available layers.
            qID = New UID
            qID.Value = "{F8842F20-BB23-11D0-802B-0000F8037368}"
            ' The UID set just above is used to look up the extension, which is then used as both
            ' the editor and its edit layer list.
            qEditor = Application.FindExtensionByCLSID(qID)
            qEditLayers = qEditor
            qEditWorkspace = qEditor.EditWorkspace
            qID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}"
            qMap = qEditor.Map

            ' The layer UID reassigned just above filters the map's layers. True makes the
            ' enumeration include layers nested inside group layers.
            qLayers = qMap.Layers(qID, True)
            qLayers.Reset()
            qLayer = qLayers.Next

            Do Until qLayer Is Nothing
                If qLayer.Valid Then
                    ' Layers are skipped unless they are valid, editable in the current edit
                    ' session and not NHD layers. Each surviving layer is listed by its dataset's
                    ' browse name.
                    If qEditLayers.IsEditable(qLayer) Then
                        qFLayer = qLayer
                        qDataset = qFLayer.FeatureClass
                        If Not IsNHDLayer(qDataset.BrowseName) Then
                            qLayerFields = qFLayer
                            If UCase(TargetType) = "LINE/AREA" Then
                                ' In LINE/AREA mode, polygon and polyline layers are accepted;
                                ' other shape types are skipped.
                                If qLayerFields.FindField("Permanent_Identifier") > 0 And _
                                    (qFLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon Or qFLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline) Then
                                    mUCEditTarget.cboEditTarget.Items.Add(qDataset.BrowseName)
                                End If
                            Else
                                ' A layer is accepted when its shape type equals the requested
                                ' type. When iGeomType is 99, any shape type is accepted, provided
                                ' the Permanent_Identifier field is found.
                                If qLayerFields.FindField("Permanent_Identifier") > 0 And qFLayer.FeatureClass.ShapeType = iGeomType Then
                                    mUCEditTarget.cboEditTarget.Items.Add(qDataset.BrowseName)
                                ElseIf qLayerFields.FindField("Permanent_Identifier") > 0 And iGeomType = 99 Then
                                    'Type was 99 meaning load all layers regardless of type
                                    mUCEditTarget.cboEditTarget.Items.Add(qDataset.BrowseName)
                                End If
                            End If
                        End If
                    End If
                End If
                qLayer = qLayers.Next
            Loop

            ' An empty result gets one blank entry. Otherwise the previous target is reselected if
            ' it is still listed, and the first entry is selected if not.
            If mUCEditTarget.cboEditTarget.Items.Count = 0 Then
                mUCEditTarget.cboEditTarget.Items.Add("")
            ElseIf Trim(PreviousTarget) = "" Then
                mUCEditTarget.cboEditTarget.SelectedIndex = 0
            Else
                If mUCEditTarget.cboEditTarget.Items.Contains(PreviousTarget) Then
                    mUCEditTarget.cboEditTarget.SelectedItem = PreviousTarget
                Else
                    mUCEditTarget.cboEditTarget.SelectedIndex = 0
                End If
            End If

        Catch excom As COMException
            logError(excom)
        Catch ex As Exception
            logError(ex)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Matches on the end of the upper-cased name, so schema- or owner-qualified names still match.
    ''' For example, "sde.NHDFlowline" ends in "NHDFLOWLINE" and returns True. A name shorter than
    ''' the suffix is compared whole and cannot match.
    ''' </summary>
    Public Function IsNHDLayer(ByVal LayerName As String) As Boolean
        'Check to see if layer is a part of the NHD
        Try

            If VB.Right(UCase(LayerName), 14) = "NHDLINEEVENTFC" Then Return True
            If VB.Right(UCase(LayerName), 14) = "NHDAREAEVENTFC" Then Return True
            If VB.Right(UCase(LayerName), 15) = "NHDPOINTEVENTFC" Then Return True
            If VB.Right(UCase(LayerName), 21) = "NHDLINEEVENTFC_BACKUP" Then Return True
            If VB.Right(UCase(LayerName), 21) = "NHDAREAEVENTFC_BACKUP" Then Return True
            If VB.Right(UCase(LayerName), 22) = "NHDPOINTEVENTFC_BACKUP" Then Return True
            If VB.Right(UCase(LayerName), 7) = "NHDAREA" Then Return True
            If VB.Right(UCase(LayerName), 11) = "NHDFLOWLINE" Then Return True
            ' The "FLOWLINE" suffix also catches names that merely end in FLOWLINE without any NHD
            ' prefix.
            If VB.Right(UCase(LayerName), 8) = "FLOWLINE" Then Return True
            If VB.Right(UCase(LayerName), 7) = "NHDLINE" Then Return True
            If VB.Right(UCase(LayerName), 8) = "NHDPOINT" Then Return True
            If VB.Right(UCase(LayerName), 12) = "NHDWATERBODY" Then Return True

            Return False

        Catch exm As COMException
            ' Any error counts as an NHD layer, which keeps that layer out of the edit target
            ' list.
            Return True
        Catch ex As Exception
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Scans stand-alone feature classes first, then the classes inside each feature dataset. It
    ''' opens the first one whose unqualified name matches, ignoring case, and returns Nothing when
    ''' there is no match.
    ''' </summary>
    Public Function GetFCByName(ByVal Name As String, ByVal pWorkspace As IWorkspace) As IFeatureClass

        'Purpose:   Returns a Feature Class based on it's name from a given workspace
        'Inputs:    ByVal Name as String
        'Returns:   IFeatureClass if found

        Try
            Dim iInStr As Integer
            Dim sCheckName As String
            Dim qFeatureWorkspace As IFeatureWorkspace
            Dim qName As IName
            Dim qFC As IFeatureClass
            'Connect to workspace
            qFeatureWorkspace = pWorkspace

            'Search stand alone feature classes
            Dim pEnumDSName As IEnumDatasetName
            pEnumDSName = pWorkspace.DatasetNames(esriDatasetType.esriDTFeatureClass)
            Dim pDSName As IDatasetName
            Dim pDSNames As IEnumDatasetName
            pEnumDSName.Reset()
            pDSName = pEnumDSName.Next
            Do Until pDSName Is Nothing
                'Test for database owner
                iInStr = InStr(pDSName.Name, ".")
                If iInStr > 0 Then
                    sCheckName = Right(pDSName.Name, pDSName.Name.Length - iInStr)
                    iInStr = InStr(sCheckName, ".")
                    If iInStr > 0 Then
                        sCheckName = Right(sCheckName, sCheckName.Length - iInStr)
                    End If
                Else
                    sCheckName = pDSName.Name
                End If
                If UCase(sCheckName) = UCase(Name) Then
                    qName = pDSName
                    qFC = qName.Open
                    If qFC Is Nothing Then
                        ' A match that opens to Nothing stops the stand-alone search. The feature
                        ' dataset search below still runs.
                        Exit Do
                    Else
                        Return qFC
                    End If
                End If
                pDSName = pEnumDSName.Next
            Loop
            'Search feature datasets
            pEnumDSName = pWorkspace.DatasetNames(esriDatasetType.esriDTFeatureDataset)
            pEnumDSName.Reset()
            pDSName = pEnumDSName.Next
            Do Until pDSName Is Nothing
                ' pDSName is reused for the subset entries. After the inner loop ends it is
                ' Nothing, and the next line of the outer loop reassigns it from the outer
                ' enumerator.
                pDSNames = pDSName.SubsetNames
                pDSNames.Reset()
                pDSName = pDSNames.Next
                Do Until pDSName Is Nothing
                    'Test for database owner
                    iInStr = InStr(pDSName.Name, ".")
                    If iInStr > 0 Then
                        sCheckName = Right(pDSName.Name, pDSName.Name.Length - iInStr)
                        iInStr = InStr(sCheckName, ".")
                        If iInStr > 0 Then
                            sCheckName = Right(sCheckName, sCheckName.Length - iInStr)
                        End If
                    Else
                        sCheckName = pDSName.Name
                    End If
                    If UCase(sCheckName) = UCase(Name) Then
                        qName = pDSName
                        qFC = qName.Open
                        If qFC Is Nothing Then
                            ' This Exit Do leaves only the inner loop, so the search continues
                            ' with the next feature dataset.
                            Exit Do
                        Else
                            Return qFC
                        End If
                    End If
                    pDSName = pDSNames.Next
                Loop
                pDSName = pEnumDSName.Next
            Loop
            Return Nothing

        Catch MyCOMException As System.Runtime.InteropServices.COMException
            logError(MyCOMException)
            Return Nothing
        Catch exc As Exception
            logError(exc)
            Return Nothing
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Looks up the class directly by its qualified name instead of enumerating every dataset as
    ''' GetFCByName does. The owner is passed through to GetQualifiedName.
    ''' </summary>
    Public Function GetFCByName2(ByVal Name As String, ByVal pWorkspace As IWorkspace, ByVal strOwner As String) As IFeatureClass
        Try
            'Purpose Open the Featrue Class instead of  GetFCByName function
            'Inputs:    ByVal Name as String
            'Returns:   IFeatureClass if found 
            Dim pFeatureWorkSpace As IFeatureWorkspace
            Dim sName As String
            Dim pFeatureClass As IFeatureClass
            pFeatureWorkSpace = pWorkspace
            Dim pWS2 As IWorkspace2 = pWorkspace
            sName = GetQualifiedName(pWorkspace, Name, strOwner)

            ' NameExists is checked first, so a missing class simply returns Nothing instead of
            ' going through the error path of OpenTable.
            If pWS2.NameExists(esriDatasetType.esriDTFeatureClass, sName) Then
                ' The table returned by OpenTable is assigned to an IFeatureClass variable. If
                ' that cast fails, the exception handler below returns Nothing.
                pFeatureClass = pFeatureWorkSpace.OpenTable(sName)
            End If
            If pFeatureClass Is Nothing Then
                Return Nothing
            Else
                Return pFeatureClass
            End If
        Catch MyCOMException As System.Runtime.InteropServices.COMException
            logError(MyCOMException)
            Return Nothing
        Catch exc As Exception
            logError(exc)
            Return Nothing
        Finally

        End Try
    End Function
#End Region

End Module
