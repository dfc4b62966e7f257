' Copies line features from the layer selected in the ArcMap table of contents into the event
' feature class chosen in the edit-target combo box, as one editor command. OnCreate keeps the
' application and looks up the editor extension, and Enabled uses that editor so the command is
' active only during an edit session. OnClick checks the source layer, the edit task, the target
' and the route feature classes. It then either rebuilds each line from the route system by
' ReachCode and measures, one edit operation per feature, or places from and to map points through
' PointEvents and reads the features found afterward in NewHemFeatArray or NewHEMFeat. Link fields
' chosen in a dialog are copied to each new feature, and a text report gives the imported and
' failed counts.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Editor
Imports System.Math

<ComClass(clsImportLines.ClassId, clsImportLines.InterfaceId, clsImportLines.EventsId), _
 ProgId("DORDEZO.clsImportLines")> _
Public NotInheritable Class clsImportLines
	Inherits BaseCommand
	''' <summary>
	''' Set in OnCreate. OnClick reads the map document from it and passes it to PointEvents and to
	''' the report form.
	''' </summary>
	Private m_pApp As IApplication
	''' <summary>
	''' Stays Nothing if the hook is not an ArcMap application; Enabled then throws, catches the
	''' error and reports False.
	''' </summary>
	Private m_pEditor As IEditor
	''' <summary>
	''' Looked up again on every click. GetRouteGeom builds each new line from this route feature
	''' class.
	''' </summary>
	Private m_pRtFC As IFeatureClass

	''' <summary>
	''' These GUIDs feed the ComClass attribute and the registry key, so changing them changes the
	''' registered COM identity.
	''' </summary>
	Public Const ClassId As String = "2502f546-e328-4f50-bd0f-b13dd4b2701e"
	Public Const InterfaceId As String = "028d29a8-38b9-4c5c-8f8b-ed9d75f8169a"
	Public Const EventsId As String = "72d8a57e-cad6-4322-aae7-b24d0b25e01c"

#Region "Component Category Registration"
	''' <summary>
	''' Runs during COM registration and adds the class to the MxCommands category so ArcMap can
	''' list the command.
	''' </summary>
	<ComVisible(False), ComRegisterFunctionAttribute()> _
	Public Shared Sub RegisterFunction(ByVal registerType As Type)
		ArcGISCategoryRegistration(registerType)
	End Sub

	<ComVisible(False), ComUnregisterFunctionAttribute()> _
	Public Shared Sub UnregisterFunction(ByVal registerType As Type)
		ArcGISCategoryUnregistration(registerType)
	End Sub

	Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
		' The doubled braces produce literal braces, giving a key such as
		' HKEY_CLASSES_ROOT\CLSID\{guid}.
		Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
		MxCommands.Register(regKey)
	End Sub
	Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
		Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
		MxCommands.Unregister(regKey)
	End Sub

