' Clears named graphic elements from the focus map, logs and reports errors, and checks HEM event
' feature classes before they are used. Every error path goes through logError, which first makes
' the My Documents\HEM folder, then the log file, then trims the file by size, and only then
' appends an entry. showErrorMessage can log before it shows a message box, and the two check
' functions report their failures through it. verifyTempDir shares a module flag with logError so
' that a folder failure is logged once rather than recursing.
Imports System.IO
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.EditorExt
Imports ESRI.ArcGIS.NetworkAnalysis
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.esriSystem.esriUnitSystem
Imports ESRI.ArcGIS.Geodatabase.esriWorkspaceType
Imports ESRI.ArcGIS.Geodatabase.esriFeatureType
Imports ESRI.ArcGIS.Geodatabase.esriDatasetType
Imports ESRI.ArcGIS.esriSystem.tagRECT
Imports ESRI.ArcGIS.CartoUI
Imports ESRI.ArcGIS.Location
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports DORDEZO.modUtils

Partial Public Module mdlShared
#Region " Get/Set Application Framework "


#End Region

    ''' <summary>
    ''' Numbering starts at 1 and rises by one through every member, blank lines included, so
    ''' MetaDatasetCredit is 28. Inserting a member shifts every later value, which matters wherever
    ''' these numbers are stored or compared.
    ''' </summary>
    Public Enum HEMConfig
        AreaEventsValidate = 1
        AreaEventsAllowNullReachcode
        DrawHEMGraphics
        MetadataAutoStart
        MetadataRequiredFields
        ToggleSrcFtrAutoStart
        RouteLocationCandidateOpt
        RouteLocationSuppMtd
        RouteLocationRound

        ''' <summary>
        ''' Numbering carries on across the blank line, so this member is 10.
        ''' </summary>
        MetadataUseDefaultContInfo
        ContInfoContOrg
        ContInfoAddType
        ContInfoAddress
        ContInfoCity
        ContInfoState
        ContInfoPostalCode
        ContInfoTelephone
        ContInfoInstructions
        ContInfoEmail

        MetaProcDesc
        MetaAttAccRpt
        MetaLogicConsistRpt
        MetaCompleteRpt
        MetaHorizPosAccRpt
        MetaVertPosAccRpt

        MetaStandardName
        MetaStandardVersion
        MetaDatasetCredit

    End Enum

