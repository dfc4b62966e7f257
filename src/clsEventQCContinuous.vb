' Checks continuous line events for gaps, overlaps and reaches without events by comparing
' per-reach measure lengths of events with those of routes. OnClick gathers the workspace, its
' owner, the events, the routes and an output folder, then creates a timestamped personal
' geodatabase and text file. Routes go into RouteAsEvt and are condensed per reach into
' UniRtAsEvt. Each chosen event then runs through RunContEventQC, which builds _sum and _err
' tables in ArcObjects and Jet SQL steps that reopen the .mdb by path. m_pAppType picks the host
' branch throughout, and m_pSumTxt must be set before anything is logged.
Option Explicit On

Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcCatalog
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto


''' <summary>
''' The three GUID constants declared below are passed to ComClass as the class, interface and
''' events identities, so changing any of them gives the command a different COM identity.
''' </summary>
<ComClass(clsEventQCContinuous.ClassId, clsEventQCContinuous.InterfaceId, clsEventQCContinuous.EventsId)> _
Public Class clsEventQCContinuous
    Inherits BaseCommand

#Region "class Members"
    ''' <summary>
    ''' Host application stored by OnCreate. Enabled returns False while it is Nothing, and every
    ''' method that reads Document or hWnd depends on it being set.
    ''' </summary>
    Private m_pApp As IApplication
    ''' <summary>
    ''' Holds "ArcMap" or "ArcCatalog" as set by OnCreate, and stays Nothing for any other host.
    ''' With Nothing, OnClick finds no workspace and returns at the owner lookup, before any dialog
    ''' or output.
    ''' </summary>
    Private m_pAppType As String
    ''' <summary>
    ''' Full path of this run's summary text file, assigned in OnClick from CreateSummaryTextFile.
    ''' Every logging call in the class appends to this path, except RunContinuousEvtQC, which takes
    ''' its own path argument.
    ''' </summary>
    Private m_pSumTxt As String

#End Region

#Region "COM GUIDs"
    Public Const ClassId As String = "9710FA4F-71D1-4c8c-A533-B3557CBF5B8C"
    Public Const InterfaceId As String = "4B8FC9A8-8A62-4679-A424-C7B7EBE37ABB"
    Public Const EventsId As String = "513E42A4-68B7-427e-A54A-1F1A92C4280E"
#End Region

#Region "Class Constructor"
    ''' <summary>
    ''' Sets the command's category, caption, tooltip and id, then loads the button image from an
    ''' embedded bitmap resource.
    ''' </summary>
    Public Sub New()
        'Class constructor
        MyBase.m_category = "PNW HEM Tools" 'localizable text
        MyBase.m_caption = "Check Continuous Events" 'localizable text
        MyBase.m_message = "Check Continuous Events"
        MyBase.m_toolTip = "Check Continuous Events"
        MyBase.m_name = "clsEventQCContinous" 'unique id, non-localizable (e.g. "MyCategory_ArcMapCommand")

        Try
            Dim assembly As System.Reflection.Assembly
            ' The bitmap is looked up in the assembly that contains clsToolEventTableManager, so
            ' the resource name below must exist in that assembly.
            assembly = System.Reflection.Assembly.GetAssembly(GetType(clsToolEventTableManager))

            Dim iStream As System.IO.Stream
            ' When the resource is absent the stream is Nothing, and the Bitmap constructor throws
            ' ArgumentNullException, a subclass of ArgumentException. The Catch below then leaves
            ' the command with no image instead of failing construction.
            iStream = assembly.GetManifestResourceStream("DORDEZO.imgEventQCContinuous.bmp")
            m_bitmap = New System.Drawing.Bitmap(iStream)

        Catch ex As System.ArgumentException
            m_bitmap = Nothing
        End Try
    End Sub

#End Region

