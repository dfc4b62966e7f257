' Lets the user pick a personal geodatabase of continuous-event QC results, choose an event layer
' whose "_err" or "_M_err" table it holds, and work through the unrepaired errors shown in a grid.
' Load finds the editor extension and the route feature class. Choosing the workspace fills the
' layer dropdown, and choosing a layer resolves the TOC layer and its error table, then fills the
' grid. Selecting a grid row copies its OID, reach code, error type and comments into form fields,
' which the zoom, outline, automatic-repair and manual-repair handlers read. Repairs create event
' features inside an editor operation and then flag the error row REPAIRED = 1. The module-level
' m_frmRepairCont points at this form only while a manual fix may call back into it.
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Framework
Imports System.Collections.Generic
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Display
Imports System.Runtime.InteropServices


Public Class frmRepairCont
    ''' <summary>
    ''' Feature class of the event layer chosen in the dropdown; FillInTheGaps writes new events to
    ''' the layer's feature class, not through this field.
    ''' </summary>
    Private m_pEditFC As IFeatureClass
    ''' <summary>
    ''' Measure table paired with a multi-event feature class; FillInTheGaps writes one row here for
    ''' each new event when m_bSelQCIsMulti is set.
    ''' </summary>
    Private m_pEditMTab As ITable
    ''' <summary>
    ''' Check geodatabase chosen by the user; PopulateEvtDropdown lists its error tables and the
    ''' dropdown handler opens them from here.
    ''' </summary>
    Private m_pContCheckWS As IWorkspace
    ''' <summary>
    ''' Route feature class found in the TOC at load; reach geometry and measure ranges for gaps are
    ''' read from it.
    ''' </summary>
    Private m_pRtFC As IFeatureClass
    Private m_pCurrEvtFlay As IFeatureLayer 'continuous event (idless) active in TOC
    ''' <summary>
    ''' Error table for the chosen layer; PopulateErrorDataGrid and SetAsRepaired query it, and it
    ''' stays Nothing until a layer passes every check.
    ''' </summary>
    Private m_pErrTab As ITable
    ''' <summary>
    ''' Opened from the "UniRtAsEvt" table each time a layer is chosen.
    ''' </summary>
    Private m_pRtSummTab As ITable
    Private m_pApp As IApplication
    Private m_pEditor As IEditor
    ''' <summary>
    ''' True when the chosen event feature class is multi-event, which selects the "_M_err" table
    ''' and adds measure-table rows on repair.
    ''' </summary>
    Private m_bSelQCIsMulti As Boolean
    ''' <summary>
    ''' The four fields below mirror cells 0 to 3 of the selected grid row, and SelectionChanged
    ''' resets them before every read.
    ''' </summary>
    Private m_lOID As Long
    Private m_sRch As String
    Private m_sErrType As String
    Private m_sComments As String
#Region "Properties"
    ''' <summary>
    ''' Must be set before the form loads, because Load calls FindExtensionByCLSID on this
    ''' application.
    ''' </summary>
    Public Property Application() As ESRI.ArcGIS.Framework.IApplication
        Get
            Return m_pApp
        End Get
        Set(ByVal value As ESRI.ArcGIS.Framework.IApplication)
            m_pApp = value
            ' The module's routines (TOC lookups, outlines) read the same application.
            GetHEMApp = value
        End Set
    End Property
#End Region


    ''' <summary>
    ''' Asks for a personal geodatabase, stores it as the check workspace and refills the layer
    ''' dropdown, which cascades into loading the grid.
    ''' </summary>
    Private Sub cmdSelErrWS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelErrWS.Click

        Try
            Dim pFilter As IGxObjectFilter
            Dim pDialog As IGxDialog
            Dim pEnumGx As IEnumGxObject
            Dim pGxObject As IGxObject
            Dim pGxDB As IGxDatabase
            Dim pWS As IWorkspace

            ' The filter limits the browse dialog to personal geodatabases, so most picks are
            ' already IGxDatabase objects.
            pFilter = New GxFilterPersonalGeodatabases
            pDialog = New GxDialog

            With pDialog
                .ButtonCaption = "Select"
                .ObjectFilter = pFilter
                .RememberLocation = True
                .Title = "Select Continuous Check Geodatabase"
            End With

            ' The form hides while the modal dialog is open and reappears on both cancel and
            ' accept.
            Me.Hide()
            If pDialog.DoModalOpen(0, pEnumGx) = False Then
                Me.Show()
                Exit Sub
            End If
            Me.Show()

            ' Only the first selected object is used, even when the dialog returns more than one.
            pEnumGx.Reset()
            pGxObject = pEnumGx.Next
            If TypeOf pGxObject Is IGxDatabase Then
                pGxDB = pGxObject
                pWS = pGxDB.Workspace
            Else
                MsgBox("Must select a PGDB (.mdb).", MsgBoxStyle.Information, "HEM: Repair Continuous Events")
                Exit Sub
            End If

            If Not pWS.Type = esriWorkspaceType.esriLocalDatabaseWorkspace Then
                MsgBox("Must select a PGDB (.mdb).", MsgBoxStyle.Information, "HEM: Repair Continuous Events")
            End If

            ' The workspace and its path on screen change only after a database object has been
            ' picked.
            m_pContCheckWS = pWS
            txtCheckWS.Text = m_pContCheckWS.PathName

            ' Selecting index 0 inside PopulateEvtDropdown raises cmbEvtTabs_SelectedIndexChanged,
            ' so the grid loads without a second click.
            PopulateEvtDropdown()

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try

    End Sub
    ''' <summary>
    ''' Binds the form to one event layer: it finds the layer by name, checks that it sits in the
    ''' editor's workspace, decides multi versus single, opens the matching error table and refills
    ''' the grid.
    ''' </summary>
    Private Sub cmbEvtTabs_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbEvtTabs.SelectedIndexChanged
        Try

            Dim pMxDoc As IMxDocument
            Dim sSelectedLayer As String
            Dim pFWS As IFeatureWorkspace
            Dim pDS As IDataset

            pMxDoc = m_pApp.Document
            ' Dropdown items are table names with the "_err" or "_M_err" suffix stripped, so the
            ' text doubles as the TOC layer name.
            sSelectedLayer = cmbEvtTabs.SelectedItem.ToString
            ' The check workspace is reached through IFeatureWorkspace so its error tables can be
            ' opened by name.
            pFWS = m_pContCheckWS

            Dim pLay As ILayer
            pLay = getLayerByName2(sSelectedLayer)

            ' Each failure path clears the grid so rows left from the previous layer cannot be
            ' acted on.
            If pLay Is Nothing Then
                MsgBox("Could not find continuous event featureclass in the TOC. Looking for: " & sSelectedLayer & vbCr & "Add this data to map for editing.", MsgBoxStyle.Information, "HEM: Continuous Event Repair")
                dgvErrors.ClearSelection()
                dgvErrors.Rows.Clear()
                Exit Sub
            ElseIf Not pLay.Valid Then
                MsgBox("Layer is not valid. Looking for: " & sSelectedLayer, MsgBoxStyle.Information, "HEM: Continuous Event Repair")
                dgvErrors.ClearSelection()
                dgvErrors.Rows.Clear()
                Exit Sub
            End If

            ' Clearing the table first means that if a later check exits, the radio and checkbox
            ' handlers find no table and do nothing.
            m_pErrTab = Nothing
            m_pCurrEvtFlay = pLay

            m_pEditFC = m_pCurrEvtFlay.FeatureClass

            pDS = m_pEditFC

            ' New events are created through the editor's operation calls, so the layer must
            ' belong to the workspace being edited.
            If Not pDS.Workspace Is EditWorkspace Then
                MsgBox("The layer found in the TOC associated with the current Continuous Event QC routine (" & sSelectedLayer & ") does not match the Editors workspace.", MsgBoxStyle.Information, "HEM: Continuous Event Repair")
                dgvErrors.ClearSelection()
                dgvErrors.Rows.Clear()
                Exit Sub
            End If

            'Determine if the selected QC featureclass is Multi-event
            If IsMultiEvent(m_pEditFC) Then
                ' A multi-event class needs its measure table, because every automatic repair also
                ' writes a row there.
                m_pEditMTab = GetMTabForEvtFC(m_pEditFC, True)
                If m_pEditMTab Is Nothing Then
                    MsgBox("Event featureclass is a Multi-Route featureclass. No associated MTab (Name_M Table) was found.", MsgBoxStyle.Information, "HEM: Continuous Event Repair")
                    dgvErrors.ClearSelection()
                    dgvErrors.Rows.Clear()
                    Exit Sub
                End If

                m_bSelQCIsMulti = True
            Else

                m_bSelQCIsMulti = False

            End If

            ' The suffix follows the layer type: for a layer named "Flow", a multi-event class
            ' opens "Flow_M_err" and a single one opens "Flow_err".
            If m_bSelQCIsMulti Then
                m_pErrTab = pFWS.OpenTable(sSelectedLayer & "_M_err")
            Else
                m_pErrTab = pFWS.OpenTable(sSelectedLayer & "_err")
            End If

            m_pRtSummTab = pFWS.OpenTable("UniRtAsEvt")

            PopulateErrorDataGrid()

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Gets the editor extension, resets the controls to their defaults and requires route data in
    ''' the TOC; without routes the form disposes itself at once.
    ''' </summary>
    Private Sub frmRepairCont_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            Dim pEdUID As UID
            pEdUID = New UID
            ' The class ID identifies the extension that FindExtensionByCLSID returns as the
            ' IEditor used for StartOperation and StopOperation.
            pEdUID.Value = "{F8842F20-BB23-11D0-802B-0000F8037368}"

            m_pEditor = m_pApp.FindExtensionByCLSID(pEdUID)

            ' Each control reset here (radAll, the checkbox, the combo) can raise a handler, but
            ' PopulateErrorDataGrid exits while no error table is open.
            m_bSelQCIsMulti = False

            radAll.Checked = True
            chkShowRtErrs.Checked = True
            txtCheckWS.Text = ""
            cmbEvtTabs.Items.Clear()
            dgvErrors.Rows.Clear()

            ' Every zoom, outline and repair reads reach geometry from this class, so its absence
            ' ends the session.
            m_pRtFC = GetFCFromTOC("ROUTE", "", Nothing)

            If m_pRtFC Is Nothing Then

                MsgBox("Could not find Flowline data in TOC. It must be there for this tool to function.", MsgBoxStyle.Information, "HEM: Continuous Event Repair")
                Me.Hide()
                Me.Dispose()
                Exit Sub
            End If

            'Initialize tooltips on buttons
            tipRepCont.SetToolTip(cmdDrawOverlaps, "Click to Outline Errors")
            tipRepCont.SetToolTip(cmdZoom, "Click to Zoom to Error")
            tipRepCont.SetToolTip(cmdRepGaps, "Click to Automatically Repair Events")
            tipRepCont.SetToolTip(cmdManualFix, "Click to Manually Repair Events")
            tipRepCont.SetToolTip(cmdSelErrWS, "Click to Select Event QC Workspace (.mdb)")
            tipRepCont.SetToolTip(cmbEvtTabs, "Choose Event Featureclass to Repair")
            tipRepCont.SetToolTip(cmdRemoveRow, "Remove row and flag as repaired.")

            ' Registers this form with the module so other parts of the program can reach it.
            m_frmRepairCont = Me

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Each filter control re-queries the error table; switching radios raises CheckedChanged on
    ''' both the cleared and the newly checked button, so the grid refills twice.
    ''' </summary>
    Private Sub radAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radAll.CheckedChanged
        PopulateErrorDataGrid()
    End Sub
    Private Sub radGaps_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radGaps.CheckedChanged
        PopulateErrorDataGrid()
    End Sub
    Private Sub radOverlaps_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radOverlaps.CheckedChanged
        PopulateErrorDataGrid()
    End Sub
    Private Sub radNoEvtData_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radNoEvtData.CheckedChanged
        PopulateErrorDataGrid()
    End Sub
    Private Sub chkShowRtErrs_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowRtErrs.CheckedChanged
        PopulateErrorDataGrid()
    End Sub
    ''' <summary>
    ''' Zooms to the route feature for the selected reach and flashes it twice.
    ''' </summary>
    Private Sub cmdZoom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdZoom.Click

        Dim pMxDoc As IMxDocument
        Dim pEnv As IEnvelope
        Dim plnFrom As IMAware
        Dim pQF As IQueryFilter
        Dim pRtCur As IFeatureCursor
        Dim pRtFeat As IFeature
        Dim pRtGeom As IGeometry
        Dim sRch As String

        Try

            pMxDoc = m_pApp.Document

            pQF = New QueryFilter

            ' Get the continuous route geometry from the route featureclass.
            If m_pRtFC Is Nothing Then
                MsgBox("Could not find Flowline data in TOC. It must be there for this tool to function.", MsgBoxStyle.Information, "HEM: Continuous Event Repair")
                Exit Sub
            End If

            ' Clears any flashing points from an earlier action before the new route is shown.
            ClearSyncElement()
            ' Single quotes in the reach code are doubled for the SQL literal, for example O'Neil
            ' becomes 'O''Neil'.
            pQF.WhereClause = "ReachCode = '" & Replace(m_sRch, "'", "''") & "'"

            ' Both branches search the route feature class for the reach; only the message below
            ' differs by layer type.
            If m_bSelQCIsMulti Then
                pRtCur = m_pRtFC.Search(pQF, False)
            Else
                pRtCur = m_pRtFC.Search(pQF, False)
            End If

            ' GetGeomFromCur turns the cursor into a single geometry, or Nothing when the reach
            ' has no route feature.
            pRtGeom = GetGeomFromCur(pRtCur)

            If pRtGeom Is Nothing Then
                If m_bSelQCIsMulti Then
                    MsgBox("Could not find geometry in event featureclass for ReachCode = " & m_sRch, MsgBoxStyle.Information, "HEM: Continuous Event Repair")
                Else
                    MsgBox("Could not find geometry in Flowline featureclass for ReachCode = " & m_sRch, MsgBoxStyle.Information, "HEM: Continuous Event Repair")
                End If
                Exit Sub
            End If


            ZoomToGeom(pRtGeom)

            ' Pauses 100 ms after the zoom before flashing the route twice at 100 ms intervals.
            System.Threading.Thread.Sleep(100)
            Flash(pRtGeom, 2, 100)

            ' The COM references are set to Nothing before GC.Collect so that their wrappers can
            ' be collected straight away.
            pEnv = Nothing
            pRtFeat = Nothing
            pMxDoc = Nothing
            pRtCur = Nothing
            pQF = Nothing

            GC.Collect()

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Repairs the selected GAPS or NOEVENTS error by creating event features that cover the
    ''' missing measure ranges, then flags the error repaired if any feature was created.
    ''' </summary>
    Private Sub cmdRepGaps_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRepGaps.Click
        Try

            If m_pCurrEvtFlay Is Nothing Then Exit Sub

            Dim pMxDoc As IMxDocument
            Dim pLine As IPolyline
            pMxDoc = m_pApp.Document

            ' determine if we need to calculate the source feature ID on the fly
            Dim bFillBlank As Boolean = False
            bFillBlank = False

            ' When the module asks for a source feature ID and the layer has that field, a modal
            ' form is shown first; FillInTheGaps later writes the module's SrcFeatID into each new
            ' event.
            If CalcSrcFeatID = True And m_pCurrEvtFlay.FeatureClass.Fields.FindField("Source_FeatureID") > -1 Then
                Me.Hide()
                System.Windows.Forms.Application.DoEvents()
                Dim frmSrcID As frmSrcFeatID = New frmSrcFeatID
                frmSrcID.ShowDialog()
                Me.Show()
                System.Windows.Forms.Application.DoEvents()
            End If


            ' determine route polyline before moving on
            ' Get the continuous route geometry from the route featureclass.
            If m_sComments = "UNDERLYING ROUTE ERROR" And m_sErrType = "GAPS" Then
                MsgBox("Cannot repair gaps in events with underlying route errors.", MsgBoxStyle.Information, "HEM: Countinuous Event Repair")
                Exit Sub
            End If

            If m_sErrType = "GAPS" Then
                ' COMMENTS holds space-separated intervals such as "(10.5-20) (30-40)"; each one
                ' becomes a separate new event.
                Dim sGaps() As String = Split(Trim(m_sComments), " ")
                Dim bGapsFilled As Boolean = False
                Dim dFromM As Double
                Dim dToM As Double
                Dim sString As String
                Dim sSubString() As String

                Dim i As Integer
                For i = 0 To UBound(sGaps)
                    sString = sGaps(i)
                    ' trim the "(" and ")" from the string
                    sString = Microsoft.VisualBasic.Left(sString, sString.Length - 1)
                    sString = Microsoft.VisualBasic.Right(sString, sString.Length - 1)
                    ' split sString into dFromM and dToM
                    sSubString = Split(Trim(sString), "-")
                    ' Anything but exactly two parts, such as a token containing a minus sign
                    ' inside a measure, is reported and skipped while the other intervals go on.
                    If UBound(sSubString) <> 1 Then
                        MsgBox("Error in determining measures from error table", MsgBoxStyle.Information, "HEM: Continuous Event Repair")
                    Else
                        ' add a new event row for this interval
                        dFromM = sSubString(0)
                        dToM = sSubString(1)
                        bFillBlank = FillInTheGaps(dFromM, dToM)
                        If bFillBlank = True Then bGapsFilled = True
                    End If
                    Erase sSubString
                Next i
                ' The error row is flagged and removed when at least one interval was filled, even
                ' if others failed.
                If bGapsFilled = True Then RemoveErrFromGrid()
                Erase sGaps
            ElseIf m_sErrType = "NOEVENTS" Then

                Dim dFromM As Double
                Dim dToM As Double
                Dim dSwap As Double
                pLine = GetRoutePolyline()
                If pLine Is Nothing Then
                    MsgBox("Could not retrieve geometry from Route Featureclass for ReachCode: " & m_sRch, MsgBoxStyle.Information, "HEM: Continuous Event Repair")
                    Exit Sub
                End If

                dFromM = pLine.FromPoint.M
                dToM = pLine.ToPoint.M

                ' Measures are put in ascending order, so a route digitised from M 100 to M 0 is
                ' filled as 0 to 100.
                If dFromM > dToM Then
                    dSwap = dFromM
                    dFromM = dToM
                    dToM = dSwap
                End If

                bFillBlank = FillInTheGaps(dFromM, dToM)

                If bFillBlank = True Then RemoveErrFromGrid()

            End If

            ' Removes outline graphics and redraws the geography phase so the new events appear.
            ClearElements()
            pMxDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeography, Nothing, pMxDoc.ActiveView.Extent)

            pMxDoc = Nothing
            pLine = Nothing

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' A double-click acts as Zoom followed by Outline for the selected row.
    ''' </summary>
    Private Sub dgvErrors_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgvErrors.DoubleClick

        Try
            cmdZoom.PerformClick()
            cmdDrawOverlaps.PerformClick()
        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try
    End Sub
    Private Sub dgvErrors_RowHeaderMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvErrors.RowHeaderMouseDoubleClick
        Try
            cmdZoom.PerformClick()
            cmdDrawOverlaps.PerformClick()
        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Copies the selected row into the form fields and enables only the actions that suit its
    ''' error type.
    ''' </summary>
    Private Sub dgvErrors_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgvErrors.SelectionChanged


        Try

            ' Resetting first makes an empty or unselected grid leave blank state, so the handlers
            ' that read it act on nothing.
            m_sRch = ""
            m_sErrType = ""
            m_sComments = ""
            m_lOID = 0

            If dgvErrors.Rows.Count = 0 Then Exit Sub
            If dgvErrors.SelectedRows.Count = 0 Then Exit Sub
            ' The cell indices rely on the column order used in PopulateErrorDataGrid: OID, reach
            ' code, error type, comments.
            m_lOID = dgvErrors.SelectedCells(0).Value
            m_sRch = dgvErrors.SelectedCells(1).Value
            m_sErrType = dgvErrors.SelectedCells(2).Value
            m_sComments = dgvErrors.SelectedCells(3).Value

            ' Automatic repair applies only to missing coverage; overlaps must be fixed by hand.
            If Trim(m_sErrType) = "GAPS" Or Trim(m_sErrType) = "NOEVENTS" Then
                cmdRepGaps.Enabled = True
            Else
                cmdRepGaps.Enabled = False
            End If

            cmdDrawOverlaps.Enabled = True
            ' For multi-event layers the outline button is also disabled on overlaps.
            If m_bSelQCIsMulti And Trim(m_sErrType) = "OVERLAPS" Then
                cmdRepGaps.Enabled = False
                cmdDrawOverlaps.Enabled = False
            End If

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Outlines the selected error on the map: pairwise overlap segments for OVERLAPS, route
    ''' subsections for each GAPS interval, or the whole route for NOEVENTS.
    ''' </summary>
    Private Sub cmdDrawOverlaps_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDrawOverlaps.Click

        Try

            If m_pCurrEvtFlay Is Nothing Then Exit Sub
            Dim pRtCur As IFeatureCursor
            Dim pRtFeat As IFeature

            Dim pErrQF As IQueryFilter
            Dim pErrGeom As IGeometry
            Dim pErrCur As IFeatureCursor
            Dim pErrFeat As IFeature
            Dim pGeoDS As IGeoDataset

            Dim pInplCol As IGeometryCollection
            Dim pInArray As IArray
            Dim pOutArray As IArray
            Dim pErrPline As IPolyline
            Dim pInPline As IPolyline
            Dim m As Long
            Dim n As Long

            Dim lOid As Long

            pErrQF = New QueryFilter

            pOutArray = New ESRI.ArcGIS.esriSystem.Array
            pInArray = New ESRI.ArcGIS.esriSystem.Array

            Dim pSms As ISimpleMarkerSymbol
            Dim pOvlpCol As IGeometryCollection
            Dim pGeom As IGeometry
            Dim pErrOvlpGeom As IGeometry
            Dim pInRtPline As IPolyline
            Dim pFeat As IFeature
            Dim pCur As IFeatureCursor

            m = 0

            ' clear any flashing pts
            ClearSyncElement()
            pErrQF.WhereClause = "ReachCode = '" & Replace(m_sRch, "'", "''") & "'"

            ' get the error geometry from the featureclass (i.e. not the errors table)
            If m_sErrType = "NOEVENTS" Or m_sErrType = "GAPS" Then
                ' Gap and no-event errors have no event geometry covering them, so the reach
                ' geometry is taken from the route class; overlaps use the event layer.
                pCur = m_pRtFC.Search(pErrQF, False)
            Else
                pCur = m_pCurrEvtFlay.Search(pErrQF, False)
            End If

            pInPline = GetGeomFromCur(pCur)

            ' Without any geometry for the reach there is nothing to flash or outline.
            If pInPline Is Nothing Then Exit Sub

            Flash(pInPline, 2, 100)

            If m_sErrType = "OVERLAPS" Then

                ' create collection of overlapping events
                pCur = m_pCurrEvtFlay.Search(pErrQF, False)
                pFeat = pCur.NextFeature

                Do While Not (pFeat Is Nothing)
                    pInArray.Add(pFeat)
                    pFeat = pCur.NextFeature
                Loop


                ' Each feature is compared with all the others, so every overlap is found twice;
                ' for events at 0–60 and 50–100 the 50–60 segment comes from both sides, and
                ' GetOverlapFeats keeps one copy.
                For m = 0 To pInArray.Count - 1
                    pFeat = pInArray.Element(m)
                    lOid = pFeat.OID

                    ' this will populate the pOutArray with Polylines with more than 1 overlap
                    GetOverlapFeats(pInArray, pOutArray, lOid, pFeat.ShapeCopy)
                Next m

                For n = 0 To pOutArray.Count - 1
                    pErrPline = pOutArray.Element(n)
                    OutLineCurrFeat(pErrPline, "OVERLAP", -1)
                Next n

            ElseIf m_sErrType = "GAPS" Then

                ' Intervals are parsed as in cmdRepGaps_Click, but the first malformed token stops
                ' the loop here instead of being skipped.
                Dim sGaps() As String = Split(Trim(m_sComments), " ")
                Dim sString As String
                Dim sSubString() As String
                Dim dFromM As Double
                Dim dToM As Double
                Dim pRtGeom As IPolyline

                For m = 0 To UBound(sGaps)
                    sString = sGaps(m)

                    ' trim the "(" and ")" from the string
                    sString = Microsoft.VisualBasic.Left(sString, sString.Length - 1)
                    sString = Microsoft.VisualBasic.Right(sString, sString.Length - 1)

                    ' split sString into dFromM and dToM
                    sSubString = Split(Trim(sString), "-")

                    If UBound(sSubString) <> 1 Then
                        MsgBox("Error in determining measures from error table", MsgBoxStyle.Information, "HEM: Continuous Event Repair")
                        Exit For
                    Else
                        dFromM = sSubString(0)
                        dToM = sSubString(1)

                        ' GetRouteGeom cuts the reach's route down to the gap's measure range, and
                        ' only non-empty results are outlined.
                        pRtGeom = GetRouteGeom(m_pRtFC, m_sRch, "ReachCode", dFromM, dToM)

                        If Not pRtGeom Is Nothing Then
                            If Not pRtGeom.IsEmpty Then
                                OutLineCurrFeat(pRtGeom, "GAP", -1)
                            End If
                        End If
                    End If
                    Erase sSubString
                Next m
                Erase sGaps

            ElseIf m_sErrType = "NOEVENTS" Then

                If Not pInPline Is Nothing Then
                    OutLineCurrFeat(pInPline, "GAP", -1)
                End If

            End If


        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Prepares a manual edit: it picks the edit task and target in the module's edit controls,
    ''' selects the reach's events when fixing overlaps, and activates the event sketch tool.
    ''' </summary>
    Private Sub cmdManualFix_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdManualFix.Click
        Try
            Dim pFeatCur As IFeatureCursor
            Dim pFeat As IFeature
            Dim pCB As ICommandItem

            Dim pCandidate As New clsCandidate
            Dim pSet As ESRI.ArcGIS.esriSystem.ISet
            pSet = New ESRI.ArcGIS.esriSystem.Set
            Dim pFeats() As IFeature
            Dim pQF As IQueryFilter
            pQF = New QueryFilter

            Dim sEdTarget As String

            ' Both an event layer and at least one error row are needed before the edit setup can
            ' be chosen.
            If cmbEvtTabs.Items.Count = 0 Then Exit Sub

            ' IMPORTANT: we are currently looking at the layer in the EVENT workspace, not the
            ' active continuous check warkspace. Just use a string for NOW
            sEdTarget = Trim(cmbEvtTabs.SelectedItem.ToString)

            If dgvErrors.RowCount = 0 Then Exit Sub

            ' select the Event FC layer for editing
            If m_sErrType = "GAPS" Or m_sErrType = "NOEVENTS" Then
                'make sure the correct event featurclass is the editing task
                mUCEditTask.cboEditTask.SelectedItem = "Create Line Event"
                ' make sure the correct event featureclass is the editing target
                If Not GetFCFromTOC("EVENT", sEdTarget, m_pApp) Is Nothing Then
                    mUCEditTarget.cboEditTarget.SelectedItem = sEdTarget
                End If

            ElseIf m_sErrType = "OVERLAPS" Then
                ' Select the feature with the overlap error and activate move vertex
                mUCEditTask.cboEditTask.SelectedItem = "Update Line Event"
                If Not GetFCFromTOC("EVENT", sEdTarget, m_pApp) Is Nothing Then
                    mUCEditTarget.cboEditTarget.SelectedItem = sEdTarget
                End If


                ' select all events for route
                pQF.WhereClause = "ReachCode = '" & Replace(m_sRch, "'", "''") & "'"
                pFeatCur = m_pCurrEvtFlay.FeatureClass.Search(pQF, False)
                pFeat = pFeatCur.NextFeature
                Do While Not (pFeat Is Nothing)
                    pSet.Add(pFeat)
                    pFeat = pFeatCur.NextFeature
                Loop

                If pSet.Count > 0 Then
                    SelEvents(pSet)
                End If


            End If

            ' choose the sketch tool
            pCB = m_pApp.Document.CommandBars.Find("HEM_Event_Sketch_Tool_10", False, False)
            m_pApp.CurrentTool = pCB
            ' Re-registers the form because RemoveErrFromGrid clears the module reference; this
            ' lets the sketch tool reach the form after the user edits.
            m_frmRepairCont = Me

            pFeat = Nothing
            pFeatCur = Nothing
            pQF = Nothing
            pSet = Nothing
            pCandidate = Nothing


        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try
    End Sub
    Private Sub frmRepairCont_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Clearing the module reference on close leaves no form for other code to call back into.
        m_frmRepairCont = Nothing
    End Sub
    Private Sub RemoveRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveRow.Click
        Me.RemoveErrFromGrid()
    End Sub
    Private Sub cmdRemoveRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemoveRow.Click
        Me.RemoveErrFromGrid()
    End Sub
