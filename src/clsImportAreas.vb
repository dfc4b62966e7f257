' An ArcMap command that copies polygons from the layer selected in the table of contents into the
' polygon event feature class chosen as edit target. Each feature gets its own edit operation, and
' a text report of counts and per-feature failures follows. OnCreate keeps the application and
' finds the editor, Enabled ties availability to an active edit session, and OnClick runs the
' whole import. Each source polygon takes one of three paths: reach-code lookup with attribute
' copy, shape lookup with validation, or direct creation.
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display

''' <summary>
''' The three GUID constants are the COM class, interface and events identities under which ArcMap
''' registers and finds this command. Changing ClassId makes it a different command.
''' </summary>
<ComClass(clsImportAreas.ClassId, clsImportAreas.InterfaceId, clsImportAreas.EventsId), _
 ProgId("DORDEZO.clsImportAreas")> _
Public NotInheritable Class clsImportAreas
    Inherits BaseCommand

    '
    ' Class ID Strings
    '
    Public Const ClassId As String = "2643e4dd-6d25-46d8-922b-4e1d51943124"
    Public Const InterfaceId As String = "fb526d07-ada1-4c67-9339-b1145610706c"
    Public Const EventsId As String = "95923c28-8510-4c39-b5f8-bf633512ade1"
    ''' <summary>
    ''' Both are set only in OnCreate, and only when the hook is an ArcMap application. m_pEditor
    ''' supplies the edit operations and the edit state used by Enabled.
    ''' </summary>
    Private m_pApp As IApplication
    Private m_pEditor As IEditor

    '
    ' ArcGIS Component Category Registrar generated code
    '
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)

    End Sub

    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)

    End Sub

#Region "ArcGIS Component Category Registrar generated code"
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The doubled braces in the format string are literal braces, so ClassId yields
        ' HKEY_CLASSES_ROOT\CLSID\{2643e4dd-6d25-46d8-922b-4e1d51943124}, the key MxCommands
        ' registers under.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)

    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)

    End Sub