#Region "Support code"

    ''' <summary>
    ''' Deletes every focus-map element with one of the seven listed names. It refreshes the
    ''' graphics phase over the union of the deleted elements' envelopes, so only the area they
    ''' covered is redrawn.
    ''' </summary>
    Public Sub ClearSyncElement()
        Dim pEnv As IEnvelope
        Try
            Dim pGraphicsContainer As IGraphicsContainer
            Dim pMap As IMap
            Dim pMxDoc As IMxDocument
            Dim pElement As IElement
            Dim pElementProps As IElementProperties

            pMxDoc = Application.Document
            pMap = pMxDoc.FocusMap
            pGraphicsContainer = pMap
            pGraphicsContainer.Reset()
            pElement = pGraphicsContainer.Next
            Do Until pElement Is Nothing
                pElementProps = pElement
                If pElementProps.Name = "NHD_EVENT_ELEMENT" Or pElementProps.Name = "GOX" Or pElementProps.Name = "NHD_SYNC_EVENT" _
                    Or pElementProps.Name = "NHD_EVENT_OVERLAP" Or pElementProps.Name = "NHD_EVENT_GAP" _
                    Or pElementProps.Name = "NHD_SPLIT_EVENT" Or pElementProps.Name = "NHD_MERGE_EVENT" Then

                    ' The first match seeds the envelope and later matches widen it, so each
                    ' refresh covers every element removed so far.
                    If pEnv Is Nothing Then
                        pEnv = pElement.Geometry.Envelope
                    Else
                        pEnv.Union(pElement.Geometry.Envelope)
                    End If

                    pMxDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pEnv)
                    pGraphicsContainer.DeleteElement(pElement)
                End If
                pElement = pGraphicsContainer.Next

            Loop

            ' If nothing matched, pEnv is still Nothing, and the refresh then takes no envelope to
            ' limit it.
            pMxDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pEnv)
        Catch ex As COMException
            logError(ex)
        Catch ex As Exception
            logError(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Clears the flags of the Utility Network Analyst extension when it holds at least one
    ''' network. Then it removes only three element names, a subset of those ClearSyncElement
    ''' removes.
    ''' </summary>
    Public Sub ClearElements()
        Dim pEnv As IEnvelope
        Try

            Dim pNACommand As INetworkAnalysisExtFlags
            pNACommand = Application.FindExtensionByName("Utility Network Analyst")

            Dim pNAExt As INetworkAnalysisExt
            pNAExt = pNACommand
            ' Flags are cleared only when a network is loaded.
            If pNAExt.NetworkCount > 0 Then
                pNACommand.ClearFlags()
            End If

            Dim pGraphicsContainer As IGraphicsContainer
            Dim pMap As IMap
            Dim pMxDoc As IMxDocument
            Dim pElement As IElement
            Dim pElementProps As IElementProperties

            pMxDoc = Application.Document
            pMap = pMxDoc.FocusMap
            pGraphicsContainer = pMap
            pGraphicsContainer.Reset()
            pElement = pGraphicsContainer.Next
            Do Until pElement Is Nothing
                pElementProps = pElement
                If pElementProps.Name = "NHD_EVENT_ELEMENT" Or pElementProps.Name = "GOX" Or pElementProps.Name = "NHD_SYNC_EVENT" Then

                    pGraphicsContainer.DeleteElement(pElement)
                End If
                pElement = pGraphicsContainer.Next

            Loop

            ' pEnv is never assigned in this method, so this refresh has no envelope to limit it.
            pMxDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pEnv)
        Catch ex As COMException
            logError(ex)
        Catch ex As Exception
            logError(ex)
        Finally
        End Try
    End Sub


    ''' <summary>
    ''' Returns the text after the first dot. For "db.owner.Table", InStr gives 3 and Len gives 14,
    ''' so Right keeps 11 characters: "owner.Table". With no dot, InStr is 0 and the whole name is
    ''' returned.
    ''' </summary>
    Public Function truncName(ByVal objectName As String) As String

        Try
            Dim x As Integer
            Dim y As Integer
            x = InStr(objectName, ".")
            y = Len(objectName)
            truncName = Microsoft.VisualBasic.Right(objectName, y - x)

        Catch ex As Exception
            logError(ex)
            truncName = Nothing
        End Try
    End Function

#End Region

#Region "HEM Error Logging"

    ''' <summary>
    ''' Creates an empty log file when none exists. The stream from Create is closed at once so no
    ''' handle stays open. It needs the HEM folder to exist already, which is why logError calls
    ''' verifyTempDir first, and it swallows every error.
    ''' </summary>
    Private Sub verifyErrorLog()
        Dim outFolder As DirectoryInfo
        Dim outFile As FileInfo

        Try

            Dim Path As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            Path = Path & "\HEM\HEMErrorLog.txt"

            outFile = New FileInfo(Path)

            If Not (outFile.Exists) Then
                outFile.Create().Close()

            End If

        Catch ex As Exception

        Finally
            outFolder = Nothing
            outFile = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Deletes and recreates the log once it passes 100,000 bytes. For example, 150,000 / 100 /
    ''' 1000 = 1.5, so the file is reset, while exactly 100,000 gives 1 and is kept.
    ''' </summary>
    Private Sub verifyErrorLogSize()
        Dim nhdErrLog As FileInfo
        Try
            Dim Path As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            Path = Path & "\HEM\HEMErrorLog.txt"

            ' If the file is absent, reading Length throws, and the empty catch leaves things
            ' unchanged.
            nhdErrLog = New FileInfo(Path)

            ' Error file too large (> 100K) then delete it
            If (nhdErrLog.Length / 100) / 1000 > 1 Then
                nhdErrLog.Delete()
                ' A fresh FileInfo is built so that Exists reflects the state after the delete.
                nhdErrLog = New FileInfo(Path)
                If Not (nhdErrLog.Exists) Then
                    nhdErrLog.Create().Close()
                End If

            End If

        Catch ex As Exception

        Finally
            nhdErrLog = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Order matters: folder, then file, then size trim, then append. Each step depends on the one
    ''' before it, and all failures are swallowed so logging never throws back to the caller.
    ''' </summary>
    Public Sub logError(ByVal ex As Exception)
        Dim outFolder As DirectoryInfo
        Dim ErrLogFile As FileInfo

        Try
            Dim Path As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            Path = Path & "\HEM\HEMErrorLog.txt"

            ' Ensure error file directory exists 
            verifyTempDir()
            ' Ensure error file exists
            verifyErrorLog()

            ' Ensure error file size is managed
            verifyErrorLogSize()

            ErrLogFile = New FileInfo(Path)

            ' Write current error
            If Not ErrLogFile Is Nothing Then
                Dim txtFile As StreamWriter = ErrLogFile.AppendText()

                ' Each entry is five lines: local timestamp, declaring type of the failing method,
                ' message, base exception text and a separator line.
                txtFile.WriteLine(Now)
                txtFile.WriteLine("From: " & ex.TargetSite.DeclaringType.ToString)
                txtFile.WriteLine("Error Message: " & ex.Message)
                txtFile.WriteLine("Base Exception: " & ex.GetBaseException.ToString)
                txtFile.WriteLine("***************************")

                txtFile.Close()

            End If

        Catch ex2 As Exception

        Finally
            outFolder = Nothing
            ErrLogFile = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' When ErrorLog is True, the exception is written to the log and the message box points the
    ''' user to the log path. Otherwise only the message and time are shown.
    ''' </summary>
    Public Sub showErrorMessage(ByVal ErrorLog As Boolean, ByVal ex As Exception, Optional ByVal Title As String = "HEM Error.")
        Dim strErrorLogMessage As String
        Try
            If ErrorLog = True Then

                strErrorLogMessage = vbNewLine & "For detail error information see: " & vbNewLine
                strErrorLogMessage = strErrorLogMessage & "My Documents\HEM\"
                strErrorLogMessage = strErrorLogMessage & "HEMErrorLog.txt"
                logError(ex)
            Else
                strErrorLogMessage = ""
            End If

            MsgBox("Message --- " & ex.Message & vbNewLine & _
                    "Time: " & Now & vbNewLine & _
                    strErrorLogMessage, _
                   MsgBoxStyle.Exclamation, _
                   Title)
        Catch ex2 As Exception
            ' A failure while showing the message is logged, not shown.
            logError(ex2)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Set while verifyTempDir is logging its own failure. logError calls verifyTempDir again, and
    ''' without this flag a folder that cannot be created would start an endless
    ''' logError/verifyTempDir cycle. With it, the inner call skips logging and returns.
    ''' </summary>
    Private m_bLoggingTempDirError As Boolean

    ' Check/Make temp directory
    Public Sub verifyTempDir()
        Dim Path As String

        Dim outDir As DirectoryInfo

        Try

            Path = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            Path = Path & "\HEM"
            outDir = New DirectoryInfo(Path)

            If (Not outDir.Exists) Then
                outDir.Create()
            End If
            outDir = Nothing

        Catch ex As Exception
            If Not m_bLoggingTempDirError Then
                m_bLoggingTempDirError = True
                logError(ex)
                m_bLoggingTempDirError = False
            End If
        Finally
            outDir = Nothing
        End Try
    End Sub

#Region "Common Functions"

    ''' <summary>
    ''' Returns True when the track table has no named events, or when every event feature class
    ''' that is found has a PERMANENT_IDENTIFIER field. Otherwise it lists the classes lacking that
    ''' field, tells the user to convert them, and returns False. Names whose feature class is not
    ''' found are skipped, not reported. Any exception is shown, logged and returns False.
    ''' </summary>
    Function CheckHEMNHDFormat(ByVal pWorkspace As IWorkspace, Optional ByVal pTableHEMTrack As ITable = Nothing) As Boolean
        Dim pCursor As ICursor = Nothing
        Dim pQFilter As IQueryFilter = New QueryFilterClass
        Dim pEvntName As String
        Dim pFC As IFeatureClass
        Dim pFWS As IFeatureWorkspace
        Dim pRow As IRow
        Dim pDataset As IDataset
        Dim pSQLSyntax As ISQLSyntax
        Dim eventsUpgradeNeeded As String = ""

        Try
            pFWS = pWorkspace
            If pTableHEMTrack Is Nothing Then
                ' get HEM Track to lookup NHD events
                pTableHEMTrack = GetHEMTrackTable(pFWS, Nothing, True)
            End If

            ' loop through HEM_TRACK.EVT_NAME.
            pDataset = pTableHEMTrack

            ' Obtain the formated table name
            pSQLSyntax = pWorkspace
            Dim tName As String = pDataset.Name
            Dim db As String = ""
            Dim tab As String = ""
            Dim own As String = ""
            ' Splitting the qualified track table name yields its owner, and that owner is passed
            ' to GetFCByName2 when each event feature class is looked up.
            pSQLSyntax.ParseTableName(tName, db, own, tab)

            pQFilter.WhereClause = "EVENT_NAME is not null"
            ' No named events counts as up to date.
            If pTableHEMTrack.RowCount(pQFilter) = 0 Then
                ' No track doesn't mean not upgraded
                Return True
            End If

            pCursor = pTableHEMTrack.Search(pQFilter, False)
            pRow = pCursor.NextRow
            Do While Not pRow Is Nothing
                pEvntName = pRow.Value(pRow.Fields.FindField("EVENT_NAME"))
                ' If there is a record then find event
                pFC = GetFCByName2(pEvntName, pWorkspace, own)

                ' Check if FC was found, if not bail.
                If Not pFC Is Nothing Then
                    ' Check for PERMANENT_IDENTIFIER field, add name to event list if not found
                    If pFC.Fields.FindField("PERMANENT_IDENTIFIER") = -1 Then
                        ' Builds a list such as "A, B, ", which is trimmed after the loop.
                        eventsUpgradeNeeded &= pEvntName & ", "
                    End If
                End If
                pRow = pCursor.NextRow
            Loop

            If eventsUpgradeNeeded = "" Then
                Return True
            End If

            'Remove the extra comma and space from the last event name
            eventsUpgradeNeeded = Microsoft.VisualBasic.Left(eventsUpgradeNeeded, eventsUpgradeNeeded.Length - 2)

            MsgBox("The following HEM Event Featureclasses need to be upgraded to match the NHD v2.0 data model:" & vbCrLf & _
                    eventsUpgradeNeeded & vbCrLf & vbCrLf & _
                    "You must use the ArcCatalog HEM 'Convert HEM Events to latest format' tool before continuing.", _
                    MsgBoxStyle.Critical, "Convert HEM Events Needed")
            Return False

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
            Return False
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            Return False
        Finally
            pCursor = Nothing
            pFWS = Nothing
            pQFilter = Nothing
            pCursor = Nothing
            pRow = Nothing
            pFC = Nothing
            System.GC.Collect()
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when the target event class's ReachResolution and the first selected
    ''' flowline's Resolution are non-blank and equal after trimming. Each failed check shows its
    ''' own message and returns False.
    ''' </summary>
    Public Function VerifyResolution(ByVal pEvtFC As IFeatureClass, ByVal pFlowlineFSel As IFeatureSelection) As Boolean
        Dim pFtrcur As IFeatureCursor = Nothing
        Try
            Dim pFtr As IFeature
            Dim pFCResolutionValue As String = ""
            Dim pFlowResolutionValue As String = ""

            Try
                ' A missing field makes FindField return -1 and Field(-1) throw, so the inner
                ' catch falls back to an empty value.
                pFCResolutionValue = pEvtFC.Fields.Field(pEvtFC.Fields.FindField("ReachResolution")).DefaultValue
            Catch ex As Exception
                pFCResolutionValue = ""
            End Try

            If pFCResolutionValue = "" Then
                ' Grab the first feature from the event file and get its ReachResolution
                If pEvtFC.FeatureCount(Nothing) > 0 Then
                    pFtrcur = pEvtFC.Search(Nothing, False)
                    pFtr = pFtrcur.NextFeature
                    pFCResolutionValue = pFtr.Value(pFtr.Fields.FindField("ReachResolution"))
                End If
            End If

            If Trim(pFCResolutionValue) = "" Then
                MsgBox("Could not find resolution of target event featureclass. Import flowlines stopped.", vbInformation, "HEM: Import Flowlines")
                Return False
            End If

            ' Only the first selected flowline's Resolution is compared. An empty selection leaves
            ' pFtr Nothing, and the outer catch reports the error and returns False.
            If Not pFtrcur Is Nothing AndAlso Marshal.IsComObject(pFtrcur) Then Marshal.ReleaseComObject(pFtrcur)
            pFtrcur = Nothing
            ' The selection set's Search hands back its cursor through the last argument, which
            ' refills pFtrcur after the release above.
            pFlowlineFSel.SelectionSet.Search(Nothing, False, pFtrcur)
            pFtr = pFtrcur.NextFeature
            ' A flowline class without a Resolution field leaves the value blank, which is
            ' reported below.
            If pFtr.Fields.FindField("Resolution") > -1 Then
                pFlowResolutionValue = pFtr.Value(pFtr.Fields.FindField("Resolution"))
            End If

            If Trim(pFlowResolutionValue) = "" Then
                MsgBox("Could not find resolution of source flowlines. Import flowlines stopped.", vbInformation, "HEM: Import Flowlines")
                Return False
            End If

            ' Both sides are trimmed, so "High " matches "High".
            If Trim(pFlowResolutionValue) <> Trim(pFCResolutionValue) Then
                MsgBox("Cannot import flowlines with a different resolution than the target event featureclass.", vbInformation, "HEM: Import Flowlines")
                Return False
            End If

            pFtr = Nothing
            If Not pFtrcur Is Nothing AndAlso Marshal.IsComObject(pFtrcur) Then Marshal.ReleaseComObject(pFtrcur)
            pFtrcur = Nothing

            Return True

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
            Return False
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            Return False
        Finally
            ' Runs on every exit, the early returns included. The earlier releases set pFtrcur to
            ' Nothing, so no cursor is released twice.
            If Not pFtrcur Is Nothing AndAlso Marshal.IsComObject(pFtrcur) Then Marshal.ReleaseComObject(pFtrcur)
        End Try
    End Function

#End Region


End Module