#Region "Functions/Subs"
    ''' <summary>
    ''' Returns the route polyline for the selected reach, or Nothing when no feature matches or the
    ''' query fails.
    ''' </summary>
    Private Function GetRoutePolyline() As ESRI.ArcGIS.Geometry.IPolyline

        Dim pQF As IQueryFilter
        Dim pFeatCur As IFeatureCursor
        Dim pRouteFeat As IFeature

        Try
            pQF = New QueryFilter
            pQF.WhereClause = "ReachCode = '" & Replace(m_sRch, "'", "''") & "'"
            pFeatCur = m_pRtFC.Search(pQF, False)
            GetRoutePolyline = GetGeomFromCur(pFeatCur)

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try

    End Function
    ''' <summary>
    ''' Intersects one event's shape with every other feature in pInArray and appends each new
    ''' non-empty linear overlap to pOutArray, which builds up across calls from
    ''' cmdDrawOverlaps_Click.
    ''' </summary>
    Private Sub GetOverlapFeats(ByVal pInArray As ESRI.ArcGIS.esriSystem.IArray, ByRef pOutArray As IArray, ByVal lInOID As Long, ByVal pInPolyline As IPolyline)

        Dim lId As Long
        Dim pOvlpGeom As IGeometry
        Dim pSms As ISimpleMarkerSymbol
        Dim pTopoOp As ITopologicalOperator
        Dim pFeat As IFeature
        Dim lCount As Long

        Try
            pSms = New SimpleMarkerSymbol
            pTopoOp = pInPolyline

            For lCount = 0 To pInArray.Count - 1
                pFeat = pInArray.Element(lCount)
                ' The feature is skipped by OID, since a line intersected with itself would count
                ' as an overlap.
                lId = pFeat.OID

                ' make sure we are not looking at the input Feature
                If lId <> lInOID Then

                    ' intersect the two lines
                    pOvlpGeom = pTopoOp.Intersect(pFeat.ShapeCopy, esriGeometryDimension.esriGeometry1Dimension)

                    ' if an intersection geom is returned...
                    If Not pOvlpGeom Is Nothing Then

                        ' if the intersection geom is NOT empty....
                        If Not pOvlpGeom.IsEmpty Then

                            ' add it to the Output array if it is not already there
                            If DuplicateGeomInArray(pOvlpGeom, pOutArray) = False Then

                                pOutArray.Add(pOvlpGeom)

                            End If
                        End If
                    End If
                End If
            Next lCount

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try

    End Sub
    ''' <summary>
    ''' Function takes an input geometry and loops through an array of geometries, testing the
    ''' relational operator "Equals" against each element in the array. If the input geometry
    ''' is found to be a duplicate, the function returns TRUE. Function requires no
    ''' top condition on error.
    ''' </summary>
    ''' <param name="pGeom"></param>
    ''' <param name="pArray"></param>
    ''' <returns>True or False</returns>
    ''' <remarks>custom function for use in DORDEZO project
    ''' Date Last Modified: 3/20/09 </remarks>
    Private Function DuplicateGeomInArray(ByVal pGeom As ESRI.ArcGIS.Geometry.IGeometry, ByVal pArray As ESRI.ArcGIS.esriSystem.IArray) As Boolean

        Dim lCount As Long
        Dim pArrayGeom As IGeometry
        Dim pRelOp As IRelationalOperator

        Try

            ' Equality is tested spatially through IRelationalOperator, not by object identity.
            pRelOp = pGeom

            For lCount = 0 To pArray.Count - 1
                pArrayGeom = pArray.Element(lCount)

                If pRelOp.Equals(pArrayGeom) Then
                    DuplicateGeomInArray = True
                    Exit Function
                End If
            Next lCount

            DuplicateGeomInArray = False
        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
            ' On failure the geometry counts as a duplicate, so the caller leaves it out of the
            ' output array.
            DuplicateGeomInArray = True
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            DuplicateGeomInArray = True
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Creates one event feature covering dFromM to dToM on the selected reach, and a matching
    ''' measure-table row for multi-event layers, inside a single editor operation; it returns True
    ''' only when the operation is committed.
    ''' </summary>
    Private Function FillInTheGaps(ByVal dFromM As Double, ByVal dToM As Double) As Boolean

        Dim pSR As ISpatialReference
        Dim pGeoDS As IGeoDataset
        Dim pFeat As IFeature
        Dim pGeoCol As IGeometryCollection
        Dim pPline As IPolyline
        Dim pMaware As IMAware
        Dim pTopo As ITopologicalOperator2
        Dim pRow As IRow

        Dim sRID As String
        Dim sRchSMDate As Date
        Dim bOpStarted As Boolean = False

        Try
            pGeoDS = m_pCurrEvtFlay.FeatureClass
            pSR = pGeoDS.SpatialReference

            ' The new event's shape is the part of the reach's route between the two measures.
            pPline = GetRouteGeom(m_pRtFC, m_sRch, "ReachCode", dFromM, dToM)

            If pPline Is Nothing Then
                MsgBox("No geometry returned for Reachcode: " & m_sRch & "  FMeas: " & dFromM & "   TMeas: " & dToM, MsgBoxStyle.Information, "HEM: Repair Continuous")
                Return False
            End If
            ' The route piece takes on the event layer's spatial reference before it is made
            ' non-M-aware and simplified for storing.
            pPline.SpatialReference = pSR
            pPline.Project(pSR)
            MakeAware(pPline, False, False)
            Simplify(pPline)

            ' The flag is set right after StartOperation so that the handlers abort only an
            ' operation that actually began.
            m_pEditor.StartOperation()
            bOpStarted = True

            pFeat = m_pCurrEvtFlay.FeatureClass.CreateFeature()
            pFeat.Shape = pPline
            sRchSMDate = GetReachSMDate(RouteWorkspace, m_sRch)
            ' A single new GUID supplies the ID, Permanent_Identifier and, through CalcIDValues,
            ' COMID handling, and the measure-table row reuses it, which links the event to that
            ' row.
            sRID = GetNewGuid()

            ' Each attribute is written only if the field exists, so the same code serves event
            ' classes with different schemas.
            If pFeat.Fields.FindField("ReachCode") > -1 Then pFeat.Value(pFeat.Fields.FindField("ReachCode")) = m_sRch
            If pFeat.Fields.FindField("FReachCode") > -1 Then pFeat.Value(pFeat.Fields.FindField("FReachCode")) = m_sRch
            If pFeat.Fields.FindField("TReachCode") > -1 Then pFeat.Value(pFeat.Fields.FindField("TReachCode")) = m_sRch
            If pFeat.Fields.FindField("ReachSMDate") > -1 Then pFeat.Value(pFeat.Fields.FindField("ReachSMDate")) = sRchSMDate
            If pFeat.Fields.FindField("FMeasure") > -1 Then pFeat.Value(pFeat.Fields.FindField("FMeasure")) = dFromM
            If pFeat.Fields.FindField("TMeasure") > -1 Then pFeat.Value(pFeat.Fields.FindField("TMeasure")) = dToM
            If pFeat.Fields.FindField("EventDate") > -1 Then pFeat.Value(pFeat.Fields.FindField("EventDate")) = Now
            If pFeat.Fields.FindField("COMID") > -1 Then CalcIDValues(pFeat, sRID, False)
            If pFeat.Fields.FindField("ID") > -1 Then pFeat.Value(pFeat.Fields.FindField("ID")) = sRID
            If pFeat.Fields.FindField("Permanent_Identifier") > -1 Then pFeat.Value(pFeat.Fields.FindField("Permanent_Identifier")) = sRID
            ' ReachResolution is set to its field default explicitly instead of being left unset.
            If pFeat.Fields.FindField("ReachResolution") > -1 Then pFeat.Value(pFeat.Fields.FindField("ReachResolution")) = pFeat.Fields.Field(pFeat.Fields.FindField("ReachResolution")).DefaultValue
            If pFeat.Fields.FindField("Offset") > -1 Then pFeat.Value(pFeat.Fields.FindField("Offset")) = 0
            ' The source ID is written only when the module asks for it; an empty SrcFeatID stores
            ' null, and otherwise the field keeps whatever CreateFeature gave it.
            If pFeat.Fields.FindField("Source_FeatureID") > -1 Then
                If CalcSrcFeatID = True Then
                    If SrcFeatID = "" Then
                        pFeat.Value(pFeat.Fields.FindField("Source_FeatureID")) = DBNull.Value
                    Else
                        pFeat.Value(pFeat.Fields.FindField("Source_FeatureID")) = SrcFeatID
                    End If
                End If
            End If

            pFeat.Store()

            ' The measure-table row goes in the same operation as the feature, so an abort rolls
            ' back both.
            If m_bSelQCIsMulti Then
                pRow = m_pEditMTab.CreateRow()
                If pRow.Fields.FindField("ReachCode") > -1 Then pRow.Value(pRow.Fields.FindField("ReachCode")) = m_sRch
                If pRow.Fields.FindField("FMeasure") > -1 Then pRow.Value(pRow.Fields.FindField("FMeasure")) = dFromM
                If pRow.Fields.FindField("TMeasure") > -1 Then pRow.Value(pRow.Fields.FindField("TMeasure")) = dToM
                If pRow.Fields.FindField("ReachSMDate") > -1 Then pRow.Value(pRow.Fields.FindField("ReachSMDate")) = sRchSMDate
                If pRow.Fields.FindField("Permanent_Identifier") > -1 Then pRow.Value(pRow.Fields.FindField("Permanent_Identifier")) = sRID

                pRow.Store()
            End If


            ' The event and its measure row become one undo step named "Repair Event".
            m_pEditor.StopOperation("Repair Event")

            pFeat = Nothing
            pPline = Nothing
            pSR = Nothing
            pGeoDS = Nothing

            Return True
        Catch ex As COMException
            If bOpStarted Then m_pEditor.AbortOperation()
            showErrorMessage(True, ex, "COM Error.")
            Return False
        Catch ex As Exception
            If bOpStarted Then m_pEditor.AbortOperation()
            showErrorMessage(True, ex, "HEM Error")
            Return False
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Refills the grid with unrepaired rows from the current error table, filtered by the radio
    ''' buttons and the route-error checkbox.
    ''' </summary>
    Private Sub PopulateErrorDataGrid()

        Dim pRow As IRow
        Dim pQf As IQueryFilter
        Dim pCursor As ICursor

        Try
            pQf = New QueryFilter

            Dim oValue() As Object

            If m_pErrTab Is Nothing Then
                Exit Sub
            End If

            If m_pContCheckWS Is Nothing Then Exit Sub

            ' All filters require REPAIRED = 0, so rows flagged by SetAsRepaired drop out on the
            ' next refill; if no radio is checked, the where clause stays empty and repaired rows
            ' come back.
            If radAll.Checked = True Then
                pQf.WhereClause = "REPAIRED = 0"
            ElseIf radGaps.Checked = True Then
                ' check the checkroutes.
                If chkShowRtErrs.Checked = True Then
                    pQf.WhereClause = "ERROR_TYPE = 'GAPS' AND REPAIRED = 0"
                Else
                    pQf.WhereClause = "ERROR_TYPE = 'GAPS' AND COMMENTS <> 'UNDERLYING ROUTE ERROR' AND REPAIRED = 0"
                End If
            ElseIf radOverlaps.Checked = True Then
                pQf.WhereClause = "ERROR_TYPE = 'OVERLAPS' AND REPAIRED = 0"
            ElseIf radNoEvtData.Checked = True Then
                pQf.WhereClause = "ERROR_TYPE = 'NOEVENTS' AND REPAIRED = 0"
            End If

            pCursor = m_pErrTab.Search(pQf, False)

            Dim lOID As Long
            Dim sRchCode As String
            Dim sErrType As String
            Dim sComments As String

            dgvErrors.ClearSelection()
            dgvErrors.Rows.Clear()

            pRow = pCursor.NextRow

            Do While Not (pRow Is Nothing)

                ' The OID field is read by its actual name, so any OID column name works.
                lOID = pRow.Value(pRow.Fields.FindField(pRow.Table.OIDFieldName))
                ' Appending an empty string turns a null field into "" instead of DBNull.
                sRchCode = pRow.Value(pRow.Fields.FindField("ReachCode")) & ""
                sErrType = pRow.Value(pRow.Fields.FindField("ERROR_TYPE")) & ""
                sComments = pRow.Value(pRow.Fields.FindField("COMMENTS")) & ""

                ' add values to the array 
                oValue = New Object() {lOID, sRchCode, sErrType, sComments}

                dgvErrors.Rows.Add(oValue)

                ' clear the buffer
                Erase oValue
                pRow = pCursor.NextRow
            Loop

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
            ' The search cursor is released explicitly in Finally, so it is freed even when the
            ' loop fails.
            If Not pCursor Is Nothing AndAlso Marshal.IsComObject(pCursor) Then Marshal.ReleaseComObject(pCursor)
        End Try
    End Sub
    ''' <summary>
    ''' Lists the check workspace's error tables as layer names: "Flow_M_err" and "Flow_err" both
    ''' become "Flow".
    ''' </summary>
    Private Sub PopulateEvtDropdown()
        Try
            Dim pDS As IDataset
            Dim pEnumDS As IEnumDataset

            cmbEvtTabs.Items.Clear()

            pEnumDS = m_pContCheckWS.Datasets(esriDatasetType.esriDTTable)
            pEnumDS.Reset()
            pDS = pEnumDS.Next()

            Do While Not pDS Is Nothing
                ' The "_M_err" test comes after the plain "_err" test, so multi tables lose six
                ' characters and single tables four; if both exist for one layer, the same name is
                ' listed twice.
                If Microsoft.VisualBasic.Right(pDS.BrowseName, 4) = "_err" And Not Microsoft.VisualBasic.Right(pDS.BrowseName, 6) = "_M_err" Then
                    cmbEvtTabs.Items.Add(Microsoft.VisualBasic.Left(pDS.BrowseName, Len(pDS.BrowseName) - 4))
                ElseIf Microsoft.VisualBasic.Right(pDS.BrowseName, 6) = "_M_err" Then
                    cmbEvtTabs.Items.Add(Microsoft.VisualBasic.Left(pDS.BrowseName, Len(pDS.BrowseName) - 6))
                End If
                pDS = pEnumDS.Next()
            Loop

            If cmbEvtTabs.Items.Count > 0 Then
                cmbEvtTabs.SelectedIndex = 0
            End If

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Flags the selected error as repaired and drops its row from the grid; any failure is
    ''' swallowed, and because SetAsRepaired rethrows before the Remove call, the row then stays.
    ''' </summary>
    Public Sub RemoveErrFromGrid()

        Try
            ' The module reference is cleared here; cmdManualFix_Click sets it again for the next
            ' manual fix.
            m_frmRepairCont = Nothing
            If dgvErrors.RowCount < 1 Then Exit Sub

            Dim nDgvRow As Long
            nDgvRow = dgvErrors.SelectedRows(0).Index
            SetAsRepaired()
            ' Removing the row changes the selection, so dgvErrors_SelectionChanged reloads the
            ' form fields from whichever row becomes selected.
            dgvErrors.Rows.Remove(dgvErrors.SelectedRows(0))
            dgvErrors.Update()
            ClearSyncElement()
        Catch ex As COMException

        Catch ex As Exception

        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Sets REPAIRED = 1 on the error-table row whose OID was copied from the grid; it does nothing
    ''' when no row matches.
    ''' </summary>
    Public Sub SetAsRepaired()

        Try
            Dim pQF As IQueryFilter
            Dim pCur As ICursor
            Dim pRow As IRow

            pQF = New QueryFilter

            ' The row is looked up by m_lOID, so the grid selection must still match the error
            ' being flagged.
            pQF.WhereClause = m_pErrTab.OIDFieldName & " = " & m_lOID
            pCur = m_pErrTab.Search(pQF, False)

            pRow = pCur.NextRow

            If pRow Is Nothing Then Exit Sub
            pRow.Value(pRow.Fields.FindField("REPAIRED")) = 1
            ' The update is stored directly with Store, not inside an editor operation.
            pRow.Store()

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
            ' After showing the message the error is rethrown, which keeps RemoveErrFromGrid from
            ' deleting the grid row.
            Throw
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            Throw
        Finally

        End Try
    End Sub
#End Region

End Class
