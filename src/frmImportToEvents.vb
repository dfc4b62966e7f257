Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports System.Runtime.InteropServices

''' <summary>
''' The "Import features to HEM Events." dialog, opened modeless by clsImportToEvents. The features
''' of a source layer (its selection, or all of them) are located on the flowlines or waterbodies and
''' written to a new QC featureclass in a QC workspace. The QC featureclass has the fields of the HEM
''' toolbar's target event featureclass plus the figures frmImportToEventsQC approves by: HEMMaxDist
''' (points, lines), HEMLengthPercChange (lines), HEMAreaPercChange and HEMCAC (areas), HEMImpSucc and
''' HEMImpApproved, and the chosen source link field aliased HEMLinkField. A multi-route target gets
''' a QC table named after the QC featureclass plus "_M".
''' </summary>
Public Class frmImportToEvents
    Private Const c_sMsgTitle As String = "HEM: Import to Events"

    Private m_pApp As IApplication
    Private m_pQCWS As IWorkspace
    Private m_pRtFC As IFeatureClass
    Private m_bMulti As Boolean = False
    ''' <summary>
    ''' The feature layers offered in cboSrcLayer, in the same order.
    ''' </summary>
    Private m_pSrcLayers As New Collection

    Public Property Application() As IApplication
        Get
            Return m_pApp
        End Get
        Set(ByVal pVal As IApplication)
            m_pApp = pVal
        End Set
    End Property

    ''' <summary>
    ''' Lists the feature layers of the focus map as sources; the target is the HEM toolbar's Edit
    ''' Target.
    ''' </summary>
    Private Sub frmImportToEvents_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim pMxDoc As IMxDocument = m_pApp.Document
            Dim pEnumLyr As IEnumLayer = pMxDoc.FocusMap.Layers(Nothing, True)
            Dim pLayer As ILayer
            pEnumLyr.Reset()
            pLayer = pEnumLyr.Next
            Do Until pLayer Is Nothing
                If TypeOf pLayer Is IFeatureLayer And pLayer.Valid Then
                    m_pSrcLayers.Add(pLayer)
                    cboSrcLayer.Items.Add(pLayer.Name)
                End If
                pLayer = pEnumLyr.Next
            Loop
            If Not mUCEditTarget Is Nothing Then
                lblTarget.Text = "Target Events: " & CStr(mUCEditTarget.cboEditTarget.SelectedItem)
                If Not mUCEditTarget.cboEditTarget.SelectedItem Is Nothing Then
                    txtQCName.Text = CStr(mUCEditTarget.cboEditTarget.SelectedItem) & "_QC"
                End If
            End If
        Catch ex As COMException
            Call showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

    ''' <summary>
    ''' The link field is one of the source's Integer, SmallInteger or String fields, the types
    ''' frmLinkField offers at apply time. The empty first item means no link field.
    ''' </summary>
    Private Sub cboSrcLayer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSrcLayer.SelectedIndexChanged
        Try
            Dim pFLayer As IFeatureLayer = m_pSrcLayers.Item(cboSrcLayer.SelectedIndex + 1)
            Dim pField As IField
            cboLinkField.Items.Clear()
            cboLinkField.Items.Add("")
            For i As Integer = 0 To pFLayer.FeatureClass.Fields.FieldCount - 1
                pField = pFLayer.FeatureClass.Fields.Field(i)
                If pField.Type = esriFieldType.esriFieldTypeInteger Or pField.Type = esriFieldType.esriFieldTypeSmallInteger _
                    Or pField.Type = esriFieldType.esriFieldTypeString Then
                    cboLinkField.Items.Add(pField.Name)
                End If
            Next
            cboLinkField.SelectedIndex = 0
        Catch ex As COMException
            Call showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

    Private Sub cmdQCWS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdQCWS.Click
        Try
            Dim pEnumGx As IEnumGxObject
            Dim pGxObject As IGxObject
            Dim pDialog As IGxDialog = New GxDialog
            With pDialog
                .ButtonCaption = "Select"
                .ObjectFilter = New GxFilterPersonalGeodatabases
                .RememberLocation = True
                .Title = "Select QC Workspace"
            End With
            If pDialog.DoModalOpen(0, pEnumGx) = False Then Exit Sub
            pEnumGx.Reset()
            pGxObject = pEnumGx.Next
            If TypeOf pGxObject Is IGxDatabase Then
                m_pQCWS = CType(pGxObject, IGxDatabase).Workspace
                txtQCWS.Text = m_pQCWS.PathName
            End If
        Catch ex As COMException
            Call showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checks the inputs, creates the QC featureclass and writes one QC feature per source
    ''' feature. A feature that cannot be located is kept with HEMImpSucc 0 and its source shape,
    ''' so that the QA/QC review lists it. Ends with a report of the counts.
    ''' </summary>
    Private Sub cmdImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImport.Click
        Dim pFCur As IFeatureCursor = Nothing
        Dim bQCWasOn As Boolean = ImportQCIsOn
        Try
            Dim pMxDoc As IMxDocument = m_pApp.Document
            Dim pTargetFC As IFeatureClass
            Dim pSrcLayer As IFeatureLayer
            Dim pFeatSel As IFeatureSelection
            Dim pQCFC As IFeatureClass
            Dim pMTab As ITable = Nothing
            Dim pFeat As IFeature
            Dim pDS As IDataset
            Dim sTarget As String = ""
            Dim lSucc As Long = 0
            Dim lFail As Long = 0
            Dim sFailed As String = ""

            If Not mUCEditTarget Is Nothing Then sTarget = CStr(mUCEditTarget.cboEditTarget.SelectedItem)
            pTargetFC = GetFCFromTOC("EVENT", sTarget, Nothing)
            If pTargetFC Is Nothing Then
                MsgBox("No target event featureclass found in map document. Set the HEM toolbar target.", _
                    MsgBoxStyle.Information, c_sMsgTitle)
                Exit Sub
            End If
            If cboSrcLayer.SelectedIndex < 0 Then
                MsgBox("Select the source layer.", MsgBoxStyle.Information, c_sMsgTitle)
                Exit Sub
            End If
            pSrcLayer = m_pSrcLayers.Item(cboSrcLayer.SelectedIndex + 1)
            If Not pSrcLayer.FeatureClass.ShapeType = pTargetFC.ShapeType Then
                MsgBox("Source and Target shape types need to be the same." _
                    & vbNewLine & vbNewLine & "Source Shape Type: " & pSrcLayer.FeatureClass.ShapeType.ToString() _
                    & vbNewLine & "Target Shape Type: " & pTargetFC.ShapeType.ToString(), _
                    MsgBoxStyle.Information, c_sMsgTitle)
                Exit Sub
            End If
            If m_pQCWS Is Nothing Then
                MsgBox("QC Workspace is not set.", MsgBoxStyle.Information, c_sMsgTitle)
                Exit Sub
            End If
            If txtQCName.Text.Trim = "" Or CType(m_pQCWS, IWorkspace2).NameExists(esriDatasetType.esriDTFeatureClass, txtQCName.Text.Trim) Then
                MsgBox("Enter a name for the QC featureclass that is not in the QC workspace.", MsgBoxStyle.Information, c_sMsgTitle)
                Exit Sub
            End If
            m_pRtFC = GetFCFromTOC("ROUTE", "", Nothing)
            If m_pRtFC Is Nothing Then
                MsgBox("No route featureclass (Flowline) found in map document.", MsgBoxStyle.Information, "HEM Error")
                Exit Sub
            End If
            pDS = m_pRtFC
            RouteWorkspace = pDS.Workspace

            m_bMulti = (pTargetFC.ShapeType = esriGeometryType.esriGeometryPolyline) AndAlso IsMultiEvent(pTargetFC)
            pQCFC = CreateQCFeatureClass(pTargetFC, pSrcLayer.FeatureClass, CStr(cboLinkField.SelectedItem) & "")
            If pQCFC Is Nothing Then Exit Sub
            If m_bMulti Then pMTab = CType(m_pQCWS, IFeatureWorkspace).OpenTable(txtQCName.Text.Trim & "_M")

            ' The layer's selection is imported when it has one, otherwise every feature.
            pFeatSel = pSrcLayer
            If pFeatSel.SelectionSet.Count = 0 Then
                pFCur = pSrcLayer.FeatureClass.Search(Nothing, False)
            Else
                pFeatSel.SelectionSet.Search(Nothing, False, pFCur)
            End If
            ' With ImportQCIsOn and no QC form open, MakeFlag returns no flag for an ambiguous
            ' SUPPRESS choice instead of asking, so the feature is listed for review.
            ImportQCIsOn = True
            SetHourglass(True)
            pFeat = pFCur.NextFeature
            Do Until pFeat Is Nothing
                If Not pFeat.Shape Is Nothing AndAlso Not pFeat.Shape.IsEmpty Then
                    lblStatus.Text = "Importing OID: " & CStr(pFeat.OID)
                    lblStatus.Refresh()
                    If ImportFeature(pFeat, pQCFC, pMTab, pMxDoc.SearchTolerance) Then
                        lSucc = lSucc + 1
                    Else
                        lFail = lFail + 1
                        sFailed = sFailed & "  From OID: " & CStr(pFeat.OID) & vbCr
                    End If
                End If
                pFeat = pFCur.NextFeature
            Loop
            Call ClearElements()
            SetHourglass(False)
            lblStatus.Text = "Import to QC featureclass complete."

            Dim frmTextRpt As New frmTextReport
            frmTextRpt.Application = m_pApp
            frmTextRpt.txtTextReport.Text = "Import to Events Results" & vbCr & vbCr _
                & "From Featurelayer: " & pSrcLayer.Name & vbCr _
                & "Target Featureclass: " & sTarget & vbCr _
                & "QC Workspace: " & m_pQCWS.PathName & vbCr _
                & "QC Featureclass: " & txtQCName.Text.Trim & vbCr & vbCr _
                & "Successfully imported: " & CStr(lSucc) & vbCr & vbCr _
                & "Failed to import: " & CStr(lFail) & vbCr & sFailed & vbCr _
                & "Review and apply the QC featureclass with Import to Events QA/QC."
            frmTextRpt.Text = c_sMsgTitle
            frmTextRpt.ShowDialog()
            frmTextRpt = Nothing
        Catch ex As COMException
            SetHourglass(False)
            Call showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            SetHourglass(False)
            Call showErrorMessage(True, ex, "HEM Error")
        Finally
            ImportQCIsOn = bQCWasOn
            pFCur = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' The QC featureclass: the target's fields (a new ObjectID), the QC figures of the shape type,
    ''' HEMImpSucc, HEMImpApproved and the link field. For a multi-route target the QC "_M" table
    ''' gets the fields of the target's "_M" table.
    ''' </summary>
    Private Function CreateQCFeatureClass(ByVal pTargetFC As IFeatureClass, ByVal pSrcFC As IFeatureClass, ByVal sLinkField As String) As IFeatureClass
        Try
            Dim pFields As IFields = New Fields
            Dim pFldsEd As IFieldsEdit = pFields
            Dim pFieldEdit As IFieldEdit
            Dim pClone As IClone
            Dim i As Integer
            For i = 0 To pTargetFC.Fields.FieldCount - 1
                If pTargetFC.Fields.Field(i).Type = esriFieldType.esriFieldTypeOID Then
                    pFldsEd.AddField(MakeField("ObjectID", esriFieldType.esriFieldTypeOID, False, 0))
                Else
                    pClone = pTargetFC.Fields.Field(i)
                    pFldsEd.AddField(pClone.Clone)
                End If
            Next
            Select Case pTargetFC.ShapeType
                Case esriGeometryType.esriGeometryPoint
                    pFldsEd.AddField(MakeField("HEMMaxDist", esriFieldType.esriFieldTypeDouble, True, 0))
                Case esriGeometryType.esriGeometryPolyline
                    pFldsEd.AddField(MakeField("HEMMaxDist", esriFieldType.esriFieldTypeDouble, True, 0))
                    pFldsEd.AddField(MakeField("HEMLengthPercChange", esriFieldType.esriFieldTypeDouble, True, 0))
                Case esriGeometryType.esriGeometryPolygon
                    pFldsEd.AddField(MakeField("HEMAreaPercChange", esriFieldType.esriFieldTypeDouble, True, 0))
                    pFldsEd.AddField(MakeField("HEMCAC", esriFieldType.esriFieldTypeDouble, True, 0))
            End Select
            pFldsEd.AddField(MakeField("HEMImpSucc", esriFieldType.esriFieldTypeSmallInteger, True, 0))
            pFldsEd.AddField(MakeField("HEMImpApproved", esriFieldType.esriFieldTypeSmallInteger, True, 0))
            ' The link field keeps its source name, so the copy of same-named fields fills it; a
            ' target field of that name is the one aliased.
            If Not sLinkField = "" Then
                If pFields.FindField(sLinkField) = -1 Then
                    pClone = pSrcFC.Fields.Field(pSrcFC.Fields.FindField(sLinkField))
                    pFldsEd.AddField(pClone.Clone)
                End If
                pFieldEdit = pFields.Field(pFields.FindField(sLinkField))
                pFieldEdit.AliasName = "HEMLinkField"
            End If
            Dim pQCFC As IFeatureClass = CType(m_pQCWS, IFeatureWorkspace).CreateFeatureClass(txtQCName.Text.Trim, pFields, _
                Nothing, Nothing, esriFeatureType.esriFTSimple, pTargetFC.ShapeFieldName, "")
            If m_bMulti Then
                Dim pTargetMTab As ITable = GetMTabForEvtFC(pTargetFC, False)
                If pTargetMTab Is Nothing Then
                    MsgBox("Could not find multi table (tablename_m) for target featureclass.", MsgBoxStyle.Information, c_sMsgTitle)
                    Return Nothing
                End If
                pFields = New Fields
                pFldsEd = pFields
                For i = 0 To pTargetMTab.Fields.FieldCount - 1
                    pClone = pTargetMTab.Fields.Field(i)
                    pFldsEd.AddField(pClone.Clone)
                Next
                CType(m_pQCWS, IFeatureWorkspace).CreateTable(txtQCName.Text.Trim & "_M", pFields, Nothing, Nothing, "")
            End If
            Return pQCFC
        Catch ex As COMException
            Call showErrorMessage(True, ex, "COM Error.")
            Return Nothing
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Writes the QC feature of one source feature and returns whether it was located. Points and
    ''' line ends are flagged on the nearest flowline within the search tolerance (MakeFlag); a line
    ''' whose two ends lie on one reach becomes the reach between their measures. HEMMaxDist is the
    ''' farthest distance from a source point or line end to where it was located, and
    ''' HEMLengthPercChange the change in length, as clsSyncPolyline computes it. An area is matched
    ''' to the waterbodies it overlaps by clsSyncPolygon, which gives the reach, the new shape,
    ''' HEMAreaPercChange and HEMCAC.
    ''' </summary>
    Private Function ImportFeature(ByVal pSrcFeat As IFeature, ByVal pQCFC As IFeatureClass, ByVal pMTab As ITable, ByVal dTol As Double) As Boolean
        Try
            Dim pQCFeat As IFeature = pQCFC.CreateFeature
            Dim pField As IField
            Dim pGeom As IGeometry = pSrcFeat.ShapeCopy
            Dim bSucc As Boolean = False
            Dim sRch As String = ""
            Dim dFromM As Double = 0
            Dim dToM As Double = 0
            Dim sPermID As String = GetNewGuid()
            Dim i As Integer

            ' Same-named source fields are copied first, as the import commands do; the located
            ' values below replace them.
            For i = 0 To pQCFeat.Fields.FieldCount - 1
                pField = pQCFeat.Fields.Field(i)
                If Not pField.Type = esriFieldType.esriFieldTypeGeometry And Not pField.Type = esriFieldType.esriFieldTypeOID _
                    And pField.Editable Then
                    If pSrcFeat.Fields.FindField(pField.Name) > -1 Then
                        pQCFeat.Value(i) = pSrcFeat.Value(pSrcFeat.Fields.FindField(pField.Name))
                    End If
                End If
            Next

            Select Case pQCFC.ShapeType
                Case esriGeometryType.esriGeometryPoint
                    Dim pFlag As clsEMFlag = MakeFlag(m_pRtFC, pSrcFeat.ShapeCopy, dTol, m_pApp, 0, -1)
                    If Not pFlag Is Nothing Then
                        Dim pPoint As IPoint = CType(pFlag.Geometry, IClone).Clone
                        sRch = pFlag.Route
                        dFromM = Math.Round(pPoint.M, 5)
                        pQCFeat.Value(pQCFeat.Fields.FindField("HEMMaxDist")) = CType(pSrcFeat.Shape, IProximityOperator).ReturnDistance(pPoint)
                        pQCFeat.Value(pQCFeat.Fields.FindField("Measure")) = dFromM
                        MakeAware(pPoint, False, False)
                        pGeom = pPoint
                        bSucc = True
                    End If
                Case esriGeometryType.esriGeometryPolyline
                    Dim pInLine As IPolyline = pSrcFeat.ShapeCopy
                    Dim pFromFlag As clsEMFlag = MakeFlag(m_pRtFC, pInLine.FromPoint, dTol, m_pApp, 1, -1)
                    Dim pToFlag As clsEMFlag = MakeFlag(m_pRtFC, pInLine.ToPoint, dTol, m_pApp, 2, -1)
                    If Not pFromFlag Is Nothing And Not pToFlag Is Nothing Then
                        If pFromFlag.Route = pToFlag.Route Then
                            Dim pFromPt As IPoint = pFromFlag.Geometry
                            Dim pToPt As IPoint = pToFlag.Geometry
                            sRch = pFromFlag.Route
                            dFromM = Math.Round(Math.Min(pFromPt.M, pToPt.M), 5)
                            dToM = Math.Round(Math.Max(pFromPt.M, pToPt.M), 5)
                            Dim pNewLine As IPolyline = GetRouteGeom(m_pRtFC, sRch, "ReachCode", dFromM, dToM)
                            If Not pNewLine Is Nothing Then
                                pQCFeat.Value(pQCFeat.Fields.FindField("HEMMaxDist")) = Math.Max( _
                                    CType(pInLine.FromPoint, IProximityOperator).ReturnDistance(pFromPt), _
                                    CType(pInLine.ToPoint, IProximityOperator).ReturnDistance(pToPt))
                                pQCFeat.Value(pQCFeat.Fields.FindField("HEMLengthPercChange")) = _
                                    (Math.Abs(pInLine.Length - pNewLine.Length) / Math.Max(pInLine.Length, pNewLine.Length)) * 100
                                pQCFeat.Value(pQCFeat.Fields.FindField("FMeasure")) = dFromM
                                pQCFeat.Value(pQCFeat.Fields.FindField("TMeasure")) = dToM
                                MakeAware(pNewLine, False, False)
                                pGeom = pNewLine
                                bSucc = True
                            End If
                        End If
                    End If
                Case esriGeometryType.esriGeometryPolygon
                    Dim pSyncPoly As New clsSyncPolygon
                    pSyncPoly.InPolygon = pSrcFeat.ShapeCopy
                    pSyncPoly.TargetArray = GetWaterbodies(pSrcFeat.Shape)
                    If pSyncPoly.TargetArray.Count > 0 Then
                        If pSyncPoly.SyncPolygon() Then
                            sRch = pSyncPoly.NewReach
                            pQCFeat.Value(pQCFeat.Fields.FindField("HEMAreaPercChange")) = pSyncPoly.PercentAreaChange
                            pQCFeat.Value(pQCFeat.Fields.FindField("HEMCAC")) = pSyncPoly.CAC
                            pGeom = pSyncPoly.NewPolygon
                            bSucc = True
                        End If
                    End If
            End Select

            pQCFeat.Shape = pGeom
            If pQCFeat.Fields.FindField("Permanent_Identifier") > -1 Then pQCFeat.Value(pQCFeat.Fields.FindField("Permanent_Identifier")) = sPermID
            If pQCFeat.Fields.FindField("EventDate") > -1 Then pQCFeat.Value(pQCFeat.Fields.FindField("EventDate")) = Now
            ' Every row gets its reach code, empty where none was found, as the QA/QC form reads it.
            If m_bMulti Then
                pQCFeat.Value(pQCFeat.Fields.FindField("FReachCode")) = sRch
                pQCFeat.Value(pQCFeat.Fields.FindField("TReachCode")) = sRch
            ElseIf pQCFeat.Fields.FindField("ReachCode") > -1 Then
                pQCFeat.Value(pQCFeat.Fields.FindField("ReachCode")) = sRch
            End If
            If bSucc Then
                If pQCFeat.Fields.FindField("ReachSMDate") > -1 And Not sRch.Trim = "" Then
                    pQCFeat.Value(pQCFeat.Fields.FindField("ReachSMDate")) = GetReachSMDate(RouteWorkspace, sRch)
                End If
            End If
            pQCFeat.Value(pQCFeat.Fields.FindField("HEMImpSucc")) = IIf(bSucc, 1, 0)
            pQCFeat.Value(pQCFeat.Fields.FindField("HEMImpApproved")) = 0
            pQCFeat.Store()

            ' The multi-route event's reach row, keyed by its Permanent_Identifier as
            ' ApplyMultiTabImports reads it.
            If bSucc And m_bMulti And Not pMTab Is Nothing Then
                Dim pMRow As IRow = pMTab.CreateRow
                If pMRow.Fields.FindField("ReachCode") > -1 Then pMRow.Value(pMRow.Fields.FindField("ReachCode")) = sRch
                If pMRow.Fields.FindField("ReachSMDate") > -1 Then pMRow.Value(pMRow.Fields.FindField("ReachSMDate")) = GetReachSMDate(RouteWorkspace, sRch)
                If pMRow.Fields.FindField("FMeasure") > -1 Then pMRow.Value(pMRow.Fields.FindField("FMeasure")) = dFromM
                If pMRow.Fields.FindField("TMeasure") > -1 Then pMRow.Value(pMRow.Fields.FindField("TMeasure")) = dToM
                If pMRow.Fields.FindField("Permanent_Identifier") > -1 Then pMRow.Value(pMRow.Fields.FindField("Permanent_Identifier")) = sPermID
                pMRow.Store()
            End If
            Return bSucc
        Catch ex As COMException
            Call showErrorMessage(True, ex, "COM Error.")
            Return False
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The waterbody features (layer found by GetWBLayer) that the area intersects.
    ''' </summary>
    Private Function GetWaterbodies(ByVal pGeom As IGeometry) As IArray
        Dim pArray As IArray = New ESRI.ArcGIS.esriSystem.ArrayClass
        Dim pWBLayer As IFeatureLayer = GetWBLayer()
        If pWBLayer Is Nothing Then Return pArray
        Dim pSpatialFilter As ISpatialFilter = New SpatialFilter
        With pSpatialFilter
            .Geometry = pGeom
            .GeometryField = pWBLayer.FeatureClass.ShapeFieldName
            .SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
        End With
        Dim pFCur As IFeatureCursor = pWBLayer.FeatureClass.Search(pSpatialFilter, False)
        Dim pFeat As IFeature = pFCur.NextFeature
        Do Until pFeat Is Nothing
            pArray.Add(pFeat)
            pFeat = pFCur.NextFeature
        Loop
        Return pArray
    End Function

End Class