#End Region

    ''' <summary>
    ''' Sets caption, message, tooltip and command name. The bitmap is read from an embedded
    ''' resource beside this type, and a missing resource is only traced, so the command still
    ''' loads, without an icon.
    ''' </summary>
    Public Sub New()
         MyBase.m_category = ""  'localizable text 
         MyBase.m_caption = "Import Areas"   'localizable text
         MyBase.m_message = "Import areas into target event featureclass." 'localizable text 
         MyBase.m_toolTip = "Import Areas"  'localizable text 
         MyBase.m_name = "HEM_Import_Areas"
        Try
            Dim bitmapResourceName As String = "imgHEMImportAreas.bmp"
            MyBase.m_bitmap = New System.Drawing.Bitmap(Me.GetType, bitmapResourceName)
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try

    End Sub

    ''' <summary>
    ''' Any other hook leaves m_pApp and m_pEditor as Nothing. The extension found under the given
    ''' CLSID is held as the IEditor.
    ''' </summary>
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then
            If TypeOf hook Is ESRI.ArcGIS.ArcMapUI.IMxApplication Then
                Application = hook
                m_pApp = hook
                Dim pUID As UID = New UIDClass
                pUID.Value = "{F8842F20-BB23-11D0-802B-0000F8037368}"
                m_pEditor = m_pApp.FindExtensionByCLSID(pUID)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks preconditions, gathers the source cursor and target class, asks for optional link
    ''' fields, then loops every source feature, creating target features and tallying results into
    ''' the report text.
    ''' </summary>
    Public Overrides Sub OnClick()

        Try
            Dim pCursor As IFeatureCursor
            Dim pFeature As IFeature
            Dim pOutFeat As IFeature
            Dim WaterbodyFeat As IFeature
            Dim KeepGoing As Boolean
            Dim pFLayer As IFeatureLayer
            Dim pFSelect As IFeatureSelection
            Dim pDS As IDataset
            Dim pOutDS As IDataset
            Dim pMXDoc As IMxDocument
            Dim zPoly As IPolygon
            Dim pActiveView As IActiveView
            Dim envExtent As IEnvelope
            Dim MaxCount As Long
            Dim pSym As ISymbol
            Dim outFCName As String
            Dim HasReachcodes As Boolean
            Dim TargetFC As IFeatureClass
            Dim frmReport As frmTextReport
            Dim Msg As String
            Dim ErrMsg As String
            Dim ImportCnt As Long
            Dim FailCnt As Long
            Dim NewGUID As String
            Dim strStreamID As String
            Dim frmGetSrcFeatIDTab As frmGetSrcFeatIDTab
            Dim frmGetSrcFeatID As frmSrcFeatID
            Dim pField As IField
            Dim pFields As IFields
            Dim FromLinkField As String
            Dim ToLinkField As String
            Dim pLinkField As IField
            Dim frmLinkFields As frmLinkFields
            Dim FieldIndex As Integer
            Dim fldName As String
            Dim UsingLinkField As Boolean

            ' Set again after each dialog and zoom below; the Finally block always clears it,
            ' including on the early Exit Sub returns.
            Call SetHourglass(True)

            ' Without a metadata ID table in the edit workspace the command stops here without a
            ' message of its own.
            If GetMetadataIDTable(EditWorkspace) Is Nothing Then
                Exit Sub
            End If

            HasReachcodes = True

            ErrMsg = ""
            KeepGoing = True

            ' The current extent is kept so the view can be restored after the loop zooms to each
            ' feature.
            pMXDoc = CType(m_pApp.Document, IMxDocument)
            pActiveView = pMXDoc.ActiveView
            envExtent = pActiveView.Extent

            'The input layer to import areas from
            If pMXDoc.SelectedLayer Is Nothing Then
                MsgBox("Must select polygon layer in the TOC. Areas will be imported from the selected layer.", MsgBoxStyle.Information, "HEM: Import Areas")
                Exit Sub
            End If
            If Not TypeOf pMXDoc.SelectedLayer Is IGeoFeatureLayer Then
                MsgBox("Selected layer must be a single featurelayer. Not a workspace, table, group or raster layer.", MsgBoxStyle.Information, "HEM: Import Areas")
                Exit Sub
            End If
            pFLayer = CType(pMXDoc.SelectedLayer, IFeatureLayer)
            pFSelect = CType(pFLayer, IFeatureSelection)
            If pFLayer.FeatureClass.ShapeType <> esriGeometryType.esriGeometryPolygon Then
                MsgBox("Input featureclass must be a Polygon featureclass.", MsgBoxStyle.Information, "HEM: Import Areas")
                Exit Sub
            End If
            'Edit Task must be set to Create Area Event - Partial Waterbody
            If Not (mUCEditTask.cboEditTask.SelectedItem = "Create Area Event - Partial Waterbody") Then
                MsgBox("Edit Task must be set to Create Area Events  - Partial Waterbody.", MsgBoxStyle.Information, "HEM: Import Areas")
                Exit Sub
            End If

            'Get selectedFeatures - Use slection as filter if selection set
            'Otherwise use whole input layer
            If pFSelect.SelectionSet.Count = 0 Then
                If MsgBox("No selected features for layer: " & pFLayer.Name & ". Do you want to import all polygons from this layer?", MsgBoxStyle.YesNo, "HEM: Import Areas") = MsgBoxResult.No Then Exit Sub
                pCursor = pFLayer.FeatureClass.Search(Nothing, False)
                MaxCount = pFLayer.FeatureClass.FeatureCount(Nothing)
            Else
                pFSelect.SelectionSet.Search(Nothing, False, pCursor)
                MaxCount = pFSelect.SelectionSet.Count
            End If

            'Get target event featureclass
            outFCName = CStr(mUCEditTarget.cboEditTarget.SelectedItem)
            TargetFC = GetFCFromTOC("EVENT", outFCName, Nothing)
            If TargetFC Is Nothing Then
                MsgBox("No target event featureclass found in map document.", MsgBoxStyle.Information, "HEM Error")
                If Marshal.IsComObject(pCursor) Then Marshal.ReleaseComObject(pCursor)
                Exit Sub
            End If
            If TargetFC.ShapeType <> esriGeometryType.esriGeometryPolygon Then
                MsgBox("Target event featureclass must be a Polygon featureclass.", MsgBoxStyle.Information, "HEM: Import Areas")
                If Marshal.IsComObject(pCursor) Then Marshal.ReleaseComObject(pCursor)
                Exit Sub
            End If
            pOutDS = CType(TargetFC, IDataset)

            'User specifies LinkField
            frmLinkFields = New frmLinkFields
            frmLinkFields.FromLinkFC = pFLayer.FeatureClass
            frmLinkFields.ToLinkFC = TargetFC
            frmLinkFields.ShowDialog()
            Call Threading.Thread.Sleep(1000)
            If Not frmLinkFields.LinkFieldCancelled Then
                FromLinkField = frmLinkFields.FromLinkField
                ToLinkField = frmLinkFields.ToLinkField
                UsingLinkField = True
            Else
                FromLinkField = ""
                ToLinkField = ""
                UsingLinkField = False
            End If
            If frmLinkFields.StopImport Then
                frmLinkFields = Nothing
                If Marshal.IsComObject(pCursor) Then Marshal.ReleaseComObject(pCursor)
                Exit Sub
            End If
            frmLinkFields = Nothing

            pDS = CType(TargetFC, IDataset)

            'User sets SourceFeatureID value
            Dim SourceFeatureIDField As String = LCase("Source_FeatureID")
            If CalcSrcFeatID And TargetFC.Fields.FindField(SourceFeatureIDField) > -1 Then
                If Not SrcFeatIdIsSet Then
                    frmGetSrcFeatIDTab = New frmGetSrcFeatIDTab
                    frmGetSrcFeatIDTab.ShowDialog()
                    frmGetSrcFeatIDTab.Dispose()
                End If
            End If

            'Checks if featuereclass has reachcodes for lookup
            If pFLayer.FeatureClass.Fields.FindField("ReachCode") = -1 Then HasReachcodes = False

            ImportCnt = 0
            FailCnt = 0
            ' Chr(13) breaks the lines of the report. Counts and error lines are appended after
            ' the loop.
            Msg = "Import Areas Results" & Chr(13) & Chr(13) & _
                "From Featurelayer: " & pFLayer.Name & Chr(13) & _
                "To Featureclass: " & outFCName & Chr(13) & _
                "Feature Count: " & MaxCount & Chr(13) & _
                "Validate Features: " & ValidateAreaEvents & Chr(13)

            If HasReachcodes Then
                Msg = Msg & "Import Method: Source has Reachcodes" & Chr(13) & Chr(13)
            Else
                Msg = Msg & "Import Method: Source has no Reachcodes" & Chr(13) & Chr(13)
            End If
            Call SetHourglass(True)

            'Loop features and import
            pFeature = pCursor.NextFeature
            Do Until pFeature Is Nothing

                ' Null or empty shapes are skipped without being counted either way, so ImportCnt
                ' plus FailCnt can be less than MaxCount.
                If Not pFeature.Shape Is Nothing AndAlso pFeature.Shape.IsEmpty = False Then

                    'Zoom to feature on map
                    Call ZoomToGeom(pFeature.ShapeCopy)
                    Call SetHourglass(True)
                    'Flash the polygon
                    Flash(pFeature.Shape, 2, 100)

                    ' ShapeCopy gives a separate geometry, so the following MakeAware call works
                    ' on the copy, not on the source feature's shape.
                    zPoly = CType(pFeature.ShapeCopy, IPolygon)

                    Call MakeAware(zPoly, False, False)

                    'User sets SourceFeatureID value
                    If CalcSrcFeatID And TargetFC.Fields.FindField("Source_FeatureID") > -1 Then
                        frmGetSrcFeatID = New frmSrcFeatID
                        frmGetSrcFeatID.ShowDialog()
                    End If

                    'Condition: Input layer has ReachCodes
                    If HasReachcodes Then

                        Call SetHourglass(True)

                        'Get gRCH and Waterbody feature
                        strStreamID = pFeature.Value(pFeature.Fields.FindField("ReachCode")) & ""
                        WaterbodyFeat = GetWBFeatByReach(strStreamID)
                        ' Without a matching waterbody, the feature fails and its source OID is
                        ' added to the error list.
                        If WaterbodyFeat Is Nothing Then

                            FailCnt = FailCnt + 1
                            ErrMsg = ErrMsg & "  From OID: " & CStr(pFeature.OID) & "  No Waterbody feature found for ReachCode: " & strStreamID & Chr(13)

                        Else
                            If zPoly Is Nothing Then
                                FailCnt = FailCnt + 1
                                ErrMsg = ErrMsg & "  From OID: " & CStr(pFeature.OID) & "  Bad input geometry" & Chr(13)
                            Else

                                'Create feature
                                m_pEditor.StartOperation()
                                pOutFeat = TargetFC.CreateFeature
                                pOutFeat.Shape = zPoly

                                'Copy linework attributes
                                pFields = pOutFeat.Fields
                                ' Copies each editable field except geometry, GlobalID and OID
                                ' when the source has a field of the same name. If both have
                                ' ReachCode, its value is copied; target fields missing from the
                                ' source keep their defaults.
                                For FieldIndex = 0 To pFields.FieldCount - 1
                                    pField = pFields.Field(FieldIndex)
                                    fldName = pField.Name
                                    If (pField.Type <> esriFieldType.esriFieldTypeGeometry) And _
                                       (pField.Type <> esriFieldType.esriFieldTypeGlobalID) And _
                                       (pField.Type <> esriFieldType.esriFieldTypeOID) And _
                                       pField.Editable Then
                                        If pFeature.Fields.FindField(fldName) > -1 Then 'The source feature contains the field
                                            pOutFeat.Value(pOutFeat.Fields.FindField(fldName)) = pFeature.Value(pFeature.Fields.FindField(fldName))
                                        End If
                                    End If
                                Next FieldIndex


                                'Calc Fields
                                NewGUID = UCase(GetNewGuid)
                                If pOutFeat.Fields.FindField("PERMANENT_IDENTIFIER") > -1 Then pOutFeat.Value(pOutFeat.Fields.FindField("PERMANENT_IDENTIFIER")) = NewGUID
                                If pOutFeat.Fields.FindField("EVENTDATE") > -1 Then pOutFeat.Value(pOutFeat.Fields.FindField("EVENTDATE")) = Now
                                If pOutFeat.Fields.FindField("COMID") > -1 Then pOutFeat.Value(pOutFeat.Fields.FindField("COMID")) = GetNextID(1)

                                pOutFeat.Store()
                                ' The feature is stored and the operation closed before
                                ' validation, so a feature that fails validation stays in the
                                ' target and is only counted as failed.
                                m_pEditor.StopOperation("HEM: Import Area")

                                If ValidateAreaEvents Then
                                    If Not ValidateAreaEvent(pOutFeat, WaterbodyFeat, True) Then
                                        FailCnt = FailCnt + 1
                                        ErrMsg = ErrMsg & "  From OID: " & CStr(pFeature.OID) & "  Not Validated" & Chr(13)
                                    Else
                                        ImportCnt = ImportCnt + 1
                                        ' Link values are written only for features counted as
                                        ' imported.
                                        If UsingLinkField Then
                                            Call CalcLinkField(pOutFeat, pFeature, FromLinkField, ToLinkField)
                                        End If
                                    End If
                                Else
                                    ImportCnt = ImportCnt + 1
                                    If UsingLinkField Then
                                        Call CalcLinkField(pOutFeat, pFeature, FromLinkField, ToLinkField)
                                    End If
                                End If
                            End If
                        End If

                    Else 'not HasReachcodes

                        ' Without source reach codes, a waterbody is found from the geometry, and
                        ' only when validation is on.
                        If ValidateAreaEvents Then
                            'Get gRCH and Waterbody feature
                            WaterbodyFeat = GetWBFeatByShape(pFeature.ShapeCopy)
                            If WaterbodyFeat Is Nothing Then
                                FailCnt = FailCnt + 1
                                ErrMsg = ErrMsg & "  From OID: " & CStr(pFeature.OID) & "  No underlying Waterbody found" & Chr(13)
                            Else

                                strStreamID = WaterbodyFeat.Value(WaterbodyFeat.Fields.FindField("ReachCode")) & ""
                                ' A blank waterbody reach code fails the feature unless blanks are
                                ' allowed, in which case a single space is written as the reach
                                ' code.
                                If Trim(strStreamID) = "" Then
                                    If AllowNullBlankReach = False Then
                                        FailCnt = FailCnt + 1
                                        ErrMsg = ErrMsg & "  From OID: " & CStr(pFeature.OID) & "  Null reachcode" & Chr(13)
                                        KeepGoing = False
                                    Else
                                        strStreamID = " "
                                        KeepGoing = True
                                    End If
                                Else
                                    KeepGoing = True
                                End If

                                If KeepGoing Then
                                    'Create feature
                                    m_pEditor.StartOperation()
                                    pOutFeat = TargetFC.CreateFeature
                                    pOutFeat.Shape = zPoly
                                    ' The reach code is written first, and CalcAttributes then
                                    ' receives the same value.
                                    If pOutFeat.Fields.FindField("ReachCode") > -1 Then pOutFeat.Value(pOutFeat.Fields.FindField("ReachCode")) = strStreamID
                                    Call CalcAttributes(pOutFeat, strStreamID, "")
                                    pOutFeat.Store()
                                    m_pEditor.StopOperation("HEM: Import Area")
                                    ' In this path validation always runs, since it is reached
                                    ' only when ValidateAreaEvents is on.
                                    If Not ValidateAreaEvent(pOutFeat, WaterbodyFeat, True) Then
                                        FailCnt = FailCnt + 1
                                        ErrMsg = ErrMsg & "  From OID: " & CStr(pFeature.OID) & "  Not valid" & Chr(13)
                                    Else
                                        ImportCnt = ImportCnt + 1
                                        If UsingLinkField Then
                                            Call CalcLinkField(pOutFeat, pFeature, FromLinkField, ToLinkField)
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            'Create feature
                            m_pEditor.StartOperation()
                            pOutFeat = TargetFC.CreateFeature
                            pOutFeat.Shape = pFeature.ShapeCopy
                            Call CalcAttributes(pOutFeat, "", "")
                            pOutFeat.Store()
                            m_pEditor.StopOperation("HEM: Import Area")
                            ImportCnt = ImportCnt + 1
                            If UsingLinkField Then
                                Call CalcLinkField(pOutFeat, pFeature, FromLinkField, ToLinkField)
                            End If
                        End If
                    End If
                End If

                pFeature = pCursor.NextFeature
            Loop

            ' Restores the saved extent and clears drawn graphics before the report is shown.
            Call ZoomToGeom(envExtent)
            Call ClearElements()

            Call SetHourglass(False)

            'User results message
            Msg = Msg & "Successfully imported: " & ImportCnt & Chr(13) & Chr(13) & _
                        "Failed to import: " & FailCnt & Chr(13) & ErrMsg

            frmReport = New frmTextReport
            frmReport.Application = m_pApp
            frmReport.txtTextReport.Text = Msg
            frmReport.Text = "HEM: Import Areas"
            frmReport.ShowDialog()
            frmReport = Nothing

            'System cleanup
            pOutFeat = Nothing
            pOutDS = Nothing
            pCursor = Nothing
            pDS = Nothing
            pCursor = Nothing
            TargetFC = Nothing
            pMXDoc = Nothing
            pFLayer = Nothing
            pFSelect = Nothing
            pSym = Nothing
            pFeature = Nothing
            GC.Collect()

        Catch ex As Runtime.InteropServices.COMException
            If IsInEditOp(m_pEditor.EditWorkspace) Then m_pEditor.AbortOperation()
            Call ShowErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            If IsInEditOp(m_pEditor.EditWorkspace) Then m_pEditor.AbortOperation()
            Call ShowErrorMessage(True, ex, "HEM Error")
        Finally
            Call SetHourglass(False)
        End Try

    End Sub

    ''' <summary>
    ''' True only while an edit session is active. A COMException falls through to the default
    ''' False, and other errors, such as a missing editor, return False.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Try

                If m_pEditor.EditState = esriEditState.esriStateNotEditing Then
                    Return False
                Else
                    Return True
                End If

            Catch ex As Runtime.InteropServices.COMException

            Catch ex As Exception
                Return False
            Finally

            End Try
        End Get
    End Property

End Class
