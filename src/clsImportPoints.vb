' Imports an ArcMap command that copies point features from the layer selected in the table of
' contents into the point event feature class chosen as edit target, placing each new event on a
' route feature class. OnClick checks the edit session, layer, shape types, edit task, target and
' route classes, then builds a cursor over the selected features or, after the user confirms, over
' all features. Sources with both REACHCODE and MEASURE fields go to ImportfromHEMDataset, which
' places each point by reach code and measure; all others go to ImportfromGenericDataset, which
' snaps each point, or each part of a multipoint, to the route through a network flag via
' MakeNewPoint and CreateImportPoint. OnClick must set m_pRtFC and RouteWorkspace before either
' path runs, and both paths end by clearing flash graphics and showing a results report.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.EditorExt
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.NetworkAnalysis
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
''' <summary>
''' The three GUIDs in this attribute are the same values as the ClassId, InterfaceId and EventsId
''' constants below, so the two must change together.
''' </summary>
<ComClass("B755A3F0-E9AE-4290-9396-1435C275F9D2", "1B3C35C2-B95E-4c09-BF0D-9733B15AB13F", "E16AEB60-A4CE-4dfc-A5FD-DDEA6A884AC4")> _
Public Class clsImportPoints
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand

#Region "COM GUIDs"
    Public Const ClassId As String = "B755A3F0-E9AE-4290-9396-1435C275F9D2"
    Public Const InterfaceId As String = "1B3C35C2-B95E-4c09-BF0D-9733B15AB13F"
    Public Const EventsId As String = "E16AEB60-A4CE-4dfc-A5FD-DDEA6A884AC4"
#End Region

    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Runs during COM registration and adds this class's CLSID to the ArcMap commands
        ' component category, which is how ArcMap finds the command.
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Register(String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID))
    End Sub

    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Removes the category entry added by RegisterFunction when the assembly is unregistered.
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Unregister(String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID))
    End Sub

#Region "Class Constructor"
    Public Sub New()
        MyBase.New()

        MyBase.m_category = "HEM" 'localizable text 
        MyBase.m_caption = "Import Points"  'localizable text 
        MyBase.m_message = "Import points into target event featureclass."  'localizable text
        MyBase.m_toolTip = "Import Points"  'localizable text
        MyBase.m_name = "HEM_Import_Points"

        Try
            ' The button image is read from an embedded resource found through the assembly that
            ' holds clsClearElements.
            MyBase.m_bitmap = New System.Drawing.Bitmap(GetType(clsClearElements).Assembly.GetManifestResourceStream("DORDEZO.imgHEMImportPoints.bmp"))

        Catch argExc As ArgumentException
            ' The Catch accepts every ArgumentException. Only one thrown by the Bitmap(Stream)
            ' constructor clears the bitmap; any other is swallowed and the bitmap is left unset.
            If argExc.TargetSite.ToString = "Void .ctor(System.IO.Stream)" Then
                '@ does not work with some bitmaps no idea why.
                MyBase.m_bitmap = Nothing
            End If
        End Try

    End Sub
#End Region

#Region "Class Fields"
    Private m_bPointImported As Boolean
    ''' <summary>
    ''' Set by OnCreate and read by Enabled. It stays Nothing when the hook is not an ArcMap
    ''' application.
    ''' </summary>
    Private m_pEditor As IEditor
    Private m_pApp As IApplication
    ''' <summary>
    ''' Route feature class. OnClick sets it before either import path runs, and GetRouteGeom and
    ''' MakeFlag read it for every point.
    ''' </summary>
    Private m_pRtFC As IFeatureClass
#End Region