#Region "Class Implementation"

    ''' <summary>
    ''' Keeps the hook only if it is an IApplication. A Nothing or other hook leaves m_pApp unset,
    ''' which keeps the command disabled through Enabled.
    ''' </summary>
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook Is Nothing Then Exit Sub
        If TypeOf hook Is IApplication Then
            m_pApp = CType(hook, IApplication)
            If TypeOf m_pApp Is IMxApplication Then
                m_pAppType = "ArcMap"
            ElseIf TypeOf m_pApp Is IGxApplication Then
                m_pAppType = "ArcCatalog"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs the whole check in a fixed order: resolve the workspace (and version), find the owner,
    ''' list candidate events, ask for events, routes and output folder, select events in ArcMap,
    ''' create outputs, export routes, then QC each event. Every early Return leaves whatever was
    ''' already created on disk. Any exception resets the wait cursor and reports through
    ''' showErrorMessage.
    ''' </summary>
    Public Overrides Sub OnClick()
        Dim pFWS As IFeatureWorkspace
        Dim pApp As IGxApplication, pObject As IGxObject, pGxDatabase As IGxDatabase
        Dim pWS As IWorkspace, pQCWS As IWorkspace
        Dim pTable As ITable, pQCTab As ITable, pUntRteTable As ITable
        Dim pDataset As IDataset, pDataset2 As IDataset, pDS As IDataset, pDS1 As IDataset, pDS2 As IDataset
        Dim pEvtFCCol As Collection, pEvtFCDlg As frmSelEventTabs
        Dim pFolderDlg As System.Windows.Forms.FolderBrowserDialog
        Dim pLayers As IEnumLayer, pFeatLayer As IFeatureLayer, pStdAloneTable As IStandaloneTable
        Dim pMxDoc As IMxDocument, pMap As IMap, pUID As ESRI.ArcGIS.esriSystem.UID
        Dim pCursor As ICursor, pQFilter As IQueryFilter, pRow As IRow
        Dim pRtFC As IFeatureClass, bReturn As Boolean, dtBeg As Date
        Dim strDateTime As String, sCreFCname As String, sWSPath As String, sDefPath As String
        Dim sEvtType As String, sEvtName As String, sOwner As String
        Dim pDBCInfo As IDatabaseConnectionInfo, pSQLSyntax As ISQLSyntax
        Dim sTableName As String, sDbName As String, sFCName As String
        Dim lngCnt As Integer

        Try
            pWS = Nothing

            'Makes application object available throughout mdlShared because
            'it uses the 'Friend' access modifier.
            pUID = New UID
            ' The same UID value is used by GetRtSubset and FindSelSet. Layers enumerated with it
            ' are cast to IFeatureLayer in every loop below.
            pUID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}"
            GetHEMApp = m_pApp

            If m_pAppType = "ArcCatalog" Then
                pApp = CType(m_pApp, IGxApplication)
                ' In ArcCatalog only a database object selected in the catalog tree is accepted;
                ' anything else stops with a message.
                pObject = pApp.SelectedObject
                If TypeOf pObject Is IGxDatabase Then
                    pGxDatabase = CType(pObject, IGxDatabase)
                    pWS = pGxDatabase.Workspace
                Else
                    MsgBox("Must select a database.", MsgBoxStyle.Information, "HEM Event QC")
                    Return
                End If

                ' An enterprise workspace must be versioned. The user picks one version, and pWS
                ' is replaced by that version's workspace, so every later read of events, owner
                ' and HEM_EVENT_TABLES goes through the chosen version.
                If pWS.Type = esriWorkspaceType.esriRemoteDatabaseWorkspace Then
                    If Not TypeOf pWS Is IVersionedWorkspace Then
                        MsgBox("Workspace is not versioned.", MsgBoxStyle.Information, "HEM Event QC")
                        Return
                    Else
                        Dim pEvtWSList_Ver As Collection
                        Dim pVerWS As IVersionedWorkspace, pVersions As IEnumVersionInfo
                        Dim pEvtFCVerDlg As frmSelEventTabs, pVerInfo As IVersionInfo, sVerName As String

                        pEvtWSList_Ver = New Collection
                        pVerWS = CType(pWS, IVersionedWorkspace)
                        pVersions = pVerWS.Versions
                        pVersions.Reset()
                        pVerInfo = pVersions.Next
                        ' Gathers every version name the versioned workspace reports, in
                        ' enumeration order, as the list shown in the picker.
                        Do Until pVerInfo Is Nothing
                            pEvtWSList_Ver.Add(pVerInfo.VersionName)
                            pVerInfo = pVersions.Next()
                        Loop

                        ' The event-selection form is reused as a version picker. With
                        ' SelectionMode.One and the select-all and clear-all buttons disabled, at
                        ' most one version can come back.
                        pEvtFCVerDlg = New frmSelEventTabs(pEvtWSList_Ver, "Select Version to QC")
                        pEvtFCVerDlg.clstEvtFC.Items.Clear()
                        pEvtFCVerDlg.cmdSelectAll.Enabled = False
                        pEvtFCVerDlg.cmdClearAll.Enabled = False
                        pEvtFCVerDlg.clstEvtFC.SelectionMode = SelectionMode.One

                        ' m_EvtFCCollection is cleared to Nothing before the dialog, so Nothing
                        ' afterwards means no choice was made. Item(1) is the first entry because
                        ' VB Collection indexes start at 1.
                        m_EvtFCCollection = Nothing
                        pEvtFCVerDlg.ShowDialog()
                        If m_EvtFCCollection Is Nothing Then
                            Return
                        Else
                            sVerName = CStr(m_EvtFCCollection.Item(1))
                            pWS = CType(pVerWS.FindVersion(sVerName), IWorkspace)
                            pVerWS = Nothing
                            pVersions = Nothing
                            pVerInfo = Nothing
                            pEvtFCVerDlg = Nothing
                            pEvtWSList_Ver = Nothing
                        End If
                    End If
                End If

            ElseIf m_pAppType = "ArcMap" Then
                ' In ArcMap the workspace must be the item currently selected in the Table of
                ' Contents. The focus map is kept for the layer scans below.
                pMxDoc = CType(m_pApp.Document, IMxDocument)
                pMap = pMxDoc.FocusMap
                Dim oSelItem As Object = pMxDoc.SelectedItem
                If TypeOf oSelItem Is IWorkspace Then
                    pWS = CType(oSelItem, IWorkspace)
                Else
                    MsgBox("Must select a workspace from the Table of Contents.", MsgBoxStyle.Information, "HEM Event QC")
                    Return
                End If
            End If

            sEvtType = ""
            pEvtFCCol = New Collection
            pQFilter = New QueryFilter
            ' pFWS points at the event workspace here and is later reassigned to the scratch
            ' database, where the QC tables are created.
            pFWS = CType(pWS, IFeatureWorkspace)
            sOwner = ""

            'Find the owner of the event tables
            If m_pAppType = "ArcCatalog" Then
                If TypeOf pWS Is IRemoteDatabaseWorkspace Then
                    pDBCInfo = CType(pWS, IDatabaseConnectionInfo)
                    sOwner = pDBCInfo.ConnectedUser
                Else
                    sOwner = ""
                End If
            ElseIf m_pAppType = "ArcMap" Then
                If TypeOf pWS Is IRemoteDatabaseWorkspace Then
                    ' In ArcMap with a remote workspace, the first valid feature layer whose
                    ' dataset's workspace is pWS decides the owner. pDataset from that layer is
                    ' kept for the parse below.
                    pLayers = pMap.Layers(pUID, True)
                    pLayers.Reset()
                    pFeatLayer = CType(pLayers.Next, IFeatureLayer)
                    Do Until pFeatLayer Is Nothing
                        If pFeatLayer.Valid Then
                            pDataset = CType(pFeatLayer.FeatureClass, IDataset)
                            If pDataset.Workspace Is pWS Then Exit Do
                        End If
                        pFeatLayer = CType(pLayers.Next, IFeatureLayer)
                    Loop

                    If pFeatLayer Is Nothing Then
                        ' no layer in this workspace, so use the connected user as the owner
                        pDBCInfo = CType(pWS, IDatabaseConnectionInfo)
                        sOwner = pDBCInfo.ConnectedUser
                    Else
                        ' ParseTableName splits a qualified name such as DB.OWNER.TABLE into its
                        ' parts and writes the owner part into sOwner, so the owner comes from how
                        ' the layer's table is actually named.
                        pSQLSyntax = CType(pDataset.Workspace, ISQLSyntax)
                        sTableName = pDataset.Name
                        sDbName = ""
                        sFCName = ""
                        pSQLSyntax.ParseTableName(sTableName, sDbName, sOwner, sFCName)
                    End If
                Else
                    sOwner = ""
                End If
            Else
                Return
            End If

            ' HEM_EVENT_TABLES lists the event tables of the workspace; without it there is
            ' nothing to check, so the run stops before any output exists.
            pTable = GetTableByName2("HEM_EVENT_TABLES", pWS, sOwner, False)
            If pTable Is Nothing Then
                MsgBox("No HEM_EVENT_TABLES found for this workspace.", MsgBoxStyle.Critical, "HEM Event QC")
                Return
            End If

            'List the continuous line events
            pQFilter.WhereClause = "CONTINUOUS_YN = 'Y'"
            pCursor = pTable.Search(pQFilter, False)
            pRow = pCursor.NextRow
            Do Until pRow Is Nothing
                sEvtType = CStr(pRow.Value(pRow.Fields.FindField("EVENT_TYPE")))
                sEvtName = CStr(pRow.Value(pRow.Fields.FindField("EVENT_NAME")))
                If UCase(sEvtType) = "LINE" Then
                    ' In ArcMap an event is offered only if a valid layer in the map has a cleaned
                    ' alias equal to EVENT_NAME. A multi-event layer also needs its <BrowseName>_M
                    ' stand-alone table in the map. Each matching layer adds the name once, so two
                    ' matching layers add it twice.
                    If m_pAppType = "ArcMap" Then
                        pLayers = pMap.Layers(pUID, True)
                        pLayers.Reset()
                        pFeatLayer = CType(pLayers.Next, IFeatureLayer)
                        If Not pFeatLayer Is Nothing Then
                            Do Until pFeatLayer Is Nothing
                                ' The empty Then branch skips layers whose data source is broken,
                                ' since their FeatureClass cannot be read.
                                If Not pFeatLayer.Valid Then
                                ElseIf IsMultiEvent(pFeatLayer.FeatureClass) Then
                                    pDS = CType(pFeatLayer.FeatureClass, IDataset)
                                    pStdAloneTable = GetSATByName(pDS.BrowseName & "_M", pMap)
                                    If Not pStdAloneTable Is Nothing Then
                                        If UCase(CleanUpTabName(pFeatLayer.FeatureClass.AliasName)) = UCase(sEvtName) Then
                                            pFeatLayer.Selectable = True
                                            pEvtFCCol.Add(sEvtName)
                                        End If
                                    End If
                                Else
                                    If UCase(CleanUpTabName(pFeatLayer.FeatureClass.AliasName)) = UCase(sEvtName) Then
                                        pFeatLayer.Selectable = True
                                        pEvtFCCol.Add(sEvtName)
                                    End If
                                End If
                                pFeatLayer = CType(pLayers.Next, IFeatureLayer)
                            Loop
                        End If
                    Else
                        ' ArcCatalog has no map to check against, so every continuous LINE event
                        ' in the registry is offered.
                        pEvtFCCol.Add(sEvtName)
                    End If
                End If
                pRow = pCursor.NextRow
            Loop

            ' The same form now allows several choices. Its result is read back from
            ' m_EvtFCCollection: Nothing or an empty collection means cancel and stops the run.
            pEvtFCDlg = New frmSelEventTabs(pEvtFCCol, "Select Event Featureclasses for Continuous Event QC:")
            If Not m_EvtFCCollection Is Nothing Then m_EvtFCCollection.Clear()
            pEvtFCDlg.ShowDialog()
            pEvtFCCol = m_EvtFCCollection
            If pEvtFCCol Is Nothing Then Return
            If pEvtFCCol.Count <= 0 Then Return
            pEvtFCDlg = Nothing

            pFolderDlg = New System.Windows.Forms.FolderBrowserDialog
            ' Routes come from a dialog in ArcCatalog or from the Table of Contents in ArcMap. An
            ' empty route featureclass stops the run, since there would be no reach lengths to
            ' compare.
            pRtFC = GetRouteFC()
            If pRtFC Is Nothing Then Return
            If pRtFC.FeatureCount(Nothing) = 0 Then
                MsgBox("No rows in selected Flowline dataset. Check Continuous will not be run.", MsgBoxStyle.Information, "HEM: Check Continuous")
                Return
            End If

            'Default output folder is the folder of the event workspace
            sDefPath = ""
            ' The default output folder is derived only for local workspaces. A directory
            ' workspace uses its own path; a file database has its "\<dataset name>" segment
            ' removed from the path to give its containing folder.
            If pWS.Type <> esriWorkspaceType.esriRemoteDatabaseWorkspace Then
                If pWS.IsDirectory Then
                    sDefPath = pWS.PathName
                Else
                    pDataset2 = CType(pWS, IDataset)
                    sDefPath = pWS.PathName
                    sDefPath = Replace(sDefPath, "\" & pDataset2.Name, "")
                End If
            End If

            With pFolderDlg
                .RootFolder = Environment.SpecialFolder.Desktop
                ' SelectedPath is set only when the folder exists. Remote workspaces leave
                ' sDefPath empty, so the dialog opens at the Desktop root.
                If Directory.Exists(sDefPath) Then .SelectedPath = sDefPath
                .Description = "Select Directory for HEM QC Output"
                If .ShowDialog() = DialogResult.OK Then
                    sWSPath = .SelectedPath
                Else
                    Return
                End If
            End With

            ' Set the hour glass cursor
            System.Windows.Forms.Application.DoEvents()
            dtBeg = Now
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            'Only query by geometry if this is ArcMap
            bReturn = False
            ' Event selection by route reach codes happens only in ArcMap. A False result (no
            ' route layer, too many selected routes, missing _M table, or an error) stops the run
            ' before any output is created.
            If m_pAppType = "ArcMap" Then
                bReturn = SelectEvtsByLoc(pRtFC, pEvtFCCol, pWS)
                If bReturn = False Then Return
            End If

            'create all the output tables
            strDateTime = Format(Now(), "yyMMddHHmmss")
            ' The timestamp makes the names unique per second and shared between the database and
            ' the text file, HEMContEvtQC_<yyMMddHHmmss>.mdb and .txt.
            sCreFCname = "HEMContEvtQC_" & strDateTime

            ' CreateScratchWS makes <folder>\HEMContEvtQC_<timestamp>.mdb. From here pFWS refers
            ' to that database, so the QC tables below are created in it.
            pFWS = CType(CreateScratchWS(sWSPath, sCreFCname), IFeatureWorkspace)

            'CREATE THE SUMMARY TEXT FILE
            m_pSumTxt = CreateSummaryTextFile(sWSPath, strDateTime)
            ' CreateSummaryTextFile returns Nothing on failure, and in VB Nothing compares equal
            ' to "", so this also catches that case. The already-created .mdb is left in place.
            If m_pSumTxt = "" Then Return

            ' Order matters: RouteAsEvt must be created and filled first, because ExportToEvtQC's
            ' ROUTE branch ends by building UniRtAsEvt from it through SummRtsViaSQL. Only after
            ' that can UniRtAsEvt be registered and indexed.
            pQCTab = CreateQCEvtTab(pFWS, "RouteAsEvt")
            ExportToEvtQC(pRtFC, pQCTab, sWSPath & "\" & sCreFCname, "ROUTE")
            ' CalcMDiff works through Jet SQL on the .mdb path, so it sees the rows only after
            ' ExportToEvtQC has flushed its insert cursor.
            CalcMDiff("RouteAsEvt", sWSPath & "\" & sCreFCname & ".mdb")

            ' UniRtAsEvt was created by SQL, so it is registered with an ObjectID field before
            ' use. If it cannot be opened, the run stops here.
            pUntRteTable = RegisterNewTable(sWSPath & "\" & sCreFCname & ".mdb", "UniRtAsEvt")
            If pUntRteTable Is Nothing Then Return
            pDS2 = CType(pUntRteTable, IDataset)
            ' pQCWS is the scratch database as opened by RegisterNewTable. RunContEventQC creates
            ' every event table through it and uses its PathName for the SQL steps.
            pQCWS = pDS2.Workspace

            ' Unique=0 asks for a unique index on ReachCode. That holds here because UniRtAsEvt
            ' has one row per reach from its GROUP BY.
            BuildIndexes(pUntRteTable, 0)
            pDS1 = CType(pRtFC, IDataset)
            AddToSummaryTextFile("", m_pSumTxt)
            AddToSummaryTextFile("ROUTE FEATURECLASS FOR QC: ", m_pSumTxt)
            AddToSummaryTextFile(vbTab & pDS1.Workspace.PathName & "  " & pDS1.BrowseName, m_pSumTxt)
            pDS1 = Nothing
            ' The event workspace path is logged only when the workspace reports one.
            If pWS.PathName <> "" Then
                AddToSummaryTextFile("", m_pSumTxt)
                AddToSummaryTextFile("EVENT WORKSPACE FOR QC: ", m_pSumTxt)
                AddToSummaryTextFile(vbTab & pWS.PathName, m_pSumTxt)
            End If
            AddToSummaryTextFile("", m_pSumTxt)
            AddToSummaryTextFile("EVENT FEATURECLASSES FOR QC: ", m_pSumTxt)
            For lngCnt = 1 To pEvtFCCol.Count
                AddToSummaryTextFile(vbTab & pEvtFCCol.Item(lngCnt), m_pSumTxt)
            Next
            AddToSummaryTextFile("", m_pSumTxt)
            AddToSummaryTextFile("", m_pSumTxt)

            ' Each chosen event is bracketed by START and FINISHED banners. RunContEventQC catches
            ' its own errors, so a failure on one event is reported and the loop goes on to the
            ' next.
            For lngCnt = 1 To pEvtFCCol.Count
                AddToSummaryTextFile("----------------------------------------------------------------------------", m_pSumTxt)
                AddToSummaryTextFile("START GAP/OVERLAP QC FOR: " & pEvtFCCol.Item(lngCnt) & "  " & Now, m_pSumTxt)
                AddToSummaryTextFile("", m_pSumTxt)
                RunContEventQC(CStr(pEvtFCCol.Item(lngCnt)), pWS, pQCWS)
                AddToSummaryTextFile("", m_pSumTxt)
                AddToSummaryTextFile("FINISHED GAP/OVERLAP QC FOR: " & pEvtFCCol.Item(lngCnt) & "  " & Now, m_pSumTxt)
                AddToSummaryTextFile("----------------------------------------------------------------------------", m_pSumTxt)
                AddToSummaryTextFile("", m_pSumTxt)
                AddToSummaryTextFile("", m_pSumTxt)
            Next

            ' Elapsed time is whole seconds divided by 60 and rounded to two places; for example,
            ' 150 seconds is logged as 2.5 minutes.
            AddToSummaryTextFile("Total Time: " & Math.Round((DateDiff(DateInterval.Second, dtBeg, Now()) / 60), 2) & " Minutes", m_pSumTxt)

            ' Return the cursor to the arrow
            System.Windows.Forms.Cursor.Current = Cursors.Default
            MsgBox("Finished Continuous Event QC Routine." & vbNewLine & _
                    "Output textfile: " & m_pSumTxt & vbNewLine & _
                    "Output database: " & sWSPath & "\" & sCreFCname & ".mdb" & vbNewLine & _
                    "Total Time:  " & Math.Round((DateDiff(DateInterval.Second, dtBeg, Now()) / 60), 2) & " Minutes", MsgBoxStyle.Information, "HEM Continuous Event QC")

            ' Dropping the references and calling GC.Collect lets the runtime release the COM
            ' objects, including the workspaces holding the .mdb, sooner than normal collection
            ' would.
            pCursor = Nothing
            pRtFC = Nothing
            pQCWS = Nothing
            pDS2 = Nothing
            pUntRteTable = Nothing
            pQCTab = Nothing
            pTable = Nothing
            pFWS = Nothing
            pQFilter = Nothing
            pRow = Nothing
            pEvtFCCol = Nothing
            pApp = Nothing
            pObject = Nothing
            pGxDatabase = Nothing
            pMxDoc = Nothing
            pMap = Nothing
            pFeatLayer = Nothing
            pWS = Nothing
            pLayers = Nothing
            pUID = Nothing

            GC.Collect()

        Catch pCOMEx As COMException
            ' The wait cursor is reset before the message so it does not stay on after a failure.
            System.Windows.Forms.Cursor.Current = Cursors.Default
            showErrorMessage(True, pCOMEx, "COM Error.")
        Catch pEx As Exception
            System.Windows.Forms.Cursor.Current = Cursors.Default
            showErrorMessage(True, pEx, "HEM Error")
        End Try
    End Sub

#Region "Function: SelectEvtsByLoc"
    ''' <summary>
    ''' Selects events by reach code, not by geometry. The routes from GetRtSubset go into a set;
    ''' for each chosen event an in-memory one-to-many relationship from route ReachCode to event
    ''' REACHCODE yields the related event rows. Those rows replace the selection of the event's
    ''' layer, or of its _M stand-alone table for multi-events, which ExportToEvtQC later exports.
    ''' Returns False on any failure, which stops OnClick.
    ''' </summary>
    Private Function SelectEvtsByLoc(ByVal pRtFC As IFeatureClass, ByVal pEvtColl As Collection, ByVal pEvtWS As IWorkspace) As Boolean
        ' Summary:
        '     Selects the events that are related to the selected routes by ReachCode.

        Dim sEvtName As String
        Dim pFeatClass As IFeatureClass
        Dim pDS As IDataset
        Dim pSpatialFilter As ISpatialFilter
        Dim pGeoColl As IGeometryCollection
        Dim pFeat As IFeature, pRTCur As IFeatureCursor, pRow As IRow
        Dim pMap As IMap, pFeatSel2 As IFeatureSelection
        Dim pMRClassFact As IMemoryRelationshipClassFactory
        Dim pRelClass As IRelationshipClass, pEvtFeatSelSet As ISet
        Dim pMxDoc As IMxDocument, pStdAloneTable As IStandaloneTable
        Dim pEvtRTs As ISet, pSelSetEvtTab As ITableSelection

        Try
            pSpatialFilter = New SpatialFilter
            pGeoColl = New GeometryBag

            pMxDoc = CType(m_pApp.Document, IMxDocument)
            pMap = pMxDoc.FocusMap
            pMRClassFact = New MemoryRelationshipClassFactory

            pEvtFeatSelSet = New SetClass
            ' GetRtSubset also widens the route selection to every feature sharing a selected
            ' reach code. It returns Nothing when no route layer matches or when 4000 or more
            ' routes are selected.
            pRTCur = GetRtSubset(pRtFC)
            If pRTCur Is Nothing Then
                Return False
            Else
                pFeat = pRTCur.NextFeature
                Do Until pFeat Is Nothing
                    pEvtFeatSelSet.Add(pFeat)
                    pFeat = pRTCur.NextFeature
                Loop
                ' The set is rewound so that GetObjectsRelatedToObjectSet reads it from the first
                ' route.
                pEvtFeatSelSet.Reset()

                For lngCnt As Integer = 1 To pEvtColl.Count

                    sEvtName = CStr(pEvtColl.Item(lngCnt))
                    pFeatClass = GetFCByName(sEvtName, pEvtWS)
                    pDS = CType(pFeatClass, IDataset)

                    If IsMultiEvent(pFeatClass) = True Then
                        ' A multi-event keeps its rows in the <BrowseName>_M stand-alone table, so
                        ' the relationship targets that table, and a table missing from the map
                        ' stops the whole selection.
                        pStdAloneTable = GetSATByName(pDS.BrowseName & "_M", pMap)
                        If pStdAloneTable Is Nothing Then
                            Return False
                        Else
                            sEvtName = pStdAloneTable.Name

                            'Need to set up the relationship class for the join between route
                            'and event feature class
                            pRelClass = pMRClassFact.Open("Route2Event", pRtFC, "ReachCode", CType(pStdAloneTable.Table, IObjectClass), "REACHCODE", "forward", "backward", esriRelCardinality.esriRelCardinalityOneToMany)
                            pEvtRTs = pRelClass.GetObjectsRelatedToObjectSet(pEvtFeatSelSet)

                            ' When no events relate to the routes, the existing selection of that
                            ' layer or table is left as it was, and ExportToEvtQC exports that
                            ' selection.
                            If pEvtRTs.Count <= 0 Then
                                'Do nothing
                            Else
                                pEvtRTs.Reset()
                                pSelSetEvtTab = CType(pStdAloneTable, ITableSelection)
                                ' The selection is cleared and refreshed, then rebuilt row by row
                                ' and refreshed again, so the map shows exactly the related rows.
                                pSelSetEvtTab.Clear()
                                pSelSetEvtTab.SelectionChanged()
                                pRow = CType(pEvtRTs.Next, IRow)
                                Do Until pRow Is Nothing
                                    pSelSetEvtTab.AddRow(pRow)
                                    pRow = CType(pEvtRTs.Next, IRow)
                                Loop
                                pSelSetEvtTab.SelectionChanged()
                            End If
                        End If
                    Else

                        'Need to set up the relationship class for the join between route
                        'and event feature class
                        pRelClass = pMRClassFact.Open("Route2Event", pRtFC, "REACHCODE", pFeatClass, "REACHCODE", "forward", "backward", esriRelCardinality.esriRelCardinalityOneToMany)
                        pEvtRTs = pRelClass.GetObjectsRelatedToObjectSet(pEvtFeatSelSet)

                        If pEvtRTs.Count <= 0 Then
                            'Do nothing
                        Else
                            pEvtRTs.Reset()
                            ' FindSelSet finds the layer by cleaned alias. If none matches it
                            ' returns Nothing, Clear then throws, and the Catch below reports it
                            ' and returns False.
                            pFeatSel2 = CType(FindSelSet(sEvtName), IFeatureSelection)
                            pFeatSel2.Clear()
                            pFeatSel2.SelectionChanged()
                            pFeat = CType(pEvtRTs.Next, IFeature)
                            Do Until pFeat Is Nothing
                                pFeatSel2.Add(pFeat)
                                pFeat = CType(pEvtRTs.Next, IFeature)
                            Loop
                            pFeatSel2.SelectionChanged()
                        End If
                    End If
                Next

                Return True
            End If

        Catch pCOMEx As COMException
            showErrorMessage(True, pCOMEx, "COM Error.")
            Return False
        Catch pEx As Exception
            showErrorMessage(True, pEx, "HEM Error")
            Return False
        End Try
    End Function

