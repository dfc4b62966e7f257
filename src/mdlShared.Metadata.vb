' Gives edited features persistent metadata IDs and builds a readable metadata report for selected
' features. On the write path, AssignMetadata or other callers use CalcIDValues, which stamps a
' COMID taken from the HEMMetadataIDs counter row through GetNextID and then, during a metadata
' session, links that COMID to every DUUID/Meta_ProcessID pair in the current session lists
' through CalcFeatureToMeta and FeatureToMetaExists. On the read path, DisplayMetadata walks the
' map selection, and AddMetadataInfo, QueryMetadataTab, GetSrcCiteFromMetaProcID and
' GetMetadataFromRow follow each feature's Permanent_Identifier into the link, metadata and source
' citation tables. The module-level table references MetaIDTab, Feat2MetaTab, MetadataTab and
' SrcCiteTab are shared by both paths, and the report path reloads them when the selected feature
' lives in another workspace.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcCatalog
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.NetworkAnalysis
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Location
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Editor
Imports System
Imports System.Reflection
Imports ESRI.ArcGIS.GeoDatabaseUI
Imports System.Windows.Forms

Partial Module mdlShared

#Region "Shared Variables"

#Region "Constants"
#End Region

#End Region

	''' <summary>
	''' Returns the feature's COMID, or 0 when none could be set. It only assigns the value to pRow
	''' and never stores it, so the caller must call Store. For example, a null COMID with a counter
	''' at 500 stamps and returns 500. An existing 42 is kept unless bForceID is set.
	''' </summary>
	Public Function CalcIDValues(ByVal pRow As IRow, ByVal sPermID As String, Optional ByVal bForceID As Boolean = False) As Long
		' Called from HEMEvents:  PhysicalSiteCode_OnChanged of comboclass in HitEvenControls (Hit Codes Window), HEM: Generate Site Code
		' Called from mdlSyncReplicas:  CheckOutProject
		' Called from mdlRouting:  EnsureURowUEvents
		' Called from mdlTraceTasks:  DistanceBetweenEvents, UpstreamUrowNHDPt
		' Called from clsHitEvents:  Store
		Try
			' While either QC mode is on, the function exits before anything is assigned, so it
			' returns the default 0 and creates no link rows.
			If SyncQCIsOn Then Exit Function
			If ImportQCIsOn Then Exit Function
			Dim lComID As Long = 0

			'----------------------------------------------------
			'New ComID must be generated for new features.  Otherwise, keep existing ComID
			'If COMID Is Null, then generate new ID, otherwise keep existing -- if forceID then assign new
			'----------------------------------------------------

			'Check certain fields to determine whether to get a new ComID
			If pRow.Fields.FindField("COMID") > -1 AndAlso Not IsDBNull(pRow.Value(pRow.Fields.FindField("COMID"))) Then _
					lComID = CLng(pRow.Value(pRow.Fields.FindField("COMID")))
			' Both a null COMID and a stored 0 count as new. A row with no COMID field also
			' reaches this point with 0, but it is left unstamped.
			If lComID = 0 Or bForceID Then
				'This is a new feature -- grab a new ComID and stamp the feature with it
				If pRow.Fields.FindField("COMID") > -1 Then
					lComID = GetNextID(1)
					pRow.Value(pRow.Fields.FindField("COMID")) = lComID
				End If
			End If

			' This covers tables without a COMID field and a counter that yielded 0. No
			' Feature2Metadata link is made for these rows.
			If lComID = 0 Then
				'Import of features with non-contiguous ComIDs will have an existing comID value
				CalcIDValues = 0
				Exit Function
			End If

			'Update Feature2Metadata Table, only done during analysis sessions
			If MetadataSessionON Then CalcFeatureToMeta(lComID, sPermID)

			' This returns the existing or new COMID. The link rows above were already written to
			' Feat2MetaTab, even though pRow itself is not yet stored.
			CalcIDValues = lComID
			'------------------------------------------------

		Catch ex As System.Runtime.InteropServices.COMException
			showErrorMessage(True, ex, "COM Error.")
			Return 0

		Catch ex As Exception
			showErrorMessage(True, ex, "HEM Error")
			Return 0

		Finally

		End Try

	End Function

	''' <summary>
	''' Returns the counter value as it was before this call, not the incremented one. iType is used
	''' as a field index into the first row of MetaIDTab. For example, a stored 500 returns 500 and
	''' leaves 501 in the table. A stored 0 returns 0 and writes -1, and CalcIDValues then treats
	''' that 0 as failure. Negative counters move further down, so -5 returns -5 and leaves -6.
	''' </summary>
	Public Function GetNextID(ByVal iType As Integer) As Long
		' Called from CalcIDValues, clsHitEvents > IClassSchemaEdit_AlterFieldInfo
        ' Purpose of this function is to set the current metadata ID (ComID, DUUID, Meta_ProcessID) 
		'  to the next integer value in the HEMMetadataIDs table, where it tracks the current
		'  maximum integer value associated with each HEM Metadata ID

		Try
			If MetaIDTab Is Nothing Then
				GetNextID = 0
				Exit Function
			End If

			Dim lOldID As Long = 0
			Dim lNewID As Long = 0

			' Only the first row returned is read. The table is expected to hold a single counter
			' row.
			Dim cur As ICursor = MetaIDTab.Search(Nothing, False)
			Dim row As IRow = cur.NextRow
			If row Is Nothing Then
				GetNextID = 0
				Exit Function
			Else
				lOldID = row.Value(iType)
				If lOldID > 0 Then
					lNewID = lOldID + 1
				Else
					lNewID = lOldID - 1
				End If
			End If


			'-----------------------------------------
			' if DBMS, get prefix to table name 

			Dim dat As IDataset = MetaIDTab
			Dim wksp As IWorkspace = dat.Workspace
			Dim prefix As String
			' Only remote databases qualify the table name with its owner. File and personal
			' geodatabases get an unqualified name.
			If wksp.Type = esriWorkspaceType.esriRemoteDatabaseWorkspace Then
				Dim syntax As ISQLSyntax = wksp
				Dim table, owner, db As String
				' ParseTableName fills its outputs in the order database, owner, table. So the
				' UPDATE targets owner.HEMMetadataIDs.
				syntax.ParseTableName(dat.Name, db, owner, table)
				prefix = owner + "."
			Else
				prefix = ""
			End If


			'---------------------------------------------------

			'Find row for OldID and replace with NewID

			wksp.ExecuteSQL("UPDATE " + prefix + "HEMMetadataIDs SET COMID = " & lNewID & " WHERE COMID = " & lOldID)
			' Both statements run on every call, whatever iType is. Each one changes a column only
			' when that column currently equals the old value that was read.
			wksp.ExecuteSQL("UPDATE " + prefix + "HEMMetadataIDs SET DUUID = " & lNewID & " WHERE DUUID = " & lOldID)
			row = Nothing
			cur = Nothing
			wksp = Nothing
			dat = Nothing

			' The local references are cleared first so that this forced collection can finalize
			' the dropped COM wrappers.
			System.GC.Collect()

			Return lOldID

		Catch ex As System.Runtime.InteropServices.COMException
			showErrorMessage(True, ex, "COM Error.")
			Return 0

		Catch ex As Exception
			showErrorMessage(True, ex, "HEM Error")
			Return 0

		Finally

		End Try

	End Function

	''' <summary>
	''' Each selected feature gets its own edit operation, so features already handled stay
	''' committed if a later one fails. The count includes features whose CalcIDValues returned 0.
	''' </summary>
	Public Sub AssignMetadata(ByVal pEditor As IEditor)
		' Called from HEM: Metadata Selected Events -- never called from ArcHydroTools batch mode
		Try
			Dim lComID As Long = 0
			Dim iCount As Integer = 0
			Dim sMetaProcID As String = ""

			'Need to possibly change metadata ids for selected events 
			Dim pEnumFeat As IEnumFeature = pEditor.EditSelection
			pEnumFeat.Reset()
			Dim pFeature As IFeature = pEnumFeat.Next

			Do Until pFeature Is Nothing
				pEditor.StartOperation()

				Dim sPermID As String = ""
				If pFeature.Fields.FindField("PERMANENT_IDENTIFIER") > -1 Then _
					sPermID = CStr(pFeature.Value(pFeature.Fields.FindField("PERMANENT_IDENTIFIER")))
				'Set IDs and create Feature2Metadata Records
				lComID = CalcIDValues(pFeature, sPermID, False)
				' Store is needed here because CalcIDValues only sets the COMID value and does not
				' persist it.
				pFeature.Store()

				pEditor.StopOperation("Set Metadata")

				iCount = iCount + 1

				'Get next feature in selected features
				pFeature = pEnumFeat.Next
			Loop
			pEnumFeat = Nothing
			pFeature = Nothing

			MsgBox("Metadata records assigned to " & iCount & " HEM events.", MsgBoxStyle.Information, "HEM: Metadata")

		Catch ex As System.Runtime.InteropServices.COMException
			' Only the operation still open for the failing feature is aborted. Earlier features
			' were stopped and kept.
			If IsInEditOp(pEditor.EditWorkspace) Then pEditor.AbortOperation()
			showErrorMessage(True, ex, "COM Error.")

		Catch ex As Exception
			If IsInEditOp(pEditor.EditWorkspace) Then pEditor.AbortOperation()
			showErrorMessage(True, ex, "HEM Error")
		End Try
	End Sub

	''' <summary>
	''' Builds the whole report as one string before any UI is shown. If AddMetadataInfo fails for
	''' any feature, the sub exits without showing a report.
	''' </summary>
	Public Sub DisplayMetadata()
		' Called from HEM: Metadata Display 
		Try
			Dim sRpt As String = ""
			Dim sNow As String = FormatDateTime(Now(), DateFormat.LongDate)
			' Report lines end with carriage returns. The text goes into a rich text box on
			' frmTextReport.
			sRpt = "Metadata Report" & Chr(13) & sNow & vbCrLf & vbCrLf

			Dim pMxDoc As IMxDocument = Application.Document
			Dim pMap As IMap = pMxDoc.FocusMap

			If pMap.LayerCount = 0 Then
				MsgBox("Must have data in map and have events selected.", MsgBoxStyle.Information, "HEM: Metadata")
				Exit Sub
			End If
			Dim pEvents As IEnumFeature = pMap.FeatureSelection

			Dim pFlds As IEnumFeatureSetup = pEvents
			' This requests every field for the selected features, so Permanent_Identifier and
			' EVENTDATE can be read from them.
			pFlds.AllFields = True

			pEvents.Reset()
			Dim pFeat As IFeature = pEvents.Next

			If pFeat Is Nothing Then
				MsgBox("Must select events to display their metadata.", MsgBoxStyle.Information, "HEM: Metadata")
				Exit Sub
			End If

			Do Until pFeat Is Nothing
				' Only features whose class has both fields at an index greater than 0 are
				' reported. Other selected features are skipped silently.
				If pFeat.Class.Fields.FindField("Permanent_Identifier") > 0 And _
						pFeat.Class.Fields.FindField("EVENTDATE") > 0 Then
					If Not AddMetadataInfo(pFeat, sRpt) Then Exit Sub
				End If

				pFeat = pEvents.Next
			Loop

			pEvents = Nothing
			pFlds = Nothing
			pFeat = Nothing
			pMap = Nothing
			pMxDoc = Nothing

			'Display metadata info
			Dim frmReport As New frmTextReport
			frmReport.Application = m_pApp
			frmReport.Width = 830
			frmReport.txtTextReport.Text = sRpt
			frmReport.Text = "HEM: Metadata Report"

			' Each call is given a label string that AddMetadataInfo, GetMetadataFromRow or
			' GetSrcCiteFromMetaProcID writes into the report. If one of those strings is
			' reworded, the matching label here must change too.
			frmReport.SetRTBTextProp(frmReport.txtTextReport, "Metadata Report", Color.Black, True, False, False)
			frmReport.SetRTBTextProp(frmReport.txtTextReport, sNow, Color.Black, True, False, False)
			frmReport.SetRTBTextProp(frmReport.txtTextReport, "Featureclass: ", Color.Black, True, False, False)
			frmReport.SetRTBTextProp(frmReport.txtTextReport, "OID: ", Color.Black, True, False, False)
			frmReport.SetRTBTextProp(frmReport.txtTextReport, "Permanent_Identifier: ", Color.Black, True, False, False)
			frmReport.SetRTBTextProp(frmReport.txtTextReport, "Metadata Records: ", Color.Black, True, False, False)
            frmReport.SetRTBTextProp(frmReport.txtTextReport, "No metadata records found for ComID: ", Color.Black, True, False, False)

			Dim i As Integer
			Dim sFld As String
			' MetadataTab and SrcCiteTab are loaded by AddMetadataInfo, so these loops depend on
			' the report loop running first. Field index 0 is skipped, just as GetMetadataFromRow
			' skips it.
			For i = 1 To MetadataTab.Fields.FieldCount - 1
				sFld = MetadataTab.Fields.Field(i).Name
				frmReport.SetRTBTextProp(frmReport.txtTextReport, sFld & ": ", Color.Black, True, False, False)
			Next i

			frmReport.SetRTBTextProp(frmReport.txtTextReport, "Source Citation for Meta_ProcessID:", Color.Black, True, False, False)
			For i = 1 To SrcCiteTab.Fields.FieldCount - 1
				sFld = SrcCiteTab.Fields.Field(i).Name
				frmReport.SetRTBTextProp(frmReport.txtTextReport, sFld & ": ", Color.Black, True, False, False)
			Next i

			frmReport.txtTextReport.Select(0, 0)	'unselect all text

			frmReport.ShowDialog()
			frmReport = Nothing

			System.Windows.Forms.Application.DoEvents()

		Catch ex As System.Runtime.InteropServices.COMException
			showErrorMessage(True, ex, "COM Error.")

		Catch ex As Exception
			showErrorMessage(True, ex, "HEM Error")
		End Try
	End Sub

	''' <summary>
	''' Appends one feature's section to sRpt and returns False only when a required table is
	''' missing, the feature lacks Permanent_Identifier, or an error occurs. The caller aborts the
	''' whole report on False.
	''' </summary>
	Public Function AddMetadataInfo(ByVal pFeat As IFeature, ByRef sRpt As String) As Boolean
		' Called from HEM: Metadata Display
		Dim lMetaID As Long = 0
		Dim sMetaProcID As String = ""
		Dim pCursor As ICursor
		Dim pDSet As IDataset
		Dim qFilter As IQueryFilter = New QueryFilterClass
		Dim pRow As IRow
		Dim pDset2 As IDataset
		Dim sPID As String = ""
		Try
			'Find Metadata Info for selected features
			'Find Metadata records for selected events
			Dim sDB As String = "", sOwner As String = "", sTable As String = ""
			pDSet = pFeat.Class
			Dim sFCName As String = pDSet.Name
			Dim pSynTax As ISQLSyntax = pDSet.Workspace
			' Only the owner part is used. The metadata tables are looked up under the same owner
			' as the feature class.
			pSynTax.ParseTableName(sFCName, sDB, sOwner, sTable)


			'Make sure all needed tables are present to proceed:  Feature2Meta and MetadataTable, Assign to global var 
			If MetadataTab Is Nothing Then
				MetadataTab = GetTableByName2(c_sMetadata, pDSet.Workspace, sOwner, False)
				If MetadataTab Is Nothing Then
					MsgBox("Could not find HEMMetadata table. No metadata will be displayed.", MsgBoxStyle.Information, "HEM Metadata")
					Return False
				End If
			Else
				pDset2 = CType(MetadataTab, IDataset)
				' The cached tables are compared by workspace reference and reloaded when the
				' feature comes from a different workspace. Otherwise a report on a second
				' database would read the first database's tables.
				If pDSet.Workspace IsNot pDset2.Workspace Then
					MetadataTab = GetTableByName2(c_sMetadata, pDSet.Workspace, sOwner, False)
					If MetadataTab Is Nothing Then
						MsgBox("Could not find HEMMetadata table. No metadata will be displayed.", MsgBoxStyle.Information, "HEM Metadata")
						Return False
					End If
				End If
			End If
			If Feat2MetaTab Is Nothing Then
				Feat2MetaTab = GetTableByName2(c_sFeat2Meta, pDSet.Workspace, sOwner, False)
				If Feat2MetaTab Is Nothing Then
					MsgBox("Could not find HEMFeatureToMetadata table. No metadata will be displayed.", MsgBoxStyle.Information, "HEM Metadata")
					Return False
				End If
			Else
				pDset2 = CType(Feat2MetaTab, IDataset)
				If pDSet.Workspace IsNot pDset2.Workspace Then
					Feat2MetaTab = GetTableByName2(c_sFeat2Meta, pDSet.Workspace, sOwner, False)
					If Feat2MetaTab Is Nothing Then
						MsgBox("Could not find HEMFeatureToMetadata table. No metadata will be displayed.", MsgBoxStyle.Information, "HEM Metadata")
						Return False
					End If
				End If
			End If
			If SrcCiteTab Is Nothing Then
				SrcCiteTab = GetTableByName2(c_sSrcCite, pDSet.Workspace, sOwner, False)
				If SrcCiteTab Is Nothing Then
					MsgBox("Could not find HEMSourceCitation table. No metadata will be displayed.", MsgBoxStyle.Information, "HEM Metadata")
					Return False
				End If
			Else
				pDset2 = CType(SrcCiteTab, IDataset)
				If pDSet.Workspace IsNot pDset2.Workspace Then
					SrcCiteTab = GetTableByName2(c_sSrcCite, pDSet.Workspace, sOwner, False)
					If SrcCiteTab Is Nothing Then
						MsgBox("Could not find HEMSourceCitation table. No metadata will be displayed.", MsgBoxStyle.Information, "HEM Metadata")
						Return False
					End If
				End If
			End If

			'Define query filter on feature2Meta 
			If pFeat.Fields.FindField("Permanent_Identifier") > -1 Then
				sPID = CStr(pFeat.Value(pFeat.Fields.FindField("Permanent_Identifier")))
				' Single quotes in the identifier are doubled, so a value such as O'Brien stays
				' inside the SQL string literal.
				qFilter.WhereClause = "Permanent_Identifier = '" & Replace(sPID, "'", "''") & "'"
			Else
				Return False
			End If

			'Go through selected features and add metadata based on any Feature2Meta records linked to each feature 
			sRpt &= "Featureclass:  " & pDSet.BrowseName & Chr(13) & _
					"OID:  " & CStr(pFeat.OID) & Chr(13) & _
					"Permanent_Identifier:  " & sPID & Chr(13) & _
					"Metadata Records:  " & CStr(Feat2MetaTab.RowCount(qFilter)) & _
					Chr(13) & Chr(13) & Chr(13)

			' A feature with no link rows still gets a section and an end marker, and True is
			' returned so the report carries on.
			If Feat2MetaTab.RowCount(qFilter) = 0 Then
				sRpt &= "No metadata records found for ComID: " & lMetaID & Chr(13) & Chr(13)
				sRpt &= "------------------- END METADATA RECORD ------------------------" & _
						Chr(13) & Chr(13) & Chr(13)
				Return True
			End If

			pCursor = Feat2MetaTab.Search(qFilter, False)
			pRow = pCursor.NextRow

			' A link row without a Meta_ProcessID field reuses the previous row's value, because
			' sMetaProcID is not reset between iterations.
			Do Until pRow Is Nothing
				If pRow.Fields.FindField("Meta_ProcessID") > -1 Then _
					sMetaProcID = CStr(pRow.Value(pRow.Fields.FindField("Meta_ProcessID")))
				QueryMetadataTab(sMetaProcID, sRpt)

				sRpt &= "------------------- END METADATA RECORD ------------------------" & _
						Chr(13) & Chr(13) & Chr(13)

				pRow = pCursor.NextRow
			Loop

			Return True

		Catch ex As System.Runtime.InteropServices.COMException
			showErrorMessage(True, ex, "COM Error.")
			Return False

		Catch ex As Exception
			showErrorMessage(True, ex, "HEM Error")
			Return False

		Finally
			' The cursor and other references are released even on an early Return, because
			' Finally runs on every exit path.
			pCursor = Nothing
			pDSet = Nothing
			qFilter = Nothing
			pRow = Nothing
			pDset2 = Nothing
			System.GC.Collect()

		End Try

	End Function

	''' <summary>
	''' Appends to sRpt, which is ByRef, so text added before an error stays in the report.
	''' </summary>
	Public Sub QueryMetadataTab(ByVal sMetaProcID As String, ByRef sRpt As String)
		' Called from AddMetadataInfo
		' Purpose of this sub is to query the metadata table and the SourceCitation Table to grab all metadata we can 
		Dim pCursor As ICursor
		Dim qFilter As IQueryFilter = New QueryFilterClass
		Dim pRow As IRow
		Try
			'Query Metadata Tab for Meta_ProcessID

			qFilter.WhereClause = "META_PROCESSID = '" & Replace(sMetaProcID, "'", "''") & "'"
			pCursor = MetadataTab.Search(qFilter, False)
			pRow = pCursor.NextRow

			Dim sScRpt As String = ""

			' The source citation block is appended once for each matching metadata row. Two
			' metadata rows with the same Meta_ProcessID therefore repeat the citations.
			Do Until pRow Is Nothing
				sScRpt = GetMetadataFromRow(pRow)
				sRpt &= sScRpt

				sScRpt = ""
				sScRpt = GetSrcCiteFromMetaProcID(sMetaProcID)		' grab info from source citation table
				sRpt &= sScRpt

				pRow = pCursor.NextRow
			Loop


		Catch ex As System.Runtime.InteropServices.COMException
			showErrorMessage(True, ex, "COM Error.")

		Catch ex As Exception
			showErrorMessage(True, ex, "HEM Error")

		Finally
			pCursor = Nothing
			qFilter = Nothing
			pRow = Nothing
			System.GC.Collect()

		End Try

	End Sub

	''' <summary>
	''' Returns "" when the citation table is not loaded or on error. If it is loaded but nothing
	''' matches, it returns an explanatory line instead.
	''' </summary>
	Public Function GetSrcCiteFromMetaProcID(ByVal sMetaProcID As String) As String
		' Called from QueryMetadataTab
		Dim sScRpt As String = ""
		Dim pCursor As ICursor
		Dim qFilter As IQueryFilter = New QueryFilterClass
		Dim pRow As IRow
		Try
			If SrcCiteTab Is Nothing Then
				Return ""
			End If
			qFilter.WhereClause = "Meta_ProcessID = '" & Replace(sMetaProcID, "'", "''") & "'"
			If SrcCiteTab.RowCount(qFilter) = 0 Then
				sScRpt = "    No Source Citation records found for Meta_ProcessID: " & _
						sMetaProcID & vbCrLf & vbCrLf
				Return sScRpt
			End If
			sScRpt = "    Source Citation for Meta_ProcessID: " & sMetaProcID & _
					"   " & SrcCiteTab.RowCount(qFilter) & " records found." & vbCrLf & vbCrLf
			pCursor = SrcCiteTab.Search(qFilter, False)
			pRow = pCursor.NextRow

			Do Until pRow Is Nothing
				' True makes GetMetadataFromRow indent each field by four spaces, so citations
				' nest visually under their metadata record.
				sScRpt &= GetMetadataFromRow(pRow, True)

				sScRpt &= "    ------------ END SOURCE CITATION ---------------" & vbCrLf & vbCrLf

				pRow = pCursor.NextRow
			Loop

			Return sScRpt

		Catch ex As System.Runtime.InteropServices.COMException
			showErrorMessage(True, ex, "COM Error.")
			Return ""

		Catch ex As Exception
			showErrorMessage(True, ex, "HEM Error")
			Return ""

		Finally
			pRow = Nothing
			qFilter = Nothing
			pCursor = Nothing
			System.GC.Collect()

		End Try

	End Function

	''' <summary>
	''' Formats every field after index 0 as "Name:  value", with nulls shown as &lt;Null&gt; and
	''' values trimmed. On error, no Return runs, so the function yields Nothing, which VB
	''' concatenation treats as empty.
	''' </summary>
	Public Function GetMetadataFromRow(ByVal pRow As IRow, Optional ByVal bSrcCite As Boolean = False) As String
		' Called from QueryMetadataTab, GetSrcCiteFromMetaProcID
		Dim pIDs As String = ""
		Dim sString As String
		Dim sValue As String
		Try
			For i As Integer = 1 To pRow.Fields.FieldCount - 1	 'skip first field which is autoincrement objectid
				sString = pRow.Fields.Field(i).Name & ":  "
				If IsDBNull(pRow.Value(i)) Then
					sValue = "<Null>"
				Else
					sValue = Trim(CStr(pRow.Value(i)))
				End If
				If bSrcCite Then
					pIDs &= "    " & sString & sValue & Chr(13) & Chr(13)
				Else
					pIDs &= sString & sValue & Chr(13) & Chr(13)
				End If
			Next i

			Return pIDs

		Catch ex As System.Runtime.InteropServices.COMException
			showErrorMessage(True, ex, "COM Error.")

		Catch ex As Exception
			showErrorMessage(True, ex, "HEM Error")
		End Try

	End Function