#Region "Overriden Class Methods"

    ''' <summary>
    ''' The command is available only during an edit session. Any exception gives False instead of
    ''' an error, including the case where m_pEditor was never set.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Try
                If m_pEditor.EditState = esriEditState.esriStateNotEditing Then
                    Return False
                End If

                Return True

            Catch COMEx As COMException
                Return False
            Catch ex As Exception
                Return False
            Finally
            End Try
        End Get
    End Property

    Property ImportedPoint() As Boolean
        Get
            Return m_bPointImported
        End Get
        Set(value As Boolean)
            m_bPointImported = value
        End Set
    End Property


    ''' <summary>
    ''' ArcMap passes its application as the hook. Only when the hook is an IMxApplication are
    ''' Application, m_pApp and m_pEditor assigned; otherwise all three stay unset.
    ''' </summary>
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook Is Nothing Then Return

        If TypeOf hook Is IMxApplication Then
            Application = CType(hook, IApplication)
            m_pApp = CType(hook, IApplication)
            Dim pUID As New UIDClass
            pUID.Value = "{F8842F20-BB23-11D0-802B-0000F8037368}" ' Editor UID
            m_pEditor = m_pApp.FindExtensionByCLSID(pUID)
        End If

    End Sub

    ''' <summary>
    ''' Each check below shows a message and exits before any edit operation starts. The order runs
    ''' from the cheapest check on the user's choices to the lookups in the document.
    ''' </summary>
    Public Overrides Sub OnClick()
        Try
            ' If GetMetadataIDTable returns Nothing for the edit workspace, the command ends here
            ' without showing a message of its own.
            If GetMetadataIDTable(EditWorkspace) Is Nothing Then Exit Sub

            Dim pUID As New UIDClass
            pUID.Value = "{F8842F20-BB23-11D0-802B-0000F8037368}" ' Editor UID
            ' The editor is looked up again here, not taken from m_pEditor, and is passed on so
            ' each import routine can wrap its work in edit operations.
            Dim pEditor As IEditor = m_pApp.FindExtensionByCLSID(pUID)

            Dim pMxDoc As IMxDocument = Me.m_pApp.Document

            'test if user has selected a layer in TOC
            If pMxDoc.SelectedLayer Is Nothing Then
                MsgBox("Must select point layer in the TOC. Points will be imported" & _
                    " from the selected layer.", MsgBoxStyle.Information, "HEM: Import Points")
                Exit Sub
            End If

            'check for feature layer only
            If Not TypeOf pMxDoc.SelectedLayer Is IGeoFeatureLayer Then
                MsgBox("Selected layer must be a single featurelayer." & _
                    " Not a workspace, table, group or raster layer.", _
                    MsgBoxStyle.Information, "HEM: Import Points")
                Exit Sub
            End If

            'Assign input featurelayer
            Dim pFLayer As IFeatureLayer
            pFLayer = pMxDoc.SelectedLayer

            'Assign input feature selection
            Dim pFeatSel As IFeatureSelection
            ' The same layer object is reached through its IFeatureSelection interface, so its
            ' selection set can be read.
            pFeatSel = pFLayer

            'test for point featureclass
            If pFLayer.FeatureClass.ShapeType <> esriGeometryType.esriGeometryPoint _
                And pFLayer.FeatureClass.ShapeType <> esriGeometryType.esriGeometryMultipoint Then
                ' Multipoint sources are accepted as well as points. Only the generic path splits
                ' a multipoint into its parts.
                MsgBox("Input featureclass must be a Point featureclass.", _
                    MsgBoxStyle.Information, "HEM: Import Points")
                Exit Sub
            End If

            'check edit task
            If Not mUCEditTask.cboEditTask.SelectedItem = "Create Point Event" Then
                MsgBox("Edit Task must be set to Create Point Event.", MsgBoxStyle.Information, "HEM: Import Points")
                Exit Sub
            End If

            'get ESRI cursor of selected features
            'or get all features if no selected
            Dim pFCur As IFeatureCursor

            'Check if there are any selected features
            If pFeatSel.SelectionSet.Count = 0 Then
                ' With an empty selection the user is asked first, and Search(Nothing, False) then
                ' returns every feature in the class. With a selection, the selection set's Search
                ' fills pFCur through its ByRef argument.
                Dim iButtonClick As Integer = MsgBox("No selected features for layer: " & pFLayer.Name _
                    & ". Do you want to import all points from this layer?", MsgBoxStyle.YesNo, "HEM: Import Points")
                If iButtonClick = MsgBoxResult.No Then
                    'User is exiting
                    Exit Sub
                End If
                pFCur = pFLayer.FeatureClass.Search(Nothing, False)
            Else
                'Assign feature selection set
                pFeatSel.SelectionSet.Search(Nothing, False, pFCur)
            End If

            'Assign target event featureclass
            Dim strEnteredTarget As String = CStr(mUCEditTarget.cboEditTarget.SelectedItem)
            Dim pTargetEvtFC As IFeatureClass
            Dim strImportStatus As String

            Dim pTargetDS As IDataset
            ' The target is looked up by the name chosen in the edit target combo box. Only simple
            ' point classes are accepted as targets, even though multipoint sources are allowed.
            pTargetEvtFC = GetFCFromTOC("EVENT", strEnteredTarget, Nothing)
            If pTargetEvtFC Is Nothing Then
                MsgBox("No target event featureclass found in map document.", MsgBoxStyle.Information, "HEM Error")
                Exit Sub
            ElseIf pTargetEvtFC.ShapeType <> esriGeometryType.esriGeometryPoint Then
                MsgBox("Target event featureclass must be a Point featureclass.", MsgBoxStyle.Information, "HEM: Import Points")
                Exit Sub
            Else
                pTargetDS = pTargetEvtFC
            End If

            'Assign source route
            m_pRtFC = GetFCFromTOC("ROUTE", "", Nothing)
            If m_pRtFC Is Nothing Then
                MsgBox("No route featureclass (Flowline) found in map document.", MsgBoxStyle.Information, "HEM Error")
                Exit Sub
            Else
                'Assign route workspace
                Dim pRTDS As IDataset
                pRTDS = m_pRtFC
                RouteWorkspace = pRTDS.Workspace
            End If

            'Import Point into target event feature class
            'Input feature class must be point and have the
            'REACHCODE and MEASURE fields.
            Dim bIsHEMDs As Boolean = True
            ' FindField returns -1 for a missing field, so both fields must be present to take the
            ' reach and measure path. For example, a source that has REACHCODE but no MEASURE goes
            ' to the generic path.
            If pFLayer.FeatureClass.Fields.FindField("REACHCODE") < 0 Then bIsHEMDs = False
            If pFLayer.FeatureClass.Fields.FindField("MEASURE") < 0 Then bIsHEMDs = False
            If bIsHEMDs Then
                ImportfromHEMDataset(pFLayer, pTargetEvtFC, pMxDoc, pFCur, pEditor, strEnteredTarget, strImportStatus)
            Else
                ImportfromGenericDataset(pFLayer, pTargetEvtFC, pMxDoc, pFCur, pEditor, strEnteredTarget, strImportStatus)
            End If

        Catch COMExc As COMException
            ' Errors thrown during the checks end up here. Errors inside the import routines are
            ' caught and reported by those routines.
            showErrorMessage(True, COMExc, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try
    End Sub

#End Region

#Region "Import Functions and Subs"

    ''' <summary>
    ''' Handles every feature that has a non-empty shape in its own edit operation: the point is
    ''' located on the route from its reach code and measure, the target feature is created, and
    ''' fields with the same name are copied. A failure aborts only that feature's operation and is
    ''' counted. Features with no geometry are counted as failed without opening an operation.
    ''' </summary>
    Private Function ImportfromHEMDataset(pFLayer As IFeatureLayer, pTargetEvtFC As IFeatureClass, pMxDoc As IMxDocument, _
                                        pFCur As IFeatureCursor, pEditor As IEditor, pTarget As String, pImpStatus As String)
        Dim pFeat As IFeature
        Dim pFields As IFields
        Dim pNewPtFeat As IFeature
        Dim pFld As IField
        Dim pMap As IMap
        Dim pPointEventsObject As PointEvents
        Dim pPoint As IPoint
        Try
            Dim strRchcode As String
            Dim strNewPIDUnique As String
            Dim lCounter As Long
            Dim lErrCounter As Long

            lCounter = 0
            lErrCounter = 0

            'Set map
            pMap = pMxDoc.FocusMap

            pImpStatus = "Import Points Results" & vbCr & vbCr & _
                            "From Featurelayer: " & pFLayer.Name & _
                            vbCr & "To Featureclass: " & pTarget & vbCr & _
                            "Import Method: Existing NHD/HEM Attributes used for import." & vbCr

            SetHourglass(True)

            'iterate thru input cursor
            pFeat = pFCur.NextFeature
            Do Until pFeat Is Nothing
                'Skip feature if no geom.
                If Not pFeat.Shape Is Nothing AndAlso Not pFeat.Shape.IsEmpty Then
                    Try

                        ' The operation is started before CreateFeature, so AbortOperation in the
                        ' Catch below can roll back a feature that was only half written.
                        pEditor.StartOperation()
                        'Set Reachcode to new record
                        strRchcode = pFeat.Value(pFeat.Fields.FindField("ReachCode")) & ""
                        Dim dMeasure As Double = pFeat.Value(pFeat.Fields.FindField("Measure"))
                        ' The measure is rounded to five decimals, so 42.1234567 becomes 42.12346.
                        ' The same rounded value is used to place the point and is written to
                        ' MEASURE.
                        dMeasure = Math.Round(dMeasure, 5)

                        'Get Point on route geometry for new point event
                        pPoint = GetRouteGeom(m_pRtFC, strRchcode, "ReachCode", dMeasure, -9999)
                        MakeAware(pPoint, False, False)
                        pNewPtFeat = pTargetEvtFC.CreateFeature
                        pNewPtFeat.Shape = pPoint

                        'Assign fields
                        pFields = pNewPtFeat.Fields
                        Dim i As Integer
                        Dim strFN As String
                        ' Only editable fields that are not geometry, blob or raster are copied,
                        ' and only when a field with the same name exists in the source. Target
                        ' fields without a match keep their defaults.
                        For i = 0 To pFields.FieldCount - 1
                            pFld = pFields.Field(i)
                            strFN = pFld.Name
                            If Not pFld.Type = esriFieldType.esriFieldTypeGeometry _
                                And Not pFld.Type = esriFieldType.esriFieldTypeBlob _
                                And Not pFld.Type = esriFieldType.esriFieldTypeRaster _
                                And pFld.Editable Then
                                If pFeat.Fields.FindField(strFN) > -1 Then
                                    pNewPtFeat.Value(pNewPtFeat.Fields.FindField(strFN)) = _
                                        pFeat.Value(pFeat.Fields.FindField(strFN))
                                End If
                            End If

                        Next i

                        'Create permid for new point event
                        strNewPIDUnique = UCase(GetNewGuid())

                        If pNewPtFeat.Fields.FindField("PERMANENT_IDENTIFIER") > -1 Then _
                            pNewPtFeat.Value(pNewPtFeat.Fields.FindField("PERMANENT_IDENTIFIER")) = strNewPIDUnique

                        If pNewPtFeat.Fields.FindField("EVENTDATE") > -1 Then _
                            pNewPtFeat.Value(pNewPtFeat.Fields.FindField("EVENTDATE")) = Now

                        If pNewPtFeat.Fields.FindField("COMID") > -1 Then _
                            pNewPtFeat.Value(pNewPtFeat.Fields.FindField("COMID")) = GetNextID(1)

                        If pNewPtFeat.Fields.FindField("MEASURE") > -1 Then _
                            pNewPtFeat.Value(pNewPtFeat.Fields.FindField("MEASURE")) = dMeasure
                        ' Store runs before StopOperation, so the new row and its attributes form
                        ' a single undo step.
                        pNewPtFeat.Store()


                        pEditor.StopOperation("HEM: Import Point")
                        lCounter = lCounter + 1
                    Catch ex As Exception
                        ' The failure is counted and logged, and the loop goes on to the next
                        ' feature instead of ending the import.
                        lErrCounter = lErrCounter + 1
                        'Pass if exception: Just skip.
                        pEditor.AbortOperation()
                        logError(ex)
                    End Try
                Else
                    lErrCounter = lErrCounter + 1
                End If
                pFeat = pFCur.NextFeature
            Loop


            'clear array and previous flash graphic.
            Call ClearElements()

            SetHourglass(False)

            pTargetEvtFC = Nothing
            ' The identifier appended to the report belongs to the last feature processed, not to
            ' every imported feature.
            pImpStatus = pImpStatus & vbCr & _
                    "Successfully imported: " & CStr(lCounter) & _
                    vbCr & vbCr & "Failed to import: " & CStr(lErrCounter) & _
                    vbCr & strNewPIDUnique

            Dim pTextReport As New frmTextReport
            pTextReport.Application = m_pApp
            pTextReport.txtTextReport.Text = pImpStatus
            pTextReport.Text = "HEM: Import Points"
            pTextReport.ShowDialog()
            pTextReport = Nothing

        Catch COMExc As COMException
            showErrorMessage(True, COMExc, "COM Error.")
            Return Nothing

        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            Return Nothing

        Finally
            ' Drops every COM reference the routine holds, whether it ended normally or through an
            ' error.
            pFeat = Nothing
            pFields = Nothing
            pNewPtFeat = Nothing
            pFld = Nothing
            pMap = Nothing
            pTargetEvtFC = Nothing
            pPointEventsObject = Nothing
            pPoint = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Asks the user to pair a source field with a target field before importing. Cancelling the
    ''' pairing still imports the points without copying values, while StopImport ends the routine
    ''' before any point is touched.
    ''' </summary>
    Private Function ImportfromGenericDataset(pFLayer As IFeatureLayer, pTargetEvtFC As IFeatureClass, pMxDoc As IMxDocument, _
                                        pFCur As IFeatureCursor, pEditor As IEditor, pTarget As String, pImpStatus As String)
        Dim pLinkForm As New frmLinkFields
        pLinkForm.FromLinkFC = pFLayer.FeatureClass
        pLinkForm.ToLinkFC = pTargetEvtFC
        pLinkForm.ShowDialog()

        'Pause execution for 1 second so window update occurs
        Threading.Thread.Sleep(1000)

        Dim bSetLinkField As Boolean
        Dim strFromLinkField As String
        Dim strToLinkField As String
        If Not pLinkForm.LinkFieldCancelled Then
            strFromLinkField = pLinkForm.FromLinkField
            strToLinkField = pLinkForm.ToLinkField
            bSetLinkField = True
        Else
            strFromLinkField = ""
            strToLinkField = ""
            bSetLinkField = False
        End If

        If pLinkForm.StopImport Then
            pLinkForm = Nothing
            Exit Function
        End If
        pLinkForm = Nothing

        Dim lCounter As Long
        Dim lErrCounter As Long
        lCounter = 0
        lErrCounter = 0

        'Set map for subs called with flash code
        Dim pMap As IMap
        pMap = pMxDoc.FocusMap

        pImpStatus = "Import Points Results" & vbCr & vbCr & _
                        "From Featurelayer: " & pFLayer.Name & _
                        vbCr & "To Featureclass: " & pTarget & vbCr & _
                        "Import Method: Geometry from Trace Results." & vbCr

        SetHourglass(True)

        Dim pFeat As IFeature
        'iterate thru input cursor
        pFeat = pFCur.NextFeature
        Dim strImportFeats As String
        Dim pFeatPt As IPoint
        Dim pImportedPoint As IPoint
        Dim pImportFeat As IFeature
        Dim pNewPointEvent As PointEvents
        Dim pMultipt As IMultipoint
        Dim pPointCol As IPointCollection4
        Dim pPointPart As IPoint
        ' Features whose shape is missing or empty are skipped and counted neither as imported nor
        ' as failed, unlike the reach and measure path.
        Do Until pFeat Is Nothing
            'Skip feature if no geom.
            If Not pFeat.Shape Is Nothing AndAlso Not pFeat.Shape.IsEmpty Then
                ' Each part of a multipoint becomes its own event, and each failed part adds an
                ' OID line. For example, a three-part multipoint with one failed part adds 2
                ' successes, 1 failure and one line "From OID: n".
                If TypeOf pFeat.Shape Is IMultipoint Then
                    pMultipt = pFeat.Shape
                    pPointCol = pMultipt
                    Dim i As Integer
                    For i = 0 To pPointCol.PointCount - 1
                        pPointPart = pPointCol.Point(i)
                        pImportedPoint = MakeNewPoint(pPointPart, pFeat, pMap)
                        pImportFeat = CreateImportPoint(pImportedPoint, pTargetEvtFC)
                        ' The operation opened here wraps only the link-field update done by
                        ' CalcLinkField. The event itself was already created by CreateImportPoint
                        ' before this line.
                        pEditor.StartOperation()
                        If Not pImportFeat Is Nothing Then
                            lCounter = lCounter + 1
                            If bSetLinkField Then CalcLinkField(pImportFeat, pFeat, strFromLinkField, strToLinkField)

                        Else
                            strImportFeats = strImportFeats & "From OID: " & pFeat.OID & vbCr
                            lErrCounter = lErrCounter + 1
                        End If
                        pEditor.StopOperation("HEM: Import Point")
                    Next
                Else
                    ' OnClick lets through only point and multipoint sources, so every
                    ' non-multipoint shape here is a single point.
                    pFeatPt = pFeat.Shape
                    pImportedPoint = MakeNewPoint(pFeatPt, pFeat, pMap)
                    pImportFeat = CreateImportPoint(pImportedPoint, pTargetEvtFC)
                    pEditor.StartOperation()
                    If Not pImportFeat Is Nothing Then
                        lCounter = lCounter + 1
                        If bSetLinkField Then CalcLinkField(pImportFeat, pFeat, strFromLinkField, strToLinkField)
                    Else
                        strImportFeats = strImportFeats & "From OID: " & pFeat.OID & vbCr
                        lErrCounter = lErrCounter + 1
                    End If

                    pEditor.StopOperation("HEM: Import Point")
                End If
            End If
            pFeat = pFCur.NextFeature
        Loop


        'clear array and previous flash graphic.
        Call ClearElements()

        SetHourglass(False)
        pNewPointEvent = Nothing
        ' The report lists the OID of every source feature for which CreateImportPoint returned
        ' Nothing.
        pImpStatus = pImpStatus & vbCr & _
                "Successfully imported: " & CStr(lCounter) & _
                vbCr & vbCr & "Failed to import: " & CStr(lErrCounter) & _
                vbCr & strImportFeats

        Dim pTextReport As New frmTextReport
        pTextReport.Application = m_pApp
        pTextReport.txtTextReport.Text = pImpStatus
        pTextReport.Text = "HEM: Import Points"
        pTextReport.ShowDialog()
        pTextReport = Nothing
    End Function

    ''' <summary>
    ''' Copies the coordinates into a new point, gives it the source feature's spatial reference and
    ''' projects it to the map's, so the flag search below works in map coordinates. Any error gives
    ''' Nothing.
    ''' </summary>
    Private Function MakeNewPoint(pInPoint As IPoint, pFeat As IFeature, pMap As IMap) As IPoint
        Try
            Dim pNewPoint As IPoint = New Point


            pNewPoint.X = pInPoint.X
            pNewPoint.Y = pInPoint.Y
            pNewPoint.SpatialReference = pFeat.Shape.SpatialReference
            pNewPoint.Project(pMap.SpatialReference)
            Flash(pNewPoint, 2, 100)

            Return pNewPoint

        Catch COMExc As COMException
            showErrorMessage(True, COMExc, "COM Error.")
            Return Nothing

        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            Return Nothing

        Finally
        End Try
    End Function

    ''' <summary>
    ''' Snaps the point to the route as an edge flag, creates the event through CreateHEMEvent, then
    ''' reads the stored feature back by its new permanent identifier. Nothing means no event was
    ''' created or it could not be found.
    ''' </summary>
    Private Function CreateImportPoint(pPoint As IPoint, pTargetEvtFC As IFeatureClass) As IFeature

        Try
            'use snapping framework to 'flag' input point to route in new event and then 'create' new event
            'use basic method for creating new point event. Use existing snapping and attribute code and 
            'instead of using NEW point use the input point.

            Dim bShowEventCreated As Boolean = False
            'assign active view, input event class, input event dataset
            Dim pMxDoc As IMxDocument = m_pApp.Document
            Dim pMap As IMap = pMxDoc.FocusMap
            Dim pActiveView As IActiveView = pMxDoc.FocusMap
            Dim pTargetEvtDS As IDataset = pTargetEvtFC

            'Calculate Source_FeatureID
            Dim strSrcFIDFullLowField As String = LCase("Source_FeatureID")
            ' When Source_FeatureID values must be calculated and the target has that field, a
            ' dialog asks for the source table. It is shown again before each point for as long as
            ' SrcFeatIdIsSet stays False.
            If CalcSrcFeatID = True And pTargetEvtFC.Fields.FindField(strSrcFIDFullLowField) > -1 Then
                If SrcFeatIdIsSet = False Then
                    Dim pSFeatIDForm As New frmGetSrcFeatIDTab
                    pSFeatIDForm.ShowDialog()
                End If
            End If

            'clear previously created flags.
            Dim pFlagNA As INetworkAnalysisExtFlags
            ' Flags from earlier points are cleared, so the network extension holds only this
            ' point's flag.
            pFlagNA = Application.FindExtensionByName("Utility Network Analyst")
            pFlagNA.ClearFlags()

            Dim pEdgeFlagDisp As IFlagDisplay
            ' Snaps to m_pRtFC within the document's search tolerance. If no route lies within
            ' reach, the function returns Nothing and the caller counts the point as failed.
            pEdgeFlagDisp = MakeFlag(m_pRtFC, pPoint, pMxDoc.SearchTolerance, Application, 0, -1)
            If pEdgeFlagDisp Is Nothing Then Return Nothing
            pFlagNA.AddEdgeFlag(pEdgeFlagDisp)

            Dim pFeatDraw As IFeatureDraw = pEdgeFlagDisp
            Dim pScreenDisplay As IScreenDisplay
            pScreenDisplay = pActiveView.ScreenDisplay

            ' Draws the flag at once, straight onto the screen display without a cache, so the
            ' user sees where each point snapped.
            pScreenDisplay.StartDrawing(pScreenDisplay.hDC, esriScreenCache.esriNoScreenCache)

            pFeatDraw.Draw(Nothing, pScreenDisplay, Nothing, False, Nothing, esriDrawStyle.esriDSNormal)
            pScreenDisplay.FinishDrawing()
            pScreenDisplay = Nothing
            pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pEdgeFlagDisp.Geometry.Envelope)

            'now create the event from the selected flag
            ' We need a clsEMFlag object in order to make use of CreateHEMEvent function
            Dim pEMFlag As clsEMFlag = pEdgeFlagDisp
            'Assign Source route. This is assigned automatically since the Flag is snapped to a specific edge.
            Dim strSrcRt As String
            strSrcRt = pEMFlag.Route
            Dim strNewPIDUnique As String
            ' An empty identifier from CreateHEMEvent means the event was not created.
            strNewPIDUnique = CreateHEMEvent(pEdgeFlagDisp.Geometry, pTargetEvtFC, "POINT", pEMFlag, Nothing)
            If strNewPIDUnique = "" Then
                MsgBox("New event was NOT created.", MsgBoxStyle.Information, "HEM Tool Error")
                Return Nothing
            End If


            Dim pQFilt As IQueryFilter
            pQFilt = New QueryFilter
            ' The new event is found again by the GUID that CreateHEMEvent returned, so the caller
            ' gets the stored feature for its link-field update.
            pQFilt.WhereClause = "Permanent_Identifier = '" & strNewPIDUnique & "'"

            If pTargetEvtFC.FeatureCount(pQFilt) <= 0 Then Return Nothing

            Dim pFeatCur As IFeatureCursor = pTargetEvtFC.Search(pQFilt, False)
            Dim pImportFeat As IFeature
            pImportFeat = pFeatCur.NextFeature
            ' The cursor is released as soon as its one row has been read, instead of waiting for
            ' garbage collection.
            If Marshal.IsComObject(pFeatCur) Then Marshal.ReleaseComObject(pFeatCur)
            Return pImportFeat

        Catch COMExc As COMException
            showErrorMessage(True, COMExc, "COM Error.")
            Return Nothing

        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            Return Nothing

        Finally
        End Try

    End Function

#End Region
End Class