#End Region
    'end function

#Region "Function: GetRouteFC"
    ''' <summary>
    ''' Returns the route featureclass, or Nothing on cancel, when none is found, or on error, and
    ''' OnClick stops on Nothing.
    ''' </summary>
    Private Function GetRouteFC() As IFeatureClass
        ' Summary:
        '     Gets the route featureclass to check, from a dialog in ArcCatalog
        '     or from the Table of Contents in ArcMap.

        Dim pDialog As IGxDialog, pEnumGx As IEnumGxObject, pGxObj As IGxObject
        Dim pObjFilter As IGxObjectFilter, pGxDataset As IGxDataset, pDs As IDataset
        Dim pFeatClass As IFeatureClass
        Dim pFolderDlg As FolderBrowserDialog

        Try
            pFeatClass = Nothing

            pDialog = New GxDialog
            pObjFilter = New GxFilterRoute
            pFolderDlg = New System.Windows.Forms.FolderBrowserDialog
            If m_pAppType = "ArcCatalog" Then
                'Get the route featureclass for the HEM QC export
                pDialog.ObjectFilter = pObjFilter
                pDialog.Title = "Select Route Featureclass for HEM Continuous Event QC"
                pDialog.Name = "HEM Continuous Event QC"
                pDialog.AllowMultiSelect = False
                ' DoModalOpen returns True on OK and fills pEnumGx. Only the first selected object
                ' is taken, since multiple selection is turned off.
                If pDialog.DoModalOpen(0, pEnumGx) = True Then pGxObj = pEnumGx.Next
                If pGxObj Is Nothing Then Return Nothing
                pGxDataset = CType(pGxObj, IGxDataset)
                pDs = pGxDataset.Dataset
                pFeatClass = CType(pDs, IFeatureClass)

            ElseIf m_pAppType = "ArcMap" Then
                ' In ArcMap the route class is taken from the Table of Contents through
                ' GetFCFromTOC with "ROUTE". No dialog is shown, so the route layer must already
                ' be in the map.
                pFeatClass = GetFCFromTOC("ROUTE", "", m_pApp)

                If pFeatClass Is Nothing Then
                    MsgBox("No Route featureclass found in the current Table of Contents.", MsgBoxStyle.Information, "HEM Error")
                    Return Nothing
                End If
            End If

            If pFeatClass Is Nothing Then Return Nothing
            Return pFeatClass

        Catch pCOMEx As COMException
            showErrorMessage(True, pCOMEx, "COM Error.")
            Return Nothing
        Catch pEx As Exception
            showErrorMessage(True, pEx, "HEM Error")
            Return Nothing
        End Try
    End Function

#End Region
    'end function

#Region "Sub: RunContEventQC"
    ''' <summary>
    ''' QC pipeline for one event: copy events into a QC table, compute lengths, summarise per reach
    ''' into &lt;name&gt;_sum, create &lt;name&gt;_err, find errors by comparing with UniRtAsEvt,
    ''' then add source feature ids to overlap rows. Each step depends on the table the one before
    ''' it made, so keep this order.
    ''' </summary>
    Private Sub RunContEventQC(ByVal pEvtFCName As String, ByVal pEvtWS As IWorkspace, ByVal pQCWS As IWorkspace)
        Dim pFeatClass As IFeatureClass
        Dim pTable As ITable, pTab As ITable
        Dim bIsMultiEvent As Boolean, sEvtTabName As String
        Dim pFeatWS As IFeatureWorkspace, pSQLSyntax As ISQLSyntax
        Dim sTabName As String, sOwner As String
        Dim sDBName As String, sFeatWSName As String, pDS As IDataset

        Try
            pFeatWS = CType(pEvtWS, IFeatureWorkspace)
            pFeatClass = GetFCByName(pEvtFCName, pEvtWS)
            ' A name that GetFCByName cannot resolve is skipped silently, with nothing written to
            ' the summary.
            If pFeatClass Is Nothing Then Exit Sub

            ' An event class with no features gets one summary line and no QC tables.
            If pFeatClass.FeatureCount(Nothing) = 0 Then
                AddToSummaryTextFile(vbTab & "*** No features in event featureclass: " & pEvtFCName, m_pSumTxt)
                Exit Sub
            Else
                bIsMultiEvent = IsMultiEvent(pFeatClass)
                ' For a multi-event, rows come from the <alias>_M table, located with the owner
                ' parsed from the class's qualified name. The QC table then carries the _M suffix
                ' too.
                If bIsMultiEvent = True Then
                    pDS = CType(pFeatClass, IDataset)
                    pSQLSyntax = CType(pDS.Workspace, ISQLSyntax)

                    sTabName = pDS.Name
                    sOwner = ""
                    sDBName = ""
                    sFeatWSName = ""
                    pSQLSyntax.ParseTableName(sTabName, sDBName, sOwner, sFeatWSName)
                    pTable = GetTableByName2(pFeatClass.AliasName & "_M", pEvtWS, sOwner, False)
                    sEvtTabName = pFeatClass.AliasName & "_M"
                Else
                    pTable = CType(pFeatClass, ITable)
                    sEvtTabName = pFeatClass.AliasName
                End If
                ' CleanUpTabName drops up to two dotted prefixes, so a qualified name such as
                ' DB.OWNER.NAME becomes NAME before being used as an Access table name.
                sEvtTabName = CleanUpTabName(sEvtTabName)
                pTab = CreateQCEvtTab(CType(pQCWS, IFeatureWorkspace), sEvtTabName)

                ' Unique=1 gives a non-unique ReachCode index, since an event table holds many
                ' rows per reach. The index is built before rows are inserted.
                BuildIndexes(pTab, 1)
                ExportToEvtQC(CType(pTable, IObjectClass), pTab, pQCWS.PathName, "EVENT")

                ' RegisterNewTable compacts the .mdb before registering. The compaction runs on
                ' every call, including the one for the _sum table below.
                RegisterNewTable(pQCWS.PathName, sEvtTabName)
                CalcMDiff(sEvtTabName, pQCWS.PathName)
                ' The _sum table holds one row per reach with the lowest F_MEAS, the highest
                ' T_MEAS and the summed MDIFF. FindContErrors compares it with UniRtAsEvt.
                CreateEvtSumTab(sEvtTabName, pQCWS.PathName)
                RegisterNewTable(pQCWS.PathName, sEvtTabName & "_sum")
                ' The _err table must exist before FindContErrors, because every error row is
                ' inserted into it through UpdateErrTab.
                CreateEvtErrTab(sEvtTabName, pQCWS.PathName)
                FindContErrors(pQCWS.PathName, sEvtTabName & "_sum")
                ' Overlap rows are written by FindContErrors with no comment. This pass then fills
                ' their SrcFeatIds and writes their summary lines.
                PopulateSrcFeatID(CType(pQCWS, IFeatureWorkspace), sEvtTabName)
                AddToSummaryTextFile("", m_pSumTxt)
            End If

        Catch pCOMEx As COMException
            showErrorMessage(True, pCOMEx, "COM Error.")
        Catch pEx As Exception
            showErrorMessage(True, pEx, "HEM Error")
        End Try
    End Sub

#End Region
    'end function    
#Region "Sub: CreateErrTab"
    ''' <summary>
    ''' Builds the &lt;name&gt;_err table in the .mdb at the given path. FieldCount is set to 7
    ''' before the fields are assigned because Field(i) is set by index from 0 to 6.
    ''' </summary>
    Private Sub CreateEvtErrTab(ByVal pTabName As String, ByVal pMDBPath As String)
        Dim pFeatWS As IFeatureWorkspace, pFieldsEdit As IFieldsEdit, pField As IField, pFields As IFields
        Dim pFieldEdit As IFieldEdit, pWorkspaceFactory As IWorkspaceFactory

        Try
            pWorkspaceFactory = New AccessWorkspaceFactory
            pFeatWS = CType(pWorkspaceFactory.OpenFromFile(pMDBPath, 0), IFeatureWorkspace)
            pFields = New Fields
            pFieldsEdit = CType(pFields, IFieldsEdit)
            pFieldsEdit.FieldCount = 7


            pField = New Field
            pFieldEdit = CType(pField, IFieldEdit)
            pFieldEdit.Type = esriFieldType.esriFieldTypeOID
            pFieldEdit.Name = "ObjectID"
            pFieldsEdit.Field(0) = pField

            pField = New Field
            pFieldEdit = CType(pField, IFieldEdit)
            With pFieldEdit
                .Type = esriFieldType.esriFieldTypeString
                .Name = "ReachCode"
                ' ReachCode uses the same 14-character length as the QC, _sum and UniRtAsEvt
                ' tables, so codes match across all of them.
                .Length = 14
            End With
            pFieldsEdit.Field(1) = pField

            pField = New Field
            pFieldEdit = CType(pField, IFieldEdit)
            With pFieldEdit
                .Type = esriFieldType.esriFieldTypeString
                .Name = "ERROR_TYPE"
                ' Ten characters hold every type written here: NOEVENTS, GAPS and OVERLAPS.
                .Length = 10
            End With
            pFieldsEdit.Field(2) = pField

            pField = New Field
            pFieldEdit = CType(pField, IFieldEdit)
            With pFieldEdit
                .Type = esriFieldType.esriFieldTypeString
                .Name = "COMMENTS"
                .Length = 255
            End With
            pFieldsEdit.Field(3) = pField

            pField = New Field
            pFieldEdit = CType(pField, IFieldEdit)
            With pFieldEdit
                .Type = esriFieldType.esriFieldTypeGUID
                .Name = "Permanent_Identifier"
            End With
            pFieldsEdit.Field(4) = pField

            pField = New Field
            pFieldEdit = CType(pField, IFieldEdit)
            With pFieldEdit
                .Type = esriFieldType.esriFieldTypeInteger
                .Name = "Repaired"
                ' Repaired starts at 0 for new rows; UpdateErrTab also writes 0 explicitly.
                .DefaultValue = 0
            End With
            pFieldsEdit.Field(5) = pField

            pField = New Field
            pFieldEdit = CType(pField, IFieldEdit)
            With pFieldEdit
                .Type = esriFieldType.esriFieldTypeString
                .Name = "SrcFeatIds"
                .Length = 255
            End With
            pFieldsEdit.Field(6) = pField

            pFeatWS.CreateTable(pTabName & "_err", pFields, Nothing, Nothing, "")

        Catch pCOMEx As COMException
            showErrorMessage(True, pCOMEx, "COM Error.")
        Catch pEx As Exception
            showErrorMessage(True, pEx, "HEM Error")
        End Try
    End Sub