#End Region

	Public Sub New()
		MyBase.New()

		MyBase.m_category = ""	'localizable text 
		MyBase.m_caption = "Import Lines"	'localizable text 
		MyBase.m_message = "Import lines into target event featureclass."	'localizable text 
		MyBase.m_toolTip = "Import Lines"	 'localizable text 
		MyBase.m_name = "HEM_Import_Lines"	  'unique id, non-localizable (e.g. "MyCategory_MyCommand")

		' The bitmap is an embedded resource. A load failure is only traced, so the command is
		' still created, just without an icon.
		Try
			Dim bitmapResourceName As String = "imgHEMImportLines.bmp"
			MyBase.m_bitmap = New Bitmap(Me.GetType(), bitmapResourceName)
		Catch ex As Exception
			System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
		End Try
	End Sub
	Public Overrides Sub OnCreate(ByVal hook As Object)
		' A null hook leaves m_pApp and m_pEditor unset.
		If hook Is Nothing Then Exit Sub
		If TypeOf hook Is IMxApplication Then
			Application = hook
			m_pApp = hook
			Dim pUID As ESRI.ArcGIS.esriSystem.IUID
			pUID = New ESRI.ArcGIS.esriSystem.UIDClass
			' The editor found by this CLSID is kept in m_pEditor, which Enabled and OnClick both
			' rely on.
			pUID.Value = "{F8842F20-BB23-11D0-802B-0000F8037368}"
			m_pEditor = m_pApp.FindExtensionByCLSID(pUID)
		End If

	End Sub
	Public Overrides ReadOnly Property Enabled() As Boolean
		Get
			Try
				' If m_pEditor is Nothing the exception is swallowed and the getter ends with no
				' Return, so Enabled yields the Boolean default False.
				If m_pEditor.EditState = esriEditState.esriStateNotEditing Then
					Return False
				Else
					Return True
				End If
			Catch ex As COMException
			Catch ex As Exception
				'Not in an ArcGIS application or Editor not loaded
			Finally

			End Try
		End Get
	End Property
	Public Overrides Sub OnClick()
		Dim pFtCur As IFeatureCursor = Nothing
		Try
			' A Nothing metadata ID table for the edit workspace stops the import before any other
			' check or prompt.
			If GetMetadataIDTable(EditWorkspace) Is Nothing Then Exit Sub

			Dim pUID As New UID
			Dim pFt As IFeature
			Dim pEventFC As IFeatureClass
			Dim pSrcDs As IDataset
			Dim pEventDs As IDataset
			Dim pSrcLayer As IFeatureLayer
			Dim pSrcFSel As IFeatureSelection
			Dim mxdoc As IMxDocument
			Dim pFromPt As IPoint
			Dim pToPt As IPoint
			Dim pNewFeat As IFeature
			Dim pNewRoute As IPolyline
			Dim bMulti As Boolean
			Dim pMTable As ITable
			Dim pEventRow As IRow
			Dim pFromMeas As Double
			Dim pToMeas As Double
			Dim msg As String
			Dim sReachCode As String
			Dim pTextDialog As frmTextReport
			Dim lineMsg As String
			Dim lRecCount As Long
			Dim lineCount As Long
			Dim nullLine As Long
			Dim sRID As String
			Dim sAttr As String
			Dim FromLinkField As String
			Dim ToLinkField As String
			Dim bUseLinkFields As Boolean
			Dim frmFromToFields As frmLinkFields
			Dim pSrcIDtabFrm As frmGetSrcFeatIDTab
			Dim srcFeatIDForm As frmSrcFeatID
			Dim sCalcAttr As String
			Dim bNoMeasures As Boolean
			Dim pEvents As PointEvents
			Dim i As Long

			' bNoMeasures starts True and is cleared below if the source lacks ReachCode, FMeasure
			' or TMeasure or is a multi event. True selects the route-measure path and False
			' selects the trace path.
			bNoMeasures = True
			bMulti = False
			lineMsg = ""

			mxdoc = m_pApp.Document

			If mxdoc.SelectedLayer Is Nothing Then
				MsgBox("Must select line layer in the TOC. Lines will be imported from the selected layer.", MsgBoxStyle.Information, "HEM: Import Lines")
				Exit Sub
			End If
			If Not TypeOf mxdoc.SelectedLayer Is IGeoFeatureLayer Then
				MsgBox("Selected layer must be a single featurelayer. Not a workspace, table, group or raster layer.", MsgBoxStyle.Information, "HEM: Import Lines")
				Exit Sub
			End If

			pSrcLayer = mxdoc.SelectedLayer
			pSrcFSel = pSrcLayer

			If pSrcLayer.FeatureClass.ShapeType <> esriGeometryType.esriGeometryPolyline Then
				MsgBox("Input featureclass must be a Line featureclass.", MsgBoxStyle.Information, "HEM: Import Lines")
				Exit Sub
			End If

			' The edit-task combo box must read exactly this text, because the trace path creates
			' events through the line-event machinery.
			If Not mUCEditTask.cboEditTask.SelectedItem = "Create Line Event" Then
				MsgBox("Edit Task must be set to Create Line Event.", MsgBoxStyle.Information, "HEM: Import Lines")
				Exit Sub
			End If

			' With no selection the user may import every feature. The report count then comes
			' from FeatureCount rather than from the selection.
			If pSrcFSel.SelectionSet.Count = 0 Then
				If MsgBox("No selected features for layer: " & pSrcLayer.Name & ". Do you want to import all lines from this layer?", MsgBoxStyle.YesNo, "HEM: Import Lines") = MsgBoxResult.No Then Exit Sub
				pFtCur = pSrcLayer.FeatureClass.Search(Nothing, False)
				lRecCount = pSrcLayer.FeatureClass.FeatureCount(Nothing)
			Else
				' SelectionSet.Search returns its cursor through the ByRef argument pFtCur.
				pSrcFSel.SelectionSet.Search(Nothing, False, pFtCur)
				lRecCount = pSrcFSel.SelectionSet.Count
			End If

			' The edit-target item names both the target event feature class and the "To
			' Featureclass" line in the report.
			sRID = CStr(mUCEditTarget.cboEditTarget.SelectedItem)
			pEventFC = GetFCFromTOC("EVENT", sRID, Nothing)

			If pEventFC Is Nothing Then
				MsgBox("No target event featureclass found in map document.", MsgBoxStyle.Information, "HEM Error")
				Exit Sub
			End If
			If pEventFC.ShapeType <> esriGeometryType.esriGeometryPolyline Then
				MsgBox("Target event featureclass must be a Line featureclass.", MsgBoxStyle.Information, "HEM: Import Lines")
				Exit Sub
			End If

			' pEventDs holds the target event featureclass. Its BrowseName is passed to CreateEvent
			' below.
			pEventDs = pEventFC
			m_pRtFC = GetFCFromTOC("ROUTE", "", Nothing)
			If m_pRtFC Is Nothing Then
				MsgBox("No route featureclass (Flowline) found in map document.", MsgBoxStyle.Information, "HEM Error")
				Exit Sub
			End If

			pSrcDs = m_pRtFC
			' RouteWorkspace is set to the route feature class's workspace before any route
			' geometry is requested.
			RouteWorkspace = pSrcDs.Workspace

			If pSrcLayer.FeatureClass.Fields.FindField("ReachCode") = -1 Then bNoMeasures = False
			If pSrcLayer.FeatureClass.Fields.FindField("FMeasure") = -1 Then bNoMeasures = False
			If pSrcLayer.FeatureClass.Fields.FindField("TMeasure") = -1 Then bNoMeasures = False

			If IsMultiEvent(pSrcLayer.FeatureClass) Then bNoMeasures = False 'only import multi events using traces

			' A multi-event target also needs its MTable. Each imported line then gets a matching
			' row there in addition to the feature.
			If IsMultiEvent(pEventFC) Then
				bMulti = True
				pMTable = GetMTabForEvtFC(pEventFC, True)
				If pMTable Is Nothing Then
					MsgBox("Could not find MTable for target featureclass: " & sRID, MsgBoxStyle.Information, "HEM: Import Lines")
					Exit Sub
				End If
			End If

			frmFromToFields = New frmLinkFields
			frmFromToFields.FromLinkFC = pSrcLayer.FeatureClass
			frmFromToFields.ToLinkFC = pEventFC
			' A cancelled link-field dialog only turns off link copying. StopImport ends the whole
			' command.
			frmFromToFields.ShowDialog()
			System.Threading.Thread.Sleep(1000)

			If Not frmFromToFields.LinkFieldCancelled Then
				FromLinkField = frmFromToFields.FromLinkField
				ToLinkField = frmFromToFields.ToLinkField
				bUseLinkFields = True
			Else
				FromLinkField = ""
				ToLinkField = ""
				bUseLinkFields = False
			End If

			If frmFromToFields.StopImport Then
				frmFromToFields = Nothing
				Exit Sub
			Else
				frmFromToFields = Nothing
			End If

			pSrcDs = pEventFC

			sAttr = LCase("Source_FeatureID")

			' The source-feature-ID table is requested at most once per session: only when
			' CalcSrcFeatID is on, the target has the field and SrcFeatIdIsSet is False.
			If CalcSrcFeatID And pEventFC.Fields.FindField(sAttr) > -1 Then
				If SrcFeatIdIsSet = False Then
					pSrcIDtabFrm = New frmGetSrcFeatIDTab
					pSrcIDtabFrm.ShowDialog()
					pSrcIDtabFrm.Dispose()
				End If
			End If

			lineCount = 0
			nullLine = 0
			msg = "Import Lines Results" & vbCr & vbCr & _
							"From Featurelayer: " & pSrcLayer.Name & vbCr & _
							"To Featureclass: " & sRID & vbCr & _
							"Feature Count: " & lRecCount & vbCr & vbCr

			If bNoMeasures Then
				msg = msg & "Import Method: Geometry from Route system via Reachcode and Measures" & vbCr & vbCr
			Else
				msg = msg & "Import Method: Geometry from trace results." & vbCr & vbCr
			End If

			SetHourglass(True)
			pFt = pFtCur.NextFeature
			Do Until pFt Is Nothing

				' Null or empty source shapes are skipped without being counted. For example, 10
				' features with 1 empty, 7 imported and 2 failed show Feature Count 10 but only 9
				' in the totals.
				If Not pFt.Shape Is Nothing AndAlso pFt.Shape.IsEmpty = False Then

					ZoomToGeom(pFt.ShapeCopy)
					SetHourglass(True)
					Flash(pFt.Shape, 2, 100)

					If bNoMeasures Then
						' Each feature gets its own edit operation, so a later failure aborts only
						' the current feature.
						m_pEditor.StartOperation()
						sReachCode = pFt.Value(pFt.Fields.FindField("ReachCode")) & ""
						pFromMeas = CDbl(pFt.Value(pFt.Fields.FindField("FMeasure")))
						pToMeas = CDbl(pFt.Value(pFt.Fields.FindField("TMeasure")))

						'round measures to 5 decimal places
						pFromMeas = Round(pFromMeas, 5)
						pToMeas = Round(pToMeas, 5)

						pNewRoute = GetRouteGeom(m_pRtFC, sReachCode, "ReachCode", pFromMeas, pToMeas)
						MakeAware(pNewRoute, False, False)

						' A line that cannot be built from the route counts as failed, and its OID
						' goes into the report. The empty operation is still closed at
						' StopOperation.
						If pNewRoute Is Nothing Then
							nullLine = nullLine + 1
							lineMsg = lineMsg & "  From OID: " & pFt.OID & vbCr
						Else
							pNewFeat = pEventFC.CreateFeature
							pNewFeat.Shape = pNewRoute

							' A multi-event target stores both ends on the same reach, so
							' FReachCode and TReachCode both receive the one source ReachCode.
							If bMulti = False Then
								pNewFeat.Value(pNewFeat.Fields.FindField("ReachCode")) = sReachCode
								pNewFeat.Value(pNewFeat.Fields.FindField("FMeasure")) = pFromMeas
								pNewFeat.Value(pNewFeat.Fields.FindField("TMeasure")) = pToMeas
							Else
								pNewFeat.Value(pNewFeat.Fields.FindField("FReachCode")) = sReachCode
								pNewFeat.Value(pNewFeat.Fields.FindField("TReachCode")) = sReachCode
								pNewFeat.Value(pNewFeat.Fields.FindField("FMeasure")) = pFromMeas
								pNewFeat.Value(pNewFeat.Fields.FindField("TMeasure")) = pToMeas
							End If

							If CalcSrcFeatID And pEventFC.Fields.FindField("Source_FeatureID") > -1 Then
								srcFeatIDForm = New frmSrcFeatID
								srcFeatIDForm.ShowDialog()
							End If

							' The string returned here is passed on to the MTable row, so both
							' records get the same calculated attributes.
							sCalcAttr = CalcAttributes(pNewFeat, sReachCode, "")

							' Each optional attribute is copied only when both the source and the
							' new feature have that field. Missing fields are skipped silently.
							If (pNewFeat.Fields.FindField("FEATURECOMID") > -1 And pFt.Fields.FindField("FEATURECOMID") > -1) Then
								pNewFeat.Value(pNewFeat.Fields.FindField("FEATURECOMID")) = pFt.Value(pFt.Fields.FindField("FEATURECOMID"))
							End If

							If (pNewFeat.Fields.FindField("FEATURE_PERMANENT_IDENTIFIER") > -1 And pFt.Fields.FindField("FEATURE_PERMANENT_IDENTIFIER") > -1) Then
								pNewFeat.Value(pNewFeat.Fields.FindField("FEATURE_PERMANENT_IDENTIFIER")) = pFt.Value(pFt.Fields.FindField("FEATURE_PERMANENT_IDENTIFIER"))
							End If

							If (pNewFeat.Fields.FindField("FEATURECLASSREF") > -1 And pFt.Fields.FindField("FEATURECLASSREF") > -1) Then
								pNewFeat.Value(pNewFeat.Fields.FindField("FEATURECLASSREF")) = pFt.Value(pFt.Fields.FindField("FEATURECLASSREF"))
							End If

							If (pNewFeat.Fields.FindField("SOURCE_ORIGINATOR") > -1 And pFt.Fields.FindField("SOURCE_ORIGINATOR") > -1) Then
								pNewFeat.Value(pNewFeat.Fields.FindField("SOURCE_ORIGINATOR")) = pFt.Value(pFt.Fields.FindField("SOURCE_ORIGINATOR"))
							End If

							If (pNewFeat.Fields.FindField("SOURCE_DATADESC") > -1 And pFt.Fields.FindField("SOURCE_DATADESC") > -1) Then
								pNewFeat.Value(pNewFeat.Fields.FindField("SOURCE_DATADESC")) = pFt.Value(pFt.Fields.FindField("SOURCE_DATADESC"))
							End If

							If (pNewFeat.Fields.FindField("FEATUREDETAILURL") > -1 And pFt.Fields.FindField("FEATUREDETAILURL") > -1) Then
								pNewFeat.Value(pNewFeat.Fields.FindField("FEATUREDETAILURL")) = pFt.Value(pFt.Fields.FindField("FEATUREDETAILURL"))
							End If

							If (pNewFeat.Fields.FindField("EVENTTYPE") > -1 And pFt.Fields.FindField("EVENTTYPE") > -1) Then
								pNewFeat.Value(pNewFeat.Fields.FindField("EVENTTYPE")) = pFt.Value(pFt.Fields.FindField("EVENTTYPE"))
							End If

							If (pNewFeat.Fields.FindField("OFFSET") > -1 And pFt.Fields.FindField("OFFSET") > -1) Then
								pNewFeat.Value(pNewFeat.Fields.FindField("OFFSET")) = pFt.Value(pFt.Fields.FindField("OFFSET"))
							End If

							' The source feature ID is copied from the source only when it is not
							' being calculated.
							If CalcSrcFeatID = False Then
								If pNewFeat.Fields.FindField("SOURCE_FEATUREID") > -1 And pFt.Fields.FindField("SOURCE_FEATUREID") > -1 Then
									pNewFeat.Value(pNewFeat.Fields.FindField("SOURCE_FEATUREID")) = pFt.Value(pFt.Fields.FindField("SOURCE_FEATUREID"))
								End If
							End If

							' The counter rises before Store. A Store failure jumps to the Catch,
							' which aborts the operation, and no report is shown.
							lineCount = lineCount + 1
							pNewFeat.Store()

							If bUseLinkFields Then
								' Link fields are written after Store, once the new feature exists
								' in the target.
								CalcLinkField(pNewFeat, pFt, FromLinkField, ToLinkField)
							End If

							' The MTable row repeats the reach and measures of the event feature
							' and receives the attributes calculated above.
							If bMulti And pMTable Is Nothing = False Then
								pEventRow = pMTable.CreateRow
								If pEventRow.Fields.FindField("ReachCode") > -1 Then pEventRow.Value(pEventRow.Fields.FindField("ReachCode")) = sReachCode
								If pEventRow.Fields.FindField("FMeasure") > -1 Then pEventRow.Value(pEventRow.Fields.FindField("FMeasure")) = pFromMeas
								If pEventRow.Fields.FindField("TMeasure") > -1 Then pEventRow.Value(pEventRow.Fields.FindField("TMeasure")) = pToMeas
								CalcAttributes(pEventRow, sReachCode, sCalcAttr)
								pEventRow.Store()
							End If
						End If
						' Closes the per-feature operation under this name for undo.
						m_pEditor.StopOperation("HEM: Import Line")
					Else
						'create map points for trace events
						pEvents = New PointEvents
						pNewRoute = pFt.ShapeCopy
						SetHourglass(True)
						If pNewRoute.IsEmpty = False Then
							'flash line points
							Flash(pNewRoute.FromPoint, 3, 175)
							pFromPt = New PointClass
							pToPt = New PointClass
							pFromPt.X = pNewRoute.FromPoint.X
							pFromPt.Y = pNewRoute.FromPoint.Y
							pToPt.X = pNewRoute.ToPoint.X
							pToPt.Y = pNewRoute.ToPoint.Y
							' The coordinates are tagged with the source spatial reference and
							' projected to the map's, so CreateEvent receives map coordinates. The
							' 1 and 2 passed to CreateEvent mark the first and second point.
							pFromPt.SpatialReference = pFt.Shape.SpatialReference
							pFromPt.Project(mxdoc.FocusMap.SpatialReference)
							pToPt.SpatialReference = pFt.Shape.SpatialReference
							pToPt.Project(mxdoc.FocusMap.SpatialReference)
							pEvents.CreateEvent(pFromPt.X, pFromPt.Y, pEventDs.BrowseName, m_pApp, 1, -1)
							Flash(pNewRoute.ToPoint, 3, 175)
							pEvents.CreateEvent(pToPt.X, pToPt.Y, pEventDs.BrowseName, m_pApp, 2, -1)
							' DoEvents lets pending window messages run before the code reads the
							' features the two point events produced.
							System.Windows.Forms.Application.DoEvents()
							If bMulti = False Then
								' For a single-event target, any number of features left in
								' NewHemFeatArray counts as one imported line, and each of them
								' gets the link fields. The array is emptied so the next source
								' feature starts clean.
								If NewHemFeatArray.Count > 0 Then
									lineCount = lineCount + 1
									For i = 0 To NewHemFeatArray.Count - 1
										pNewFeat = NewHemFeatArray.Element(i)
										If bUseLinkFields Then CalcLinkField(pNewFeat, pFt, FromLinkField, ToLinkField)
									Next
								Else 'no geometry created
									nullLine = nullLine + 1
									lineMsg = lineMsg & "  From OID: " & pFt.OID & vbCr
								End If
								NewHemFeatArray.RemoveAll()
							Else
								' For a multi-event target the result is the single feature in
								' NewHEMFeat. Nothing there means the trace produced no geometry.
								pNewFeat = NewHEMFeat
								If pNewFeat Is Nothing = False Then
									lineCount = lineCount + 1
									If bUseLinkFields Then CalcLinkField(pNewFeat, pFt, FromLinkField, ToLinkField)
								Else 'no geometry created
									nullLine = nullLine + 1
									lineMsg = lineMsg & "  From OID: " & pFt.OID & vbCr
								End If
							End If
						End If
						' Reset so the next source feature cannot pick up this feature's result.
						NewHEMFeat = Nothing
						pEvents = Nothing
					End If
				End If
				pFt = pFtCur.NextFeature
			Loop

			ClearElements()
			SetHourglass(False)
			' The totals cover only features that reached a branch, and the failed OIDs follow the
			' counts in the report.
			msg = msg & vbCr & "Successfully imported: " & lineCount & vbCr & vbCr & _
						"Failed to import: " & nullLine & vbCr & lineMsg

			pTextDialog = New frmTextReport
			pTextDialog.Application = m_pApp
			pTextDialog.txtTextReport.Text = msg
			pTextDialog.Text = "HEM: Import Lines"
			pTextDialog.ShowDialog()
			pTextDialog = Nothing

			' Drops the COM references and forces a collection so the ArcObjects can be released
			' before the command returns.
			pNewFeat = Nothing
			pSrcDs = Nothing
			pEventDs = Nothing
			pUID = Nothing
			pFtCur = Nothing
			pMTable = Nothing
			pEventFC = Nothing
			mxdoc = Nothing
			pSrcLayer = Nothing
			pSrcFSel = Nothing
			pFt = Nothing
			pEventRow = Nothing
			pNewRoute = Nothing
			GC.Collect()

		Catch ex As COMException
			' Aborts any open edit operation after a failure. Lines already stored in earlier
			' operations remain in the target.
			If IsInEditOp(m_pEditor.EditWorkspace) Then m_pEditor.AbortOperation()
			showErrorMessage(True, ex, "COM Error.")
		Catch ex As Exception
			' Non-COM errors get the same abort of the open operation but a different message
			' title.
			If IsInEditOp(m_pEditor.EditWorkspace) Then m_pEditor.AbortOperation()
			showErrorMessage(True, ex, "HEM Error")
		Finally
			' Runs on every exit from the Try, including the early Exit Sub statements, and
			' releases the cursor whenever one was opened.
			If Not pFtCur Is Nothing AndAlso Marshal.IsComObject(pFtCur) Then Marshal.ReleaseComObject(pFtCur)
		End Try

	End Sub

End Class