#Region "NEW Function used to query the HEMFeatureToMetadata Table to keep from adding"
	''' <summary>
	''' Uses CurrentDuuIDList and CurrentMetaProcIDList as parallel lists with one entry per index.
	''' For example, the lists [7, 9] and ["A", "B"] with COMID 500 yield up to two rows, (500, 7,
	''' A) and (500, 9, B), each with sPermID. Empty lists write nothing.
	''' </summary>
	Public Sub CalcFeatureToMeta(ByVal lComID As Long, ByVal sPermID As String)
		' Called from CalcIDValues
		Try
			If SyncQCIsOn Then Exit Sub

			Dim iCount As Integer = 0
			Dim lDuuID As Long = 0
			Dim sMetaProcID As String = ""
			For iCount = 0 To CurrentDuuIDList.Count - 1
				'Find Meta_ProcessID matching this Duu_ID in the MetaIDTab
				lDuuID = CLng(CurrentDuuIDList(iCount))
				sMetaProcID = CStr(CurrentMetaProcIDList(iCount))
				' The existence check makes repeated calls for the same feature idempotent. A
				' duplicate four-column combination is never inserted twice.
				If Not FeatureToMetaExists(lComID, lDuuID, sMetaProcID, sPermID) Then
					Dim pRow As IRow = Feat2MetaTab.CreateRow
					If pRow.Fields.FindField("COMID") > -1 Then _
							pRow.Value(pRow.Fields.FindField("COMID")) = lComID
					If pRow.Fields.FindField("DUUID") > -1 Then _
							pRow.Value(pRow.Fields.FindField("DUUID")) = lDuuID
					If pRow.Fields.FindField("META_PROCESSID") > -1 Then _
							pRow.Value(pRow.Fields.FindField("META_PROCESSID")) = sMetaProcID
					If pRow.Fields.FindField("PERMANENT_IDENTIFIER") > -1 Then _
							pRow.Value(pRow.Fields.FindField("PERMANENT_IDENTIFIER")) = sPermID
					' Each row is stored at once. An exception on a later pair leaves the earlier
					' rows in place.
					pRow.Store()
				End If
			Next iCount

		Catch ex As System.Runtime.InteropServices.COMException
			showErrorMessage(True, ex, "COM Error.")

		Catch ex As Exception
			showErrorMessage(True, ex, "HEM Error")
		Finally

		End Try
	End Sub

	''' <summary>
	''' Matches on all four columns together, so a COMID with a different DUUID or
	''' Permanent_Identifier counts as absent. On error it returns False, which makes the caller
	''' attempt an insert.
	''' </summary>
	Public Function FeatureToMetaExists(ByVal lComID As Long, ByVal lDuuID As Long, ByVal sMetaProcID As String, ByVal sPermID As String) As Boolean
		' Called from CalcFeatureToMeta
		Try
			Dim pQFilter As IQueryFilter = New QueryFilterClass
			' The numeric IDs are concatenated unquoted. Text values have their single quotes
			' doubled, as elsewhere in this module.
			pQFilter.WhereClause = "COMID = " & lComID & _
					" AND DUUID = " & lDuuID & _
					" AND META_PROCESSID = '" & Replace(sMetaProcID, "'", "''") & _
					"' AND PERMANENT_IDENTIFIER = '" & Replace(sPermID, "'", "''") & "'"
			If Feat2MetaTab.RowCount(pQFilter) = 0 Then _
					Return False
			Return True

		Catch ex As System.Runtime.InteropServices.COMException
			showErrorMessage(True, ex, "COM Error.")
			Return False

		Catch ex As Exception
			showErrorMessage(True, ex, "HEM Error")
			Return False
		Finally

		End Try
	End Function
#End Region

End Module