#End Region
#Region "Sub: UpdateErrTab"
    ''' <summary>
    ''' Appends one error row to &lt;pTabName&gt;_err, where pTabName is the base event table name
    ''' without _sum. The .mdb is reopened on every call, so the cost grows with the number of
    ''' errors found.
    ''' </summary>
    Private Sub UpdateErrTab(ByVal pWSPath As String, ByVal pTabName As String, ByVal pReach As String, ByVal pType As String, _
                            Optional ByVal pComments As String = "")
        Dim pFeatWS As IFeatureWorkspace, pRowBuffer As IRowBuffer, pTable As ITable
        Dim pWorkspaceFactory As IWorkspaceFactory
        Dim pRowCursor As ICursor

        Try
            pWorkspaceFactory = New AccessWorkspaceFactory
            pFeatWS = CType(pWorkspaceFactory.OpenFromFile(pWSPath, 0), IFeatureWorkspace)

            pTable = GetTableByName2(pTabName & "_err", CType(pFeatWS, IWorkspace), "", False)
            pRowCursor = pTable.Insert(True)
            pRowBuffer = pTable.CreateRowBuffer
            pRowBuffer.Value(pRowBuffer.Fields.FindField("ReachCode")) = pReach
            pRowBuffer.Value(pRowBuffer.Fields.FindField("ERROR_TYPE")) = pType
            ' COMMENTS is written only when text is given, so NOEVENTS rows and rows with an empty
            ' comment keep a null there.
            If pComments <> "" Then
                pRowBuffer.Value(pRowBuffer.Fields.FindField("COMMENTS")) = pComments
            End If
            pRowBuffer.Value(pRowBuffer.Fields.FindField("Repaired")) = 0

            pRowCursor.InsertRow(pRowBuffer)
            pRowCursor = Nothing
            pWorkspaceFactory = Nothing
            pFeatWS = Nothing
            pTable = Nothing
            pRowBuffer = Nothing

            ' Forces collection so the insert cursor and workspace are released between calls;
            ' FindContErrors holds an OLE DB reader open on the same .mdb while these calls run.
            GC.Collect()

        Catch pCOMEx As COMException
            showErrorMessage(True, pCOMEx, "COM Error.")
        Catch pEx As Exception
            showErrorMessage(True, pEx, "HEM Error")
        End Try
    End Sub

#End Region
    'end function

#Region "Sub: FindContErrors"
    ''' <summary>
    ''' pEvtTabName is the _sum table, and dropping its last four characters gives the base name, so
    ''' "Flow_sum" becomes "Flow". Three queries run in turn. Because
    ''' CommandBehavior.CloseConnection closes the connection when each reader closes, the
    ''' connection is reopened before each query.
    ''' </summary>
    Private Sub FindContErrors(ByVal pMDBPath As String, ByVal pEvtTabName As String)
        Dim pOleDbConn As OleDb.OleDbConnection, pCmd As OleDb.OleDbCommand
        Dim pOleDBRead As Global.System.Data.OleDb.OleDbDataReader = Nothing
        Dim sGapMeas As String, sRoute As String, dOutDiff As Double
        Dim dMaxEvtDiff As Double, dMaxRtDiff As Double, sComExp As String, sBaseEvtTab As String

        Try
            pOleDbConn = New OleDb.OleDbConnection
            pCmd = New OleDb.OleDbCommand
            sComExp = ""
            sBaseEvtTab = Left(pEvtTabName, Len(pEvtTabName) - 4)

            pOleDbConn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & _
            pMDBPath & ";User Id=admin;Password = "

            pOleDbConn.Open()

            'Set up the command object to use the connection for the session of the command.   
            pCmd.Connection = pOleDbConn
            pCmd.CommandType = CommandType.Text

            'find NO EVENTS:   Reaches of the routes that have no events
            pCmd.CommandText = "SELECT UniRtAsEvt.ReachCode FROM UniRtAsEvt LEFT JOIN [" & pEvtTabName & "] ON UniRtAsEvt.ReachCode = [" & pEvtTabName & "].ReachCode" & " WHERE ((([" & pEvtTabName & "].ReachCode) Is Null));"

            pOleDBRead = pCmd.ExecuteReader(CommandBehavior.CloseConnection)

            Do While pOleDBRead.Read
                sRoute = pOleDBRead.GetString(0)
                Call UpdateErrTab(pMDBPath, sBaseEvtTab, sRoute, "NOEVENTS")
                AddToSummaryTextFile(vbTab & "ReachCode: " & sRoute & "  has no event(s).", m_pSumTxt)
            Loop
            AddToSummaryTextFile("", m_pSumTxt)
            pOleDBRead.Close()

            'Find GAPS:   Events that don't cover the entire length of the underlying route
            pOleDbConn.Open()

            'Set up the command object to use the connection for the session of the command.   
            pCmd.Connection = pOleDbConn
            pCmd.CommandType = CommandType.Text

            ' GAPS: reaches where the route length sum exceeds the event length sum. For example,
            ' a route reach 0–100 has MDIFF 100, while events 0–40 and 50–100 sum to 90, so the
            ' reach is returned.
            pCmd.CommandText = "SELECT UniRtAsEvt.ReachCode, UniRtAsEvt.MDIFF,  [" & pEvtTabName & "].MDIFF FROM UniRtAsEVt, [" & _
            pEvtTabName & "] WHERE (UniRtAsEvt.MDIFF - [" & pEvtTabName & "].MDIFF) > 0.0 And UniRtAsEvt.ReachCode = [" & pEvtTabName & "].ReachCode"

            pOleDBRead = pCmd.ExecuteReader(CommandBehavior.CloseConnection)
            Do While pOleDBRead.Read
                sRoute = pOleDBRead.GetString(0)
                dOutDiff = 0
                dMaxRtDiff = 0
                dMaxEvtDiff = 0
                dMaxRtDiff = pOleDBRead.GetDouble(1)
                dMaxEvtDiff = pOleDBRead.GetDouble(2)
                ' Both sums are rounded to 13 decimals before subtracting, so float noise is
                ' dropped: 100 against 99.99999999999999 both format to 100.0000000000000, the
                ' difference is 0, and no gap is logged.
                dOutDiff = CDbl(Format(dMaxRtDiff, "#.0000000000000")) - CDbl(Format(dMaxEvtDiff, "#.0000000000000"))
                If dOutDiff > 0 Then
                    ' FindGapMeas lists the uncovered intervals, and that text becomes both the
                    ' COMMENTS value and the summary line.
                    sGapMeas = FindGapMeas(sBaseEvtTab, sRoute, pMDBPath)
                    Call UpdateErrTab(pMDBPath, sBaseEvtTab, sRoute, "GAPS", sGapMeas)
                    AddToSummaryTextFile(vbTab & "ReachCode: " & sRoute & "  has GAPS. " & sGapMeas, m_pSumTxt)
                End If
            Loop
            AddToSummaryTextFile("", m_pSumTxt)
            pOleDBRead.Close()

            'find OVERLAPS:   Events measured too long for the underlying reaches
            pOleDbConn.Open()

            'Set up the command object to use the connection for the session of the command.   
            pCmd.Connection = pOleDbConn
            pCmd.CommandType = CommandType.Text

            ' OVERLAPS: event length sum exceeds route length sum, with the same rounding. The
            ' comment stays empty, and the summary lines for these rows come later from
            ' PopulateSrcFeatID.
            pCmd.CommandText = "SELECT UniRtAsEvt.ReachCode, UniRtAsEvt.MDIFF,  [" & pEvtTabName & "].MDIFF FROM UniRtAsEVt, [" & _
             pEvtTabName & "] WHERE ([" & pEvtTabName & "].MDIFF - UniRtAsEvt.MDIFF) > 0.0 And UniRtAsEvt.ReachCode = [" & pEvtTabName & "].ReachCode"

            pOleDBRead = pCmd.ExecuteReader(CommandBehavior.CloseConnection)
            Do While pOleDBRead.Read
                sRoute = pOleDBRead.GetString(0)
                dOutDiff = 0
                dMaxRtDiff = 0
                dMaxEvtDiff = 0
                dMaxRtDiff = pOleDBRead.GetDouble(1)
                dMaxEvtDiff = pOleDBRead.GetDouble(2)
                dOutDiff = CDbl(Format(dMaxEvtDiff, "#.0000000000000")) - CDbl(Format(dMaxRtDiff, "#.0000000000000"))
                If dOutDiff > 0 Then
                    Call UpdateErrTab(pMDBPath, sBaseEvtTab, sRoute, "OVERLAPS", sComExp)
                End If
            Loop
            pOleDBRead.Close()
            pOleDbConn = Nothing
            pCmd = Nothing

        Catch pCOMEx As COMException
            showErrorMessage(True, pCOMEx, "COM Error.")
        Catch pEx As Exception
            showErrorMessage(True, pEx, "HEM Error")
        Finally
            ' The Finally closes the reader and connection on every path, including after an
            ' exception part-way through the three queries.
            If pOleDBRead IsNot Nothing Then pOleDBRead.Close()
            If pOleDbConn IsNot Nothing Then pOleDbConn.Close()
        End Try
    End Sub

#End Region
    'end function    
#Region "Function: FindGapMeas"
    ''' <summary>
    ''' Walks one reach's event rows in the base QC table, sorted by F_MEAS, against the reach's
    ''' F_MEAS and T_MEAS from UniRtAsEvt. It reports a gap before the first event, between the
    ''' previous T and the current F, and after the last event. For example, route 0–100 with events
    ''' 10–40 and 40–90 gives "(0-10) (90-100)".
    ''' </summary>
    Private Function FindGapMeas(ByVal pBaseEvtTab As String, ByVal pReach As String, ByVal pWSPath As String) As String
        Dim pFeatWS As IFeatureWorkspace, pWorkspaceFactory As IWorkspaceFactory, pTable As ITable
        Dim pCursor As ICursor, lngFldCnt As Long, lngFldMax As Long
        Dim dCurFMeas As Double, dCurTMeas As Double, dPrevFMeas As Double, dPrevTMeas As Double
        Dim pTabSort As ITableSort, pQFilter As IQueryFilter, pRow As IRow, dRFMeas As Double, dRTMeas As Double

        Try
            lngFldCnt = 1
            pWorkspaceFactory = New AccessWorkspaceFactory
            pFeatWS = CType(pWorkspaceFactory.OpenFromFile(pWSPath, 0), IFeatureWorkspace)
            pTable = pFeatWS.OpenTable(pBaseEvtTab)
            dRTMeas = -1
            dRFMeas = -1
            dRFMeas = GetRtMeas(pFeatWS, pReach, "F_MEAS")
            dRTMeas = GetRtMeas(pFeatWS, pReach, "T_MEAS")
            dRFMeas = CDbl(Format(dRFMeas, "#.0000000000000"))
            dRTMeas = CDbl(Format(dRTMeas, "#.0000000000000"))

            If dRFMeas = -1 Or dRTMeas = -1 Then
                Return "Route not found for this reach."
            Else
                'SORT THE EVTTAB BY MEASURE
                pTabSort = New TableSort
                pQFilter = New QueryFilter
                pQFilter.WhereClause = "ReachCode = '" & Replace(pReach, "'", "''") & "'"
                ' The row count uses the same filter as the sort, so the last-row check at
                ' lngFldMax fires on the final sorted row.
                lngFldMax = pTable.RowCount(pQFilter)

                With pTabSort
                    .Fields = "F_MEAS"
                    .Ascending("F_MEAS") = True
                    .QueryFilter = pQFilter
                    .Table = pTable
                End With

                pTabSort.Sort(Nothing)

                pCursor = pTabSort.Rows
                pRow = pCursor.NextRow

                Do While pRow IsNot Nothing
                    dCurFMeas = CDbl(pRow.Value(pRow.Fields.FindField("F_MEAS")))
                    dCurTMeas = CDbl(pRow.Value(pRow.Fields.FindField("T_MEAS")))

                    dCurFMeas = CDbl(Format(dCurFMeas, "#.0000000000000"))
                    dCurTMeas = CDbl(Format(dCurTMeas, "#.0000000000000"))

                    ' -9999 marks events that had NaN measures in ExportToEvtQC. Because F_MEAS
                    ' sorts ascending, such a row comes first, and the reach is reported as NaN
                    ' MEASURES.
                    If dCurFMeas = -9999 Or dCurTMeas = -9999 Then
                        Return "NaN MEASURES"
                    End If

                    If lngFldCnt = 1 Then
                        'check for gap at start of route
                        If dRFMeas < dCurFMeas Then
                            FindGapMeas = "(" & dRFMeas & "-" & dCurFMeas & ") "
                        End If
                    Else
                        'check for gap between the current From and the last To
                        If dCurFMeas > dPrevTMeas Then
                            FindGapMeas = FindGapMeas & "(" & dPrevTMeas & "-" & dCurFMeas & ") "
                        End If
                    End If

                    If lngFldCnt = lngFldMax Then
                        'check for gap at end of route
                        If dCurTMeas < dRTMeas Then
                            FindGapMeas = FindGapMeas & "(" & dCurTMeas & "-" & dRTMeas & ")"
                        End If
                    End If

                    dPrevFMeas = dCurFMeas
                    dPrevTMeas = dCurTMeas

                    lngFldCnt = lngFldCnt + 1
                    pRow = pCursor.NextRow
                Loop
                ' When the totals differ but no uncovered interval is found, the reach is reported
                ' as an underlying route error.
                If Trim(FindGapMeas) = "" Then
                    FindGapMeas = "UNDERLYING ROUTE ERROR"
                End If
                Return FindGapMeas
            End If

        Catch pCOMEx As COMException
            showErrorMessage(True, pCOMEx, "COM Error.")
            Return Nothing
        Catch pEx As Exception
            showErrorMessage(True, pEx, "HEM Error")
            Return Nothing
        End Try
    End Function

#End Region
    'end function
#Region "Function: GetRtMeas"
    ''' <summary>
    ''' Reads the named measure field, F_MEAS or T_MEAS, from the first UniRtAsEvt row for the
    ''' reach. Apostrophes are doubled so a code containing one stays a valid SQL literal. Errors
    ''' give 0.0.
    ''' </summary>
    Private Function GetRtMeas(ByVal pFWS As IFeatureWorkspace, ByVal pRch As String, ByVal pType As String) As Double
        Dim pCursor As ICursor, pQFilter As IQueryFilter, pTable As ITable, pRow As IRow

        Try
            pQFilter = New QueryFilter
            pTable = pFWS.OpenTable("UniRtAsEvt")
            pQFilter.WhereClause = "ReachCode = '" & Replace(pRch, "'", "''") & "'"
            pCursor = pTable.Search(pQFilter, False)

            pRow = pCursor.NextRow

            If pRow Is Nothing Then
                Return ""
            Else
                Return pRow.Value(pRow.Fields.FindField(pType))
            End If

        Catch pCOMEx As COMException
            showErrorMessage(True, pCOMEx, "COM Error.")
            Return 0.0
        Catch pEx As Exception
            showErrorMessage(True, pEx, "HEM Error")
            Return 0.0
        End Try
    End Function

#End Region
    'end function
#Region "CreateSumTab"
    ''' <summary>
    ''' Creates &lt;name&gt;_sum and fills it in one INSERT…SELECT grouped by ReachCode. For
    ''' example, events 0–40 and 50–100 give F_MEAS 0, T_MEAS 100 and MDIFF 90. The function always
    ''' returns Nothing, and its callers ignore the result.
    ''' </summary>
    Private Function CreateEvtSumTab(ByVal pTabName As String, ByVal pMDB As String) As ITable
        Dim pOleDbConn As OleDb.OleDbConnection, pCmd As OleDb.OleDbCommand

        Try
            pOleDbConn = New OleDb.OleDbConnection
            pCmd = New OleDb.OleDbCommand

            pOleDbConn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & _
            pMDB & ";User Id=admin;Password = "

            pOleDbConn.Open()

            'Set up the command object to use the connection for the session of the command.   
            pCmd.Connection = pOleDbConn
            pCmd.CommandType = CommandType.Text

            'Create a table with all unique reaches and the min of the f_meas, the max of the t_meas, and the 
            'sum of the MDIFF of the events.
            pCmd.CommandText = "CREATE TABLE [" & pTabName & "_sum] (ReachCode TEXT(14), F_MEAS DOUBLE, T_MEAS DOUBLE, MDIFF DOUBLE)"
            pCmd.ExecuteNonQuery()
            ' A -9999 row pulls SUM(MDIFF) down, so that reach shows up as a gap in
            ' FindContErrors, where FindGapMeas then reports NaN MEASURES.
            pCmd.CommandText = "INSERT INTO [" & pTabName & "_sum] (ReachCode, F_MEAS,T_MEAS,MDIFF) SELECT ReachCode, MIN(F_MEAS), MAX(T_MEAS), SUM(MDIFF) FROM [" & pTabName & "] GROUP BY ReachCode"
            pCmd.ExecuteNonQuery()
            pOleDbConn.Close()
            pOleDbConn = Nothing
            pCmd = Nothing
            Return Nothing

        Catch pCOMEx As COMException
            showErrorMessage(True, pCOMEx, "COM Error.")
            Return Nothing
        Catch pEx As Exception
            showErrorMessage(True, pEx, "HEM Error")
            Return Nothing
        Finally
            If pOleDbConn IsNot Nothing Then pOleDbConn.Close()
        End Try
    End Function

#End Region
    'end function    
#Region "Sub: CalcMDiff"
    ''' <summary>
    ''' Sets MDIFF to the absolute length of every row in one committed transaction, so from/to
    ''' order does not matter: F 80 and T 20 give 60.
    ''' </summary>
    Private Sub CalcMDiff(ByVal pTabName As String, ByVal pMDB As String)
        Dim pOleDbConn As OleDb.OleDbConnection, pCmd As OleDb.OleDbCommand
        Dim pTrans As OleDb.OleDbTransaction

        Try
            pOleDbConn = New OleDb.OleDbConnection
            pCmd = New OleDb.OleDbCommand

            pOleDbConn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & _
            pMDB & ";User Id=admin;Password = "

            pOleDbConn.Open()
            pTrans = pOleDbConn.BeginTransaction(IsolationLevel.Chaos)

            'Set up the command object to use the connection for the session of the command.   
            pCmd.Connection = pOleDbConn
            pCmd.Transaction = pTrans
            pCmd.CommandType = CommandType.Text
            pCmd.CommandText = "UPDATE [" & pTabName & "] SET MDIFF = ABS(T_MEAS - F_MEAS)"
            pCmd.ExecuteNonQuery()
            pTrans.Commit()
            pOleDbConn.Close()
            pOleDbConn = Nothing
            pCmd = Nothing

        Catch pCOMEx As COMException
            showErrorMessage(True, pCOMEx, "COM Error.")
        Catch pEx As Exception
            showErrorMessage(True, pEx, "HEM Error")
        Finally
            If pOleDbConn IsNot Nothing Then pOleDbConn.Close()
        End Try
    End Sub

#End Region
    'end function
#Region "Sub: ExportToEvtQC"
    ''' <summary>
    ''' Copies routes or events into a QC table with ReachCode, F_MEAS, T_MEAS and MDIFF, showing a
    ''' cancellable progress dialog. ROUTE takes measures from each feature's M range; EVENT takes
    ''' them from the FMEASURE and TMEASURE fields. ArcCatalog reads every row, while ArcMap reads
    ''' only the current layer or table selection. It always returns Nothing.
    ''' </summary>
    Private Function ExportToEvtQC(ByVal pOC As IObjectClass, ByVal pRtEvtTab As ITable, ByVal pQCWSPath As String, ByVal pType As String, Optional ByVal pEvtColl As Collection = Nothing)
        Dim pFeatClass As IFeatureClass = Nothing, pEvtTable As ITable = Nothing, pSelSet As ITableSelection, pMap As IMap = Nothing
        Dim pCursor As ICursor = Nothing, pRow As IRow, pQFilter As IQueryFilter
        Dim pRowBuffer As IRowBuffer, pRowCursor As ICursor
        Dim dFMeas As Double, dTMeas As Double, pFeatCursor As IFeatureCursor = Nothing
        Dim pFeat As IFeature, pLine As IPolyline, sFTReach As String
        Dim lngNulCnt As Long
        Dim pProgDlg As IProgressDialog2 = Nothing, lngCounter As Long, lngRteCnt As Long
        Dim pStepProg As IStepProgressor, pProgDlgFact As IProgressDialogFactory, pTrackCancel As ITrackCancel
        Dim pMxDoc As IMxDocument, pMC As IMCollection
        Dim pSelSet2 As ISelectionSet = Nothing
        Dim pStdTable As IStandaloneTable
        Dim sSrcFeatIDs As String = "", sPermLID As String
        Dim dblTemp As Double
        Dim bLineEvt As Boolean, sWhereCommand As String, pDS4 As IDataset
        Dim pFWS6 As IFeatureWorkspace, pEvtLyrFC As IFeatureClass = Nothing

        pQFilter = New QueryFilter

        Try
            lngNulCnt = 1

            If m_pAppType = "ArcMap" Then
                pMxDoc = CType(m_pApp.Document, IMxDocument)
                pMap = pMxDoc.FocusMap
            End If

            pTrackCancel = New CancelTracker
            pProgDlgFact = New ProgressDialogFactory
            pProgDlg = CType(pProgDlgFact.Create(pTrackCancel, m_pApp.hWnd), IProgressDialog2)
            pProgDlg.CancelEnabled = True
            pProgDlg.Title = "HEM Continuous Event QC"

            pStepProg = CType(pProgDlg, IStepProgressor)

            If pType = "ROUTE" Then
                pFeatClass = CType(pOC, IFeatureClass)
                If m_pAppType = "ArcCatalog" Then
                    lngRteCnt = pFeatClass.FeatureCount(Nothing)
                ElseIf m_pAppType = "ArcMap" Then
                    pSelSet = FindSelSet(pOC.AliasName)
                    lngRteCnt = pSelSet.SelectionSet.Count
                End If

                pProgDlg.Description = "Exporting Route Featureclass to QC Workspace"
            ElseIf pType = "EVENT" Then
                If m_pAppType = "ArcCatalog" Then
                    pEvtTable = CType(pOC, ITable)
                    lngRteCnt = pEvtTable.RowCount(Nothing)
                    pProgDlg.Description = "Exporting Event Featureclass to QC Workspace"
                ElseIf m_pAppType = "ArcMap" Then
                    pEvtTable = CType(pOC, ITable)
                    ' Aliases ending in _M are stand-alone tables found by name in the map, and
                    ' other aliases are feature layers found through FindSelSet.
                    If UCase(Right(pOC.AliasName, 2)) = "_M" Then
                        pStdTable = GetSATByName(pOC.AliasName, pMap)
                        If pStdTable Is Nothing Then Return Nothing
                        pSelSet = CType(pStdTable, ITableSelection)
                    Else
                        pSelSet = FindSelSet(pOC.AliasName)
                    End If
                    pSelSet2 = pSelSet.SelectionSet
                    ' With no selection set the export returns at once, leaving the QC table
                    ' empty.
                    If pSelSet2 Is Nothing Then Return Nothing
                    lngRteCnt = pSelSet2.Count
                    pProgDlg.Description = "Exporting Event Featureclass to QC Workspace"
                End If
            End If

            pStepProg.MinRange = 0
            ' One step per exported row, so the bar reaches its end after the last row.
            pStepProg.MaxRange = lngRteCnt
            pStepProg.StepValue = 1

            System.Windows.Forms.Application.DoEvents()
            lngCounter = 0
            System.Threading.Thread.Sleep(500)

            If pType = "ROUTE" Then

                pRowCursor = pRtEvtTab.Insert(True)

                'Run a search cursor through the route featureclass.
                If m_pAppType = "ArcCatalog" Then
                    pFeatCursor = pFeatClass.Search(Nothing, False)
                ElseIf m_pAppType = "ArcMap" Then
                    ' In ArcMap this is the second GetRtSubset call. The selection was already
                    ' widened by reach code, so it normally yields the same routes. Widening can
                    ' push the count to 4000 or more, though, and then this call returns Nothing
                    ' and RouteAsEvt stays empty.
                    pFeatCursor = GetRtSubset(pFeatClass)
                    If pFeatCursor Is Nothing Then
                        pProgDlg.HideDialog()
                        pTrackCancel = Nothing
                        pStepProg = Nothing
                        pProgDlg = Nothing
                        Return Nothing
                    End If
                End If

                pFeat = pFeatCursor.NextFeature

                Do Until pFeat Is Nothing
                    pLine = CType(pFeat.ShapeCopy, IPolyline)

                    ' A null REACHCODE is stored as a single space, so such routes still insert
                    ' and group together under that value.
                    If IsDBNull(pFeat.Value(pFeat.Fields.FindField("REACHCODE"))) = False Then
                        sFTReach = pFeat.Value(pFeat.Fields.FindField("REACHCODE"))
                    Else
                        sFTReach = " "
                    End If

                    pMC = CType(pLine, IMCollection)
                    dFMeas = pMC.MMin
                    dTMeas = pMC.MMax

                    ' Routes whose M values are NaN are logged and skipped. lngNulCnt starts at 1,
                    ' so the header line is written once, before the first such route.
                    If CStr(dFMeas) = "NaN" Or CStr(dTMeas) = "NaN" Then
                        If lngNulCnt = 1 Then AddToSummaryTextFile("ROUTE ERRORS FOR:  " & pFeatClass.AliasName, m_pSumTxt)
                        AddToSummaryTextFile(vbTab & "Route Reach " & sFTReach & " has NULL for measures.", m_pSumTxt)
                        lngNulCnt = lngNulCnt + 1
                    Else

                        'POPULATE A ROW IN THE EVENT TABLE FROM THE ROUTE FEATURE
                        'define the event row's values
                        pRowBuffer = pRtEvtTab.CreateRowBuffer
                        pRowBuffer.Value(pRowBuffer.Fields.FindField("REACHCODE")) = sFTReach
                        pRowBuffer.Value(pRowBuffer.Fields.FindField("F_MEAS")) = dFMeas
                        pRowBuffer.Value(pRowBuffer.Fields.FindField("T_MEAS")) = dTMeas
                        ' A route feature measured 0 to 100 gives MDIFF 100. A reach split over
                        ' several features is summed later in UniRtAsEvt.
                        pRowBuffer.Value(pRowBuffer.Fields.FindField("MDIFF")) = Math.Abs(dTMeas - dFMeas)

                        'insert the event row into the Event Source table
                        pRowCursor.InsertRow(pRowBuffer)
                    End If

                    pStepProg.Step()

                    lngCounter = lngCounter + 1

                    pStepProg.Message = "Processing Route " & lngCounter & " of " & lngRteCnt

                    pFeat = pFeatCursor.NextFeature
                Loop
                ' Flushing writes the buffered inserts, so SummRtsViaSQL reads every route row
                ' through OLE DB.
                pRowCursor.Flush()

            ElseIf pType = "EVENT" Then
                ' For a multi-event, SrcFeatIds come from the feature class named by the table's
                ' BrowseName minus its last two characters. If that class cannot be opened,
                ' pEvtLyrFC stays Nothing and SrcFeatIds stays empty.
                If UCase(Right(pOC.AliasName, 2)) = "_M" Then
                    bLineEvt = True

                    If m_pAppType = "ArcMap" Then
                        sWhereCommand = GetReachQueryStr(pSelSet2, "EVENT")
                    End If
                    pDS4 = CType(pEvtTable, IDataset)
                    pFWS6 = CType(pDS4.Workspace, IFeatureWorkspace)

                    Try
                        pEvtLyrFC = pFWS6.OpenFeatureClass(Left(pDS4.BrowseName, Len(pDS4.BrowseName) - 2))
                    Catch pEX As Exception

                    End Try
                Else
                    bLineEvt = False
                End If

                If m_pAppType = "ArcMap" Then
                    pSelSet2.Search(Nothing, False, pCursor)
                ElseIf m_pAppType = "ArcCatalog" Then
                    pCursor = pEvtTable.Search(Nothing, False)
                End If

                pRowCursor = pRtEvtTab.Insert(True)
                pRow = pCursor.NextRow

                Do Until pRow Is Nothing
                    ' A null in any of these four fields fails the conversion and ends the export
                    ' through the Catch below.
                    sFTReach = pRow.Value(pRow.Fields.FindField("REACHCODE"))
                    dFMeas = pRow.Value(pRow.Fields.FindField("FMEASURE"))
                    dTMeas = pRow.Value(pRow.Fields.FindField("TMEASURE"))
                    sPermLID = pRow.Value(pRow.Fields.FindField("Permanent_Identifier"))

                    'Clear the sourceFeatureID value in case we do not have one!!
                    sSrcFeatIDs = ""

                    If bLineEvt Then
                        Try
                            If pEvtLyrFC Is Nothing = False Then
                                sSrcFeatIDs = GetSrcFeatIDbyID(pEvtLyrFC, sPermLID)
                            End If
                        Catch pEx As Exception

                        End Try
                    Else
                        ' Single events take SOURCE_FEATUREID directly from the row when the field
                        ' exists. A missing field or a null gives an empty string.
                        If pRow.Fields.FindField("SOURCE_FEATUREID") > -1 Then
                            If IsDBNull(pRow.Value(pRow.Fields.FindField("SOURCE_FEATUREID"))) = True Then
                                sSrcFeatIDs = ""
                            Else
                                sSrcFeatIDs = pRow.Value(pRow.Fields.FindField("SOURCE_FEATUREID"))
                            End If
                        Else
                            sSrcFeatIDs = ""
                        End If
                    End If

                    If Double.IsNaN(dFMeas) = False And Double.IsNaN(dTMeas) = False Then

                        ' Measures are swapped so F_MEAS is never greater than T_MEAS: F 80 and T
                        ' 20 are stored as 20 and 80, which FindGapMeas's ascending sort relies
                        ' on.
                        If dFMeas > dTMeas Then
                            dblTemp = dFMeas
                            dFMeas = dTMeas
                            dTMeas = dblTemp
                        End If

                        pRowBuffer = pRtEvtTab.CreateRowBuffer
                        pRowBuffer.Value(pRowBuffer.Fields.FindField("ReachCode")) = sFTReach
                        pRowBuffer.Value(pRowBuffer.Fields.FindField("F_MEAS")) = dFMeas
                        pRowBuffer.Value(pRowBuffer.Fields.FindField("T_MEAS")) = dTMeas
                        pRowBuffer.Value(pRowBuffer.Fields.FindField("MDIFF")) = Math.Abs(dTMeas - dFMeas)
                        pRowBuffer.Value(pRowBuffer.Fields.FindField("SrcFeatIDs")) = sSrcFeatIDs
                        pRowBuffer.Value(pRowBuffer.Fields.FindField("Permanent_Identifier")) = sPermLID

                        'insert the event row into the Event Source table
                        pRowCursor.InsertRow(pRowBuffer)
                    Else
                        ' Rows with NaN measures are kept with -9999 in all three measure fields,
                        ' so the reach is not reported as NOEVENTS and its sum marks it for
                        ' review.
                        AddToSummaryTextFile(vbTab & "Event Reach " & sFTReach & " has NULL for measures.", m_pSumTxt)
                        pRowBuffer = pRtEvtTab.CreateRowBuffer
                        pRowBuffer.Value(pRowBuffer.Fields.FindField("ReachCode")) = sFTReach
                        pRowBuffer.Value(pRowBuffer.Fields.FindField("F_MEAS")) = -9999
                        pRowBuffer.Value(pRowBuffer.Fields.FindField("T_MEAS")) = -9999
                        pRowBuffer.Value(pRowBuffer.Fields.FindField("MDIFF")) = -9999
                        pRowBuffer.Value(pRowBuffer.Fields.FindField("SrcFeatIDs")) = sSrcFeatIDs
                        pRowBuffer.Value(pRowBuffer.Fields.FindField("Permanent_Identifier")) = sPermLID

                        'insert the event row into the Event Source table
                        pRowCursor.InsertRow(pRowBuffer)
                    End If

                    pStepProg.Step()

                    lngCounter = lngCounter + 1

                    pStepProg.Message = "Processing Event " & lngCounter & " of " & lngRteCnt

                    pRow = pCursor.NextRow
                Loop
                pRowCursor.Flush()
            End If

            pProgDlg.HideDialog()
            pTrackCancel = Nothing
            pStepProg = Nothing
            pProgDlg = Nothing

            System.Threading.Thread.Sleep(500)

            ' Only the route export builds UniRtAsEvt. pQCWSPath is the scratch path without
            ' extension, so .mdb is appended here.
            If pType = "ROUTE" Then
                SummRtsViaSQL(pQCWSPath & ".mdb")
            End If

        Catch pCOMEx As COMException
            pProgDlg.HideDialog()
            showErrorMessage(True, pCOMEx, "COM Error.")
        Catch pEx As Exception
            pProgDlg.HideDialog()
            showErrorMessage(True, pEx, "HEM Error")
        End Try
        Return Nothing
    End Function

#End Region
    'end function
#Region "Function: GetSrcFeatIDbyID"
    ''' <summary>
    ''' Returns SOURCE_FEATUREID of the first feature whose Permanent_Identifier matches. No match,
    ''' a null, a missing field or any error all give an empty string.
    ''' </summary>
    Private Function GetSrcFeatIDbyID(ByVal pEvtFC As IFeatureClass, ByVal sID As String) As String
        Dim pCursor As ICursor, pQFilter As IQueryFilter, pRow As IRow
        Dim sSrcFeatIDString As String = ""

        pQFilter = New QueryFilter

        Try
            pQFilter.WhereClause = "Permanent_Identifier = '" & Replace(sID, "'", "''") & "'"
            pCursor = CType(pEvtFC.Search(pQFilter, False), ICursor)
            pRow = pCursor.NextRow

            If pRow Is Nothing = False Then
                If pRow.Fields.FindField("SOURCE_FEATUREID") > -1 Then
                    If IsDBNull(pRow.Value(pRow.Fields.FindField("SOURCE_FEATUREID"))) = False Then
                        sSrcFeatIDString = pRow.Value(pRow.Fields.FindField("SOURCE_FEATUREID"))
                        Return sSrcFeatIDString
                    End If
                End If
                pRow = pCursor.NextRow
            End If

            Return sSrcFeatIDString
        Catch pEx As COMException
            Return ""
        Catch pEX2 As Exception
            Return ""
        Finally
            pCursor = Nothing
            pRow = Nothing
            pQFilter = Nothing
            GC.Collect()
        End Try
    End Function

#End Region
    'end function    
#Region "Function: PopulateSrcFeatID"
    ''' <summary>
    ''' For every OVERLAPS row in &lt;name&gt;_err, stores the distinct SrcFeatIds of that reach's
    ''' QC event rows and writes the summary line. An update cursor changes the rows in place.
    ''' </summary>
    Private Sub PopulateSrcFeatID(ByVal pFWS As IFeatureWorkspace, ByVal sEvtTabName As String)
        Dim pTable As ITable, pErrTab As ITable, pCursor As ICursor, pQFilter As IQueryFilter, pRow As IRow
        Dim sReach As String, sNewSrcFeatIDlist As String

        Try
            pQFilter = New QueryFilter
            sNewSrcFeatIDlist = ""
            sReach = ""

            If Right(sEvtTabName, 2).ToUpper = "_M" Then
                sEvtTabName = sEvtTabName.TrimEnd("_"c)
            End If

            ' If the QC table or its _err table cannot be opened, the method returns without
            ' logging the overlaps.
            Try
                pTable = pFWS.OpenTable(sEvtTabName)
                pErrTab = pFWS.OpenTable(sEvtTabName & "_err")
            Catch pEx As Exception
                Exit Sub
            End Try

            pQFilter.WhereClause = "ERROR_TYPE = 'OVERLAPS'"
            pCursor = pErrTab.Update(pQFilter, False)
            pRow = pCursor.NextRow

            Do Until pRow Is Nothing
                sReach = pRow.Value(pRow.Fields.FindField("ReachCode"))

                sNewSrcFeatIDlist = GetConcatSrcFeatID(sReach, pTable)
                pRow.Value(pRow.Fields.FindField("SrcFeatIds")) = sNewSrcFeatIDlist
                pCursor.UpdateRow(pRow)

                ' Both branches log the overlap; the first also lists the collected ids.
                If pTable.Fields.FindField("SOURCE_FEATUREID") <> 0 Then
                    AddToSummaryTextFile(vbTab & "ReachCode: " & sReach & "  has OVERLAPS.   Source_FeatureIDs: " & sNewSrcFeatIDlist, m_pSumTxt)
                Else
                    AddToSummaryTextFile(vbTab & "ReachCode: " & sReach & "  has OVERLAPS.", m_pSumTxt)
                End If
                pRow = pCursor.NextRow
            Loop

            pCursor = Nothing
            pQFilter = Nothing
            pTable = Nothing
            pErrTab = Nothing
            pRow = Nothing
            GC.Collect()

        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

#End Region
    'end function
#Region "Function: GetConcatSrcFeatID"
    ''' <summary>
    ''' Joins the distinct non-blank SrcFeatIDs of a reach with ", ". Rows A, B, A give "A, B". The
    ''' leading space added before Contains means an id matches only as a whole entry, so A is not
    ''' found inside "BA, ".
    ''' </summary>
    Private Function GetConcatSrcFeatID(ByVal sRch As String, ByVal pEvtTab As ITable) As String
        Dim pCursor As ICursor, pQFilter As IQueryFilter, pRow As IRow, sSrcFtID As String, sOutSrcFtID As String

        pQFilter = New QueryFilter
        sSrcFtID = ""
        sOutSrcFtID = ""

        Try
            pQFilter.WhereClause = "Reachcode = '" & Replace(sRch, "'", "''") & "'"
            pCursor = pEvtTab.Search(pQFilter, False)
            pRow = pCursor.NextRow
            Do Until pRow Is Nothing
                If IsDBNull(pRow.Value(pRow.Fields.FindField("SrcFeatIDs"))) = False Then
                    sSrcFtID = pRow.Value(pRow.Fields.FindField("SrcFeatIDs"))
                    If sSrcFtID.Trim <> "" Then
                        If (" " & sOutSrcFtID).Contains(" " & sSrcFtID & ", ") = False Then
                            sOutSrcFtID = sOutSrcFtID & sSrcFtID & ", "
                        End If
                    End If
                End If
                pRow = pCursor.NextRow
            Loop

            ' TrimEnd removes the trailing ", ", and an empty result is returned as "".
            If sOutSrcFtID.Length > 2 Then
                sOutSrcFtID = sOutSrcFtID.TrimEnd(", ".ToCharArray)
            End If

            If sOutSrcFtID.Length > 2 Then
                sOutSrcFtID = sOutSrcFtID.TrimStart(", ".ToCharArray)
            End If

            Return sOutSrcFtID
        Catch ex As COMException
            Return ""
        Catch ex As Exception
            Return ""
        Finally
            pQFilter = Nothing
            pRow = Nothing
            pCursor = Nothing
            GC.Collect()
        End Try
    End Function

#End Region
    'end function
#Region "Function: GetRtSubset"
    ''' <summary>
    ''' Finds the first layer whose class alias equals the route class alias, ignoring case. Every
    ''' feature sharing a reach code with the selection is added to that layer's selection, and a
    ''' cursor over it is returned. Without this, a reach split across features but only partly
    ''' selected would give UniRtAsEvt a short MDIFF total.
    ''' </summary>
    Private Function GetRtSubset(ByVal pRtFC As IFeatureClass) As IFeatureCursor
        Dim pFeatLayer As IFeatureLayer, pEnumLayers As IEnumLayer, pMap As IMap
        Dim pMxDoc As IMxDocument, pQFLt As IQueryFilter, sRteQryExp As String, pFeatSelection As IFeatureSelection
        Dim pFeatCursor As IFeatureCursor = Nothing, pUID As UID

        Try
            pQFLt = New QueryFilter
            pUID = New UID
            pUID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}"
            pMxDoc = CType(m_pApp.Document, IMxDocument)
            pMap = pMxDoc.FocusMap

            pEnumLayers = pMap.Layers(pUID, True)
            pEnumLayers.Reset()
            pFeatLayer = CType(pEnumLayers.Next, IFeatureLayer)
            Do Until pFeatLayer Is Nothing
                If UCase(pRtFC.AliasName) = UCase(pFeatLayer.FeatureClass.AliasName) Then
                    pFeatSelection = CType(pFeatLayer, IFeatureSelection)

                    sRteQryExp = GetReachQueryStr(pFeatSelection.SelectionSet, "ROUTE")
                    ' The 4000 limit is checked against the selection before widening. The query
                    ' string is already built by then, but it is not applied when the limit is
                    ' hit.
                    If pFeatSelection.SelectionSet.Count > 4000 Then
                        MsgBox("Must select less than 4000 features." & vbNewLine & "Number of currently selected features:  " & pFeatSelection.SelectionSet.Count, MsgBoxStyle.Information, "Continuous Event QC")
                        Return Nothing
                    End If

                    ' With no selection the query string is empty, and an empty where clause
                    ' matches every row, so the whole route layer becomes selected.
                    pQFLt.WhereClause = sRteQryExp
                    pFeatSelection.SelectFeatures(pQFLt, esriSelectionResultEnum.esriSelectionResultAdd, False)
                    pFeatSelection.SelectionChanged()

                    'Now return the feature cursor for the selected set
                    Dim pSelSet As ISelectionSet = pFeatSelection.SelectionSet
                    pSelSet.Search(Nothing, False, pFeatCursor)
                    Return pFeatCursor
                End If
                pFeatLayer = CType(pEnumLayers.Next, IFeatureLayer)
            Loop
            Return Nothing

        Catch pCOMEx As COMException
            showErrorMessage(True, pCOMEx, "COM Error.")
            Return Nothing
        Catch pEx As Exception
            showErrorMessage(True, pEx, "HEM Error")
            Return Nothing
        End Try
    End Function

#End Region
    'end function
#Region "Function: GetReachQueryStr 1/2010"
    ''' <summary>
    ''' Builds "ReachCode IN ('a', 'b')" from a selection set, doubling apostrophes. Left(…, Len −
    ''' 2) removes the last ", " before the closing bracket. An empty selection gives "". Duplicate
    ''' codes are kept, and a route row with a null code repeats the previous row's code.
    ''' </summary>
    Private Function GetReachQueryStr(ByVal pSelSet As ISelectionSet, Optional ByVal pType As String = "") As String
        Dim pCursor As ICursor, pRow As IRow, sTemp As String, sRCh As String

        Try
            sTemp = "ReachCode IN ("
            pSelSet.Search(Nothing, False, pCursor)
            pRow = pCursor.NextRow
            If pRow Is Nothing Then
                sTemp = ""
                Return sTemp
            Else
                Do Until pRow Is Nothing
                    If pType = "ROUTE" Then
                        If Not IsDBNull(pRow.Value(pRow.Fields.FindField("REACHCODE"))) Then
                            sRCh = pRow.Value(pRow.Fields.FindField("REACHCODE"))
                        End If
                    ElseIf pType = "EVENT" Then
                        sRCh = pRow.Value(pRow.Fields.FindField("REACHCODE"))
                    End If

                    sTemp = sTemp & "'" & Replace(sRCh, "'", "''") & "', "
                    pRow = pCursor.NextRow
                Loop
                sTemp = Left(sTemp, Len(sTemp) - 2)
                sTemp = sTemp & ")"
                Return sTemp
            End If

        Catch pCOMEx As COMException
            showErrorMessage(True, pCOMEx, "COM Error.")
            Return Nothing
        Catch pEx As Exception
            showErrorMessage(True, pEx, "HEM Error")
            Return Nothing
        End Try
    End Function

#End Region
    'end function    
#Region "Function: FindSelSet"
    ''' <summary>
    ''' Returns the feature layer, as ITableSelection, whose cleaned alias matches the cleaned name,
    ''' ignoring case; the first match wins. Names ending in _M always give Nothing, since those are
    ''' stand-alone tables found through GetSATByName instead.
    ''' </summary>
    Private Function FindSelSet(ByVal pTabName As String) As ITableSelection
        Dim pMxDoc As IMxDocument, pMap As IMap, pUID As UID, pEnumLayers As IEnumLayer
        Dim pFeatLayer As IFeatureLayer, sTabName As String
        Dim pSelSet As ITableSelection

        Try
            pUID = New UID
            pUID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}"
            pMxDoc = CType(m_pApp.Document, IMxDocument)
            pMap = pMxDoc.FocusMap
            If UCase(Right(pTabName, 2)) = "_M" Then
                sTabName = UCase(Left(pTabName, Len(pTabName) - 2))
            Else
                sTabName = UCase(pTabName)
                pEnumLayers = pMap.Layers(pUID, True)
                pEnumLayers.Reset()
                pFeatLayer = CType(pEnumLayers.Next, IFeatureLayer)
                Do Until pFeatLayer Is Nothing
                    If UCase(CleanUpTabName(sTabName)) = UCase(CleanUpTabName(pFeatLayer.FeatureClass.AliasName)) Then
                        pSelSet = CType(pFeatLayer, ITableSelection)
                        Return pSelSet
                    End If
                    pFeatLayer = CType(pEnumLayers.Next, IFeatureLayer)
                Loop
            End If
            Return Nothing

        Catch pCOMEx As COMException
            showErrorMessage(True, pCOMEx, "COM Error.")
            Return Nothing
        Catch pEx As Exception
            showErrorMessage(True, pEx, "HEM Error")
            Return Nothing
        End Try
    End Function
#End Region
    'end function 
#Region "Sub: SummRtsViaSQL"
    ''' <summary>
    ''' Creates UniRtAsEvt and then fills it in a second transaction with one row per reach from
    ''' RouteAsEvt. Features 0–50 and 60–100 give F_MEAS 0, T_MEAS 100, MDIFF 90 and FTDIFF 100.
    ''' Each run uses a new timestamped .mdb, so the table never exists beforehand.
    ''' </summary>
    Private Sub SummRtsViaSQL(ByVal pMDBPath)
        Dim pOleDbConn As OleDb.OleDbConnection, pCmd As OleDb.OleDbCommand
        Dim pTrans As OleDb.OleDbTransaction

        Try
            pOleDbConn = New OleDb.OleDbConnection
            pCmd = New OleDb.OleDbCommand

            pOleDbConn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & _
            pMDBPath & ";" & "User Id=admin;" & "Password = "

            pOleDbConn.Open()
            pCmd.Connection = pOleDbConn

            pTrans = pCmd.Connection.BeginTransaction(IsolationLevel.Chaos)

            pCmd.Transaction = pTrans
            pCmd.CommandType = CommandType.Text

            'Create the unique reach table by simply adding all the reaches found in the route table that was created above.  
            'Take care of this in an INSERT SELECT statement.  
            pCmd.CommandText = "CREATE TABLE UniRtAsEvt (ReachCode TEXT(14), F_MEAS DOUBLE, T_MEAS DOUBLE, MDIFF DOUBLE, FTDIFF DOUBLE)"
            pCmd.ExecuteNonQuery()
            pTrans.Commit()


            pTrans = pCmd.Connection.BeginTransaction(IsolationLevel.Chaos)
            pCmd.Transaction = pTrans
            pCmd.CommandText = "INSERT INTO UniRtAsEvt (ReachCode, F_MEAS,T_MEAS,MDIFF,FTDIFF) SELECT ReachCode, MIN(F_MEAS), MAX(T_MEAS), SUM(MDIFF), MAX(T_MEAS)-MIN(F_MEAS)  FROM RouteAsEvt GROUP BY ReachCode"
            pCmd.ExecuteNonQuery()

            pTrans.Commit()

            pOleDbConn.Close()

            pOleDbConn = Nothing
            pCmd = Nothing

        Catch pCOMEx As COMException
            showErrorMessage(True, pCOMEx, "COM Error.")
        Catch pEx As Exception
            showErrorMessage(True, pEx, "HEM Error")
        Finally
            If pOleDbConn IsNot Nothing Then pOleDbConn.Close()
        End Try
    End Sub

#End Region
    'end function
#Region "Function: CreateQCEvtTab"
    ''' <summary>
    ''' Creates a table with seven fields in a fixed order and returns it opened. It is used both
    ''' for RouteAsEvt and for each event QC table, so every export can write the same field names.
    ''' </summary>
    Private Function CreateQCEvtTab(ByVal pFWS As IFeatureWorkspace, ByVal pTabName As String) As ITable
        Dim pFieldsEdit As IFieldsEdit, pFields As IFields, pField As IField, pFieldEdit As IFieldEdit
        Dim pTable As ITable

        Try
            pFields = New Fields
            pFieldsEdit = CType(pFields, IFieldsEdit)
            pFieldsEdit.FieldCount = 7

            pTabName = CleanUpTabName(pTabName)

            pField = New Field
            pFieldEdit = CType(pField, IFieldEdit)
            pFieldEdit.Type = esriFieldType.esriFieldTypeOID
            pFieldEdit.Name = "ObjectID"
            pFieldsEdit.Field(0) = pField

            pField = New Field
            pFieldEdit = CType(pField, IFieldEdit)
            With pFieldEdit
                .Type = esriFieldType.esriFieldTypeString
                .Name = "ReachCode"
                .Length = 14
            End With
            pFieldsEdit.Field(1) = pField

            pField = New Field
            pFieldEdit = CType(pField, IFieldEdit)
            With pFieldEdit
                .Type = esriFieldType.esriFieldTypeDouble
                .Name = "F_MEAS"
            End With
            pFieldsEdit.Field(2) = pField

            pField = New Field
            pFieldEdit = CType(pField, IFieldEdit)
            With pFieldEdit
                .Type = esriFieldType.esriFieldTypeDouble
                .Name = "T_MEAS"
            End With
            pFieldsEdit.Field(3) = pField

            pField = New Field
            pFieldEdit = CType(pField, IFieldEdit)
            With pFieldEdit
                .Type = esriFieldType.esriFieldTypeDouble
                .Name = "MDIFF"
            End With
            pFieldsEdit.Field(4) = pField

            pField = New Field
            pFieldEdit = CType(pField, IFieldEdit)
            With pFieldEdit
                .Type = esriFieldType.esriFieldTypeString
                .Name = "SrcFeatIds"
                .Length = 255
            End With
            pFieldsEdit.Field(5) = pField

            pField = New Field
            pFieldEdit = CType(pField, IFieldEdit)
            With pFieldEdit
                .Type = esriFieldType.esriFieldTypeString
                .Name = "Permanent_Identifier"
                .Length = 40
            End With
            pFieldsEdit.Field(6) = pField

            pFWS.CreateTable(pTabName, pFields, Nothing, Nothing, "")
            pTable = pFWS.OpenTable(pTabName)
            Return pTable

        Catch pCOMEx As COMException
            showErrorMessage(True, pCOMEx, "COM Error.")
            Return Nothing
        Catch pEx As Exception
            showErrorMessage(True, pEx, "HEM Error")
            Return Nothing
        End Try
    End Function

#End Region
    'end function
#Region "Function: CleanUpTabName"
    ''' <summary>
    ''' Drops everything up to and including the first dot, then once more. DB.OWNER.FLOW becomes
    ''' OWNER.FLOW and then FLOW; a name without dots is returned unchanged, and A.B.C.D keeps C.D.
    ''' </summary>
    Private Function CleanUpTabName(ByVal pName As String) As String
        Dim iPos As Integer

        Try
            iPos = InStr(pName, ".")
            If iPos > 0 Then
                pName = Right(pName, pName.Length - iPos)
                iPos = InStr(pName, ".")
                If iPos > 0 Then
                    pName = Right(pName, pName.Length - iPos)
                End If
            End If
            Return pName
        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
            Return Nothing
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            Return Nothing
        End Try
    End Function

#End Region
    'end function
#Region "CreateScratchWS"
    ''' <summary>
    ''' Creates the personal geodatabase &lt;path&gt;\&lt;name&gt;.mdb and opens it. Any error is
    ''' reported, and Nothing is returned.
    ''' </summary>
    Private Function CreateScratchWS(ByVal pDBPath As String, ByVal pDBName As String) As IWorkspace
        Dim pWSFact As IWorkspaceFactory, pWSName As IWorkspaceName, pWS As IWorkspace

        Try
            pWSFact = New AccessWorkspaceFactory
            pWSName = pWSFact.Create(pDBPath, pDBName, Nothing, 0)

            pWS = pWSFact.OpenFromFile(pDBPath & "\" & pDBName & ".mdb", 0)
            Return pWS

        Catch pCOMEx As COMException
            showErrorMessage(True, pCOMEx, "COM Error.")
            Return Nothing
        Catch pEx As Exception
            showErrorMessage(True, pEx, "HEM Error")
            Return Nothing
        End Try
    End Function

#End Region
    'end function
#Region "Sub: BuildIndexes"
    ''' <summary>
    ''' Adds a descending index named hemidx_2 on ReachCode. Unique=0 makes it unique, as for
    ''' UniRtAsEvt, and any other value makes it non-unique, as for event tables. Tables without a
    ''' ReachCode field are left alone.
    ''' </summary>
    Private Sub BuildIndexes(ByVal pTab As ITable, Optional ByVal Unique As Integer = 0)
        Dim pIndex2 As IIndexEdit, fieldPosition As Long
        Dim pFields2 As IFieldsEdit

        Try
            fieldPosition = pTab.Fields.FindField("ReachCode")
            If fieldPosition <> -1 Then
                pFields2 = New Fields
                pFields2.AddField(pTab.Fields.Field(fieldPosition))
                pIndex2 = New Index
                pIndex2.Name = "hemidx_2"
                pIndex2.Fields = CType(pFields2, IFields)
                If Unique = 0 Then pIndex2.IsUnique = True Else pIndex2.IsUnique = False
                pIndex2.IsAscending = False
                pTab.AddIndex(CType(pIndex2, IIndex))
            End If

        Catch pCOMEx As COMException
            showErrorMessage(True, pCOMEx, "COM Error.")
        Catch pEx As Exception
            showErrorMessage(True, pEx, "HEM Error")
        End Try
    End Sub

#End Region
    'end function    
#Region "RegisterNewTable: "

    ''' <summary>
    ''' Opens the .mdb at pWSName, compacts it, and registers the named table with an ObjectID
    ''' object-ID field. The exclusive schema lock is always handed back as shared in the Finally,
    ''' even if registration fails. Returns the table, or Nothing when it is not found or on error.
    ''' </summary>
    Private Function RegisterNewTable(ByVal pWSName As String, ByVal pTabName As String) As ITable
        Dim pOClass As IObjectClass, pClassSchema As IClassSchemaEdit, schemaLock As ISchemaLock
        Dim pFeatWS As IFeatureWorkspace, pDBCompact As IDatabaseCompact, pTable As ITable
        Dim pWorkspaceFactory As IWorkspaceFactory, pWS As IWorkspace

        Try
            pWorkspaceFactory = New AccessWorkspaceFactory
            pWS = pWorkspaceFactory.OpenFromFile(pWSName, 0)
            pDBCompact = CType(pWS, IDatabaseCompact)
            pDBCompact.Compact()

            pFeatWS = CType(pWS, IFeatureWorkspace)

            pTable = GetTableByName2(pTabName, pWS, "", False)

            If pTable Is Nothing = False Then
                pOClass = CType(pTable, IObjectClass)

                pClassSchema = CType(pOClass, IClassSchemaEdit)
                schemaLock = CType(pOClass, ISchemaLock)
                schemaLock.ChangeSchemaLock(esriSchemaLock.esriExclusiveSchemaLock)
                Try
                    pClassSchema.RegisterAsObjectClass("ObjectID", "defaults")
                Finally
                    schemaLock.ChangeSchemaLock(esriSchemaLock.esriSharedSchemaLock)
                End Try

                Return pTable
            Else
                Return Nothing
            End If

        Catch pCOMEx As COMException
            showErrorMessage(True, pCOMEx, "COM Error.")
            Return Nothing
        Catch pEx As Exception
            showErrorMessage(True, pEx, "HEM Error")
            Return Nothing
        End Try
    End Function

#End Region
    'end function
#Region "Sub: RunContinuousEvtQC"
    ''' <summary>
    ''' Logs each route feature's reach code with its M range to pSumPath. It then logs, for each
    ''' unique ReachCode from DataStatistics, the largest MMax among that reach's features. dMax
    ''' starts at 0, so features MMax 40 and 100 give 100. For a multi-event it also looks up the _M
    ''' table.
    ''' </summary>
    Private Sub RunContinuousEvtQC(ByVal pWorkspace As IWorkspace, ByVal pEvtFCName As String, ByVal pSumPath As String, ByVal pRtFC As IFeatureClass)
        Dim pSQLSyntax As ISQLSyntax
        Dim pFeatWS As IFeatureWorkspace, pTable As ITable, pFeatClass As IFeatureClass
        Dim bIsMultiEvent As Boolean
        Dim pDataStatistics As IDataStatistics, pEnumerator As IEnumerator
        Dim pQFilter As IQueryFilter, pCntQry As IQueryFilter
        Dim pMC As IMCollection, bContinue As Boolean, lngCnt As Long
        Dim pProgDlg As IProgressDialog2, pProgDlgFact As IProgressDialogFactory
        Dim pStepProg As IStepProgressor, pTrackCancel As ITrackCancel
        Dim sCurReach As String, pFeatCursor As IFeatureCursor, pFeat As IFeature

        Dim sTabName As String, sOwner As String, sDBName As String
        Dim sFeatWSname As String, pSearchCur As ICursor
        Dim pDSF As IDataset, dMax As Double

        Try
            pFeatWS = CType(pWorkspace, IFeatureWorkspace)

            pFeatClass = pFeatWS.OpenFeatureClass(pEvtFCName)

            'Makes sure that the featureclass exists and, for a multi event,
            'gets its stand-alone table.
            If pFeatClass Is Nothing Then
                AddToSummaryTextFile("No event featureclass found in workspace: " & pEvtFCName, pSumPath)
                Exit Sub
            Else
                bIsMultiEvent = IsMultiEvent(pFeatClass)
                If bIsMultiEvent = True Then
                    pDSF = CType(pFeatClass, IDataset)
                    pSQLSyntax = CType(pDSF.Workspace, ISQLSyntax)

                    sTabName = pDSF.Name
                    sOwner = ""
                    sDBName = ""
                    sFeatWSname = ""
                    pSQLSyntax.ParseTableName(sTabName, sDBName, sOwner, sFeatWSname)
                    pTable = GetTableByName2(pFeatClass.AliasName & "_M", pDSF.Workspace, sOwner, False)
                End If
                AddToSummaryTextFile("CONTINUOUS EVENT QC: " & pEvtFCName, pSumPath)
                pQFilter = New QueryFilter
                pCntQry = New QueryFilter
                pTrackCancel = New CancelTracker
                pProgDlgFact = New ProgressDialogFactory
                pProgDlg = CType(pProgDlgFact.Create(pTrackCancel, m_pApp.hWnd), IProgressDialog2)
                pProgDlg.CancelEnabled = True
                pProgDlg.Description = "Event Featureclass: " & pFeatClass.AliasName
                pProgDlg.Title = "HEM Continuous Event QC"
                pStepProg = CType(pProgDlg, IStepProgressor)
                pStepProg.MinRange = 0
                pStepProg.StepValue = 1

                lngCnt = 0

                pFeatCursor = pRtFC.Search(Nothing, False)
                pFeat = pFeatCursor.NextFeature
                Do Until pFeat Is Nothing
                    sCurReach = pFeat.Value(pFeat.Fields.FindField("ReachCode"))
                    pMC = CType(pFeat.ShapeCopy, IMCollection)
                    AddToSummaryTextFile("Reach: " & sCurReach & " Min: " & pMC.MMin & "  Max: " & pMC.MMax, pSumPath)
                    pFeat = pFeatCursor.NextFeature
                Loop

                bContinue = True

                pDataStatistics = New DataStatistics

                pFeatCursor = pRtFC.Search(Nothing, False)
                pDataStatistics.Cursor = CType(pFeatCursor, ICursor)
                pDataStatistics.Field = "ReachCode"

                pEnumerator = pDataStatistics.UniqueValues
                pStepProg.MaxRange = pDataStatistics.UniqueValueCount
                pStepProg.Message = "Checking Route " & lngCnt & " of " & pDataStatistics.UniqueValueCount

                pEnumerator.Reset()

                Do
                    sCurReach = pEnumerator.Current
                    dMax = 0.0
                    pQFilter.WhereClause = "ReachCode = '" & Replace(sCurReach, "'", "''") & "'"
                    pFeatCursor = pRtFC.Search(pQFilter, False)

                    pFeat = pFeatCursor.NextFeature

                    Do Until pFeat Is Nothing
                        pMC = CType(pFeat.ShapeCopy, IMCollection)
                        If dMax < pMC.MMax Then dMax = pMC.MMax
                        pFeat = pFeatCursor.NextFeature
                    Loop

                    AddToSummaryTextFile("Reach: " & sCurReach & " MMax: " & dMax, pSumPath)
                    pSearchCur = Nothing
                    GC.Collect()

                    pStepProg.Step()

                    lngCnt = lngCnt + 1

                    pStepProg.Message = "Processing Route " & lngCnt & " of " & pDataStatistics.UniqueValueCount

                    bContinue = pEnumerator.MoveNext

                    If bContinue = False Then
                        Exit Do
                    End If
                Loop

                pProgDlg.HideDialog()
                pTrackCancel = Nothing
                pStepProg = Nothing
                pProgDlg = Nothing
            End If

        Catch pCOMEx As COMException
            showErrorMessage(True, pCOMEx, "COM Error.")
        Catch pEx As Exception
            showErrorMessage(True, pEx, "HEM Error")
        End Try
    End Sub

#End Region
    'end function
#Region "Function: CreateSummaryTextFile"
    ''' <summary>
    ''' Creates or overwrites HEMContEvtQC_&lt;timestamp&gt;.txt with a header naming both outputs.
    ''' Returns its full path, or Nothing on any error, which OnClick treats as a stop.
    ''' </summary>
    Private Function CreateSummaryTextFile(ByVal pFoldPath As String, ByVal pDateStr As String) As String
        Dim sSummFile As String, pWriter As StreamWriter

        sSummFile = "HEMContEvtQC_" & pDateStr & ".txt"

        Try
            pWriter = New StreamWriter(pFoldPath & "\" & sSummFile)
            pWriter.WriteLine("NHD Continuous Event QC")
            pWriter.WriteLine(Now)
            pWriter.WriteLine("")
            pWriter.WriteLine("Output Database: " & pFoldPath & "\" & "HEMContEvtQC_" & _
                    pDateStr & ".mdb")
            pWriter.WriteLine("Output Textfile: " & pFoldPath & "\" & "HEMContEvtQC_" & _
                    pDateStr & ".txt")
            pWriter.WriteLine("")
            pWriter.WriteLine("")
            pWriter.Close()

            Return pFoldPath & "\" & sSummFile
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

#End Region
    'end function 
#Region "Sub: AddToSummaryTextFile"
    ''' <summary>
    ''' Opens, appends one line and closes on every call, so the file holds all lines written before
    ''' any abort. Exceptions are not caught here and reach the caller's handler.
    ''' </summary>
    Private Sub AddToSummaryTextFile(ByVal pStr As String, ByVal pTxtPath As String)
        Dim w As StreamWriter
        w = File.AppendText(pTxtPath)
        w.WriteLine(pStr)
        w.Close()
    End Sub

#End Region
    'end function

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            ' Enabled once the host application is known. Whether a suitable workspace or database
            ' is selected is checked only when the command runs.
            Try
                If m_pApp Is Nothing Then Return False
                Return True
            Catch pCOMEx As COMException
                showErrorMessage(True, pCOMEx, "COM Error.")
            Catch pEx As Exception
                showErrorMessage(True, pEx, "HEM Error")
            End Try
        End Get
    End Property
#End Region
End Class
