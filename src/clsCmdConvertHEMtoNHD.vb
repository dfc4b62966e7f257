Imports System
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ArcCatalog
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.EditorExt
''' <summary>
''' These GUIDs identify the registered COM class and its interfaces. Changing them registers a
''' separate command and leaves the old registration behind.
''' </summary>
<ComClass(clsCmdConvertHEMtoNHD.ClassId, clsCmdConvertHEMtoNHD.InterfaceId, clsCmdConvertHEMtoNHD.EventsId), _
ProgId("DORDEZO.clsCmdConvertHEMtoNHD")> _
Public NotInheritable Class clsCmdConvertHEMtoNHD
    Inherits BaseCommand

    Private m_pApp As IApplication
    Private m_pGxDatabase As IGxDatabase
    Private m_pWorkspace As IWorkspace
    Private m_pHEMEventTables As ITable
    Private m_sSummaryText As String
    Private m_sGeomType As String
    Private m_sProcessOrg As String

#Region "COM GUIDs"
    Public Const ClassId As String = "f2bfabe5-5903-4dc3-a3d3-9027660242ae"
    Public Const InterfaceId As String = "0d76a908-4196-4c10-ad0b-42aafc2982c4"
    Public Const EventsId As String = "fd528d09-6195-4989-8e43-7ab8200e04ae"
#End Region

#Region "COM Registration Function(s)"
    <ComRegisterFunction(), ComVisibleAttribute(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)
    End Sub

    <ComUnregisterFunction(), ComVisibleAttribute(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)
    End Sub

#Region "ArcGIS Component Category Registrar generated code"
    ''' <summary>
    ''' The command is registered in the GxCommands component category, which makes it available as
    ''' an ArcCatalog command.
    ''' </summary>
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        Dim sKeyName As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        GxCommands.Register(sKeyName)

    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim sKeyName As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        GxCommands.Unregister(sKeyName)

    End Sub

#End Region
#End Region


    Public Sub New()
        MyBase.m_category = "PNW HEM Tools"
        MyBase.m_caption = "Convert HEM to NHD"
        MyBase.m_message = "Convert HEM to NHD"
        MyBase.m_toolTip = "Convert HEM to NHD"
        MyBase.m_name = "Convert HEM to NHD"

        Try
            ' The toolbar image is an embedded resource named after the class. If it is missing,
            ' the error is only traced and the command is created without an image.
            Dim bitmapResourceName As String = Me.GetType().Name & ".bmp"
            MyBase.m_bitmap = New Bitmap(Me.GetType(), bitmapResourceName)
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try

    End Sub

    ''' <summary>
    ''' The command is enabled only when the hook is an ArcCatalog application (IGxApplication).
    ''' With any other hook, m_pApp is still stored but the command stays disabled.
    ''' </summary>
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then
            m_pApp = CType(hook, IApplication)
            If TypeOf hook Is IGxApplication Then
                m_enabled = True
            Else
                m_enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' IsValidNHDCheckout reads m_pGxDatabase, which is set only by the Enabled getter. The
    ''' framework has to query Enabled before OnClick runs, or the check sees a stale or empty
    ''' database.
    ''' </summary>
    Public Overrides Sub OnClick()
        Try
            ' Test for ensure the tool is only run on NHD Workspaces 
            If (IsValidNHDCheckout(m_pGxDatabase) = False) Then
                MsgBox("You must select a valid NHD 2.0 database.")
                Exit Sub
            End If
            'Declarations
            Dim pWorkspace As IWorkspace = Nothing
            Dim pGxApp As IGxApplication = CType(m_pApp, IGxApplication)
            Dim pGxObject As IGxObject = pGxApp.SelectedObject
            If TypeOf pGxObject Is IGxDatabase Then
                Dim pGxDatabase As IGxDatabase = CType(pGxObject, IGxDatabase)
                pWorkspace = pGxDatabase.Workspace
                Dim pWS2 As IWorkspace2 = CType(pWorkspace, IWorkspace2)
                'Check that HEM_EVENT_TABLES exists.  This table is required to complete successfully.
                Dim bTableExists As Boolean = pWS2.NameExists(esriDatasetType.esriDTTable, "HEM_EVENT_TABLES")
                If Not bTableExists Then
                    MsgBox("ERROR: The HEM_EVENT_TABLES table does not exist.", MsgBoxStyle.Critical, "Convert to NHD")
                    Exit Sub
                End If
                ''Added 12/16/16
                m_pHEMEventTables = GetTableByName("HEM_EVENT_TABLES", pWorkspace, "")

                Dim nFields As Integer = m_pHEMEventTables.Fields.FieldCount
                Dim bIsConverted As Boolean = True
                'Call function to determine if HEM has already been converted to NHD.  Don't allow if it has.
                bIsConverted = CheckForHEMConversion()
                ' CheckForHEMConversion returns True when no HEM_EVENT_TABLES row has a
                ' HEMtoNHDDate, so True here means conversion is allowed. It also returns False
                ' after an error, which leads to the "already converted" message as well.
                If bIsConverted = False Then
                    MsgBox("HEM data has already been converted to NHD format.  You may not convert again.", _
                        MsgBoxStyle.OkOnly, _
                        "HEM: Convert HEM to NHD")
                    Exit Sub
                End If
                'Display a warning to users that once data has been converted they will not be able to edit.
                If MsgBoxResult.Ok = MsgBox("IMPORTANT: You will not be able to edit the HEM event tables once " _
                    & "they have been converted to NHD format." & vbNewLine & vbNewLine & _
                    "Do you wish to proceed?", MsgBoxStyle.OkCancel) Then
                    'The functions that follow the display of the HEM summary text box
                    'require that the user put in the processing organization code
                    m_sProcessOrg = InputBox("Enter Processing Organization Code", "HEM: HEM to NHD")
                    If m_sProcessOrg = "" Then
                        Exit Sub
                    End If
                    'Begin writing text to summary text
                    m_sSummaryText = "SUMMARY OF HEM TO NHD CONVERSION"
                    ' Cancelling the processing organization prompt stops the run.
                    ' The text InputBox returns is written to NHDProcessingParameters later.
                    m_sSummaryText = m_sSummaryText & vbNewLine & "---------------------------------------------------"
                    m_sSummaryText = m_sSummaryText & vbNewLine & "HEM to NHD conversion started at " _
                    & Now()
                    'Convert HEM events to NHD events.
                    Dim bConvertHEMSuccess As Boolean = ConvertHEMToNHD(CType(pWorkspace, IFeatureWorkspace))
                    If bConvertHEMSuccess = False Then
                        System.Windows.Forms.Cursor.Current = Cursors.Default
                        MsgBox("ConvertHEMtoNHD main function failed!")
                        ' The failed conversion's edit session is closed without saving its edits.
                        CType(pWorkspace, IWorkspaceEdit).StopEditOperation()
                        CType(pWorkspace, IWorkspaceEdit).StopEditing(False)
                        'reset all text values in HEMtoNHDDate field.
                        ResetHEMtoNHDDateField()
                        Exit Sub
                        ''ADDED 11-Jan-2017
                    Else
                        'update processing parameters table with processing org code
                        Dim bUpdateNHDPP As Boolean = UpdateNHDProcessingParameters()
                        If bUpdateNHDPP = False Then
                            System.Windows.Forms.Cursor.Current = Cursors.Default
                            MsgBox("UpdateNHDProcessingParameters function failed!")
                            'reset all text values in HEMtoNHDDate field.
                            ResetHEMtoNHDDateField()
                            Exit Sub
                        End If
                        MsgBox("HEM to NHD conversion was successful.", MsgBoxStyle.OkOnly, "HEM: Convert HEM to NHD")
                        'Complete summary text
                        m_sSummaryText = m_sSummaryText & vbNewLine & "HEM to NHD conversion ended at " & Now()
                        'Open summary text box
                        Dim frmSummary As New frmTextReport
                        frmSummary.Application = m_pApp
                        'Assign report text
                        frmSummary.txtTextReport.Text = m_sSummaryText
                        frmSummary.Text = "HEM: Convert HEM to NHD Summary"
                        frmSummary.ShowDialog()
                        frmSummary = Nothing

                    End If

                Else
                    Exit Sub
                End If
            Else
                MsgBox("Must select a database.", MsgBoxStyle.Information, "HEM: Convert HEM to NHD")
            End If

        Catch ex As System.Runtime.InteropServices.COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Besides reporting the state, this getter caches the selected database in m_pGxDatabase for
    ''' OnClick. When an exception is caught, no value is returned, so the property yields False.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Try
                Dim bOpenDatabase As Boolean = False
                m_pGxDatabase = Nothing
                If m_pApp Is Nothing Then
                    Return False
                End If
                If TypeOf m_pApp Is IGxApplication Then
                    Dim pGxApp As IGxApplication = CType(m_pApp, IGxApplication)
                    Dim pGxObject As IGxObject = pGxApp.SelectedObject
                    If TypeOf pGxObject Is IGxDatabase Then
                        m_pGxDatabase = CType(pGxObject, IGxDatabase)
                        bOpenDatabase = True
                    End If
                End If
                Return bOpenDatabase

            Catch ex As System.Runtime.InteropServices.COMException
                showErrorMessage(True, ex, "COM Error.")
            Catch ex As Exception
                showErrorMessage(True, ex, "HEM Error")
            Finally
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Converts points, then lines, then areas. For each geometry the passes run in order: delete,
    ''' update, add, then stamp HEM_EVENT_TABLES. Any failed step returns False at once, and the
    ''' remaining geometries are not processed.
    ''' </summary>
    Private Function ConvertHEMToNHD(ByVal pFeatWorkspace As IFeatureWorkspace) As Boolean
        Try
            Dim pWS2 As IWorkspace2 = CType(pFeatWorkspace, IWorkspace2)
            Dim pWsEdit As IWorkspaceEdit = CType(pFeatWorkspace, IWorkspaceEdit)
            Dim pAreaHEMFC As IFeatureClass
            Dim pLineHEMFC As IFeatureClass
            Dim pPointHEMFC As IFeatureClass
            Dim pAreaNHDFC As IFeatureClass
            Dim pLineNHDFC As IFeatureClass
            Dim pPointNHDFC As IFeatureClass
            m_pWorkspace = pFeatWorkspace
            Dim bOK As Boolean

            'ADDED for NHD 1.06
            pWsEdit.StartEditing(True)
            ' All three geometry types share this one edit operation, so on success they are saved
            ' together by the StopEditing call at the end.
            pWsEdit.StartEditOperation()
            'First, Check to see features exist in HEM point, line, area and if so do point, line ,area conversion
            'CONVERT POINTS
            Dim bPointFCExists As Boolean = pWS2.NameExists(esriDatasetType.esriDTFeatureClass, "NHDPointEventFC") _
                AndAlso pWS2.NameExists(esriDatasetType.esriDTFeatureClass, "HEMPointEventFC")
            ' Both the NHD and the HEM event class of the same geometry must exist before they
            ' are fetched by name.
            If bPointFCExists Then
                'Get HEM and NHD point feature classes
                pPointHEMFC = GetFCByName("HEMPointEventFC", pFeatWorkspace)
                pPointNHDFC = GetFCByName("NHDPointEventFC", pFeatWorkspace)
                ' m_sGeomType has to be set before the passes, because each pass uses it in its
                ' summary line.
                m_sGeomType = "point"
                'Delete features from NHD that no longer exist in HEM
                bOK = DeleteFromNHD(pPointHEMFC, pPointNHDFC)
                If bOK = False Then
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                    MsgBox("Point deletions failed!")
                    Return False
                End If
                ' All three passes match features on Permanent_Identifier. Deletion handles
                ' NHD-only features, update handles features in both classes, and addition handles
                ' HEM-only features.
                bOK = UpdateNHDFromHEM(pPointHEMFC, pPointNHDFC)
                If bOK = False Then
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                    MsgBox("Point modifications failed!")
                    Return False
                End If
                ' Running additions after the update pass keeps the update pass from comparing
                ' features that were just copied from HEM.
                bOK = AddToNHD(pPointHEMFC, pPointNHDFC)
                If bOK = False Then
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                    MsgBox("Point additions failed!")
                    Return False
                End If
                ' The HEM_EVENT_TABLES rows are stamped only after all three passes for this
                ' geometry have succeeded.
                bOK = UpdateHEMEventTables("HEMPointEventFC")
                If bOK = False Then
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                    MsgBox("Update of HEM_EVENT_TABLES failed!")
                    Return False
                End If
            Else
                m_sSummaryText = m_sSummaryText & vbNewLine & "There was not a HEM and NHD point feature class pair to convert."
            End If 'bPointFCExists
            'CONVERT LINES
            Dim bLineFCExists As Boolean = pWS2.NameExists(esriDatasetType.esriDTFeatureClass, "NHDLineEventFC") _
                AndAlso pWS2.NameExists(esriDatasetType.esriDTFeatureClass, "HEMLineEventFC")
            If bLineFCExists Then
                'Get HEM and NHD line feature classes
                pLineHEMFC = GetFCByName("HEMLineEventFC", pFeatWorkspace)
                pLineNHDFC = GetFCByName("NHDLineEventFC", pFeatWorkspace)
                m_sGeomType = "line"
                'Delete features from NHD that no longer exist in HEM
                bOK = DeleteFromNHD(pLineHEMFC, pLineNHDFC)
                If bOK = False Then
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                    MsgBox("Line deletions failed!")
                    Return False
                End If
                bOK = UpdateNHDFromHEM(pLineHEMFC, pLineNHDFC)
                If bOK = False Then
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                    MsgBox("Line modifications failed!")
                    Return False
                End If
                bOK = AddToNHD(pLineHEMFC, pLineNHDFC)
                If bOK = False Then
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                    MsgBox("Line additions failed!")
                    Return False
                End If
                'Update HEMtoNHDDate field in HEM_EVENT_TABLES
                bOK = UpdateHEMEventTables("HEMLineEventFC")
                If bOK = False Then
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                    MsgBox("Update of HEM_EVENT_TABLES failed!")
                    Return False
                End If
            Else
                m_sSummaryText = m_sSummaryText & vbNewLine & "There was not a HEM and NHD line feature class pair to convert."
            End If 'bLineFCExists
            'CONVERT AREAS
            Dim bAreaFCExists As Boolean = pWS2.NameExists(esriDatasetType.esriDTFeatureClass, "NHDAreaEventFC") _
                AndAlso pWS2.NameExists(esriDatasetType.esriDTFeatureClass, "HEMAreaEventFC")
            If bAreaFCExists Then
                'Get HEM and NHD area feature classes
                pAreaHEMFC = GetFCByName("HEMAreaEventFC", pFeatWorkspace)
                pAreaNHDFC = GetFCByName("NHDAreaEventFC", pFeatWorkspace)
                m_sGeomType = "area"
                'Delete features from NHD that no longer exist in HEM
                bOK = DeleteFromNHD(pAreaHEMFC, pAreaNHDFC)
                If bOK = False Then
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                    MsgBox("Area deletions failed!")
                    Return False
                End If
                bOK = UpdateNHDFromHEM(pAreaHEMFC, pAreaNHDFC)
                If bOK = False Then
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                    MsgBox("Area modifications failed!")
                    Return False
                End If
                bOK = AddToNHD(pAreaHEMFC, pAreaNHDFC)
                If bOK = False Then
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                    MsgBox("Area additions failed!")
                    Return False
                End If
                'Update HEMtoNHDDate field in HEM_EVENT_TABLES
                bOK = UpdateHEMEventTables("HEMAreaEventFC")
                If bOK = False Then
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                    MsgBox("Update of HEM_EVENT_TABLES failed!")
                    Return False
                End If
            Else
                m_sSummaryText = m_sSummaryText & vbNewLine & "There was not a HEM and NHD area feature class pair to convert."
            End If ' bAreaFCExists
            ' Stopping with True saves every edit made in all geometry passes.
            pWsEdit.StopEditOperation()
            pWsEdit.StopEditing(True)
            pWsEdit = Nothing
            System.GC.Collect()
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
    ''' <summary>
    ''' Removes every NHD feature whose Permanent_Identifier no longer appears in the HEM class, and
    ''' records status 11 for it. Returns False only through the exception handlers.
    ''' </summary>
    Private Function DeleteFromNHD(ByVal pHEMFC As IFeatureClass, ByVal pNHDFC As IFeatureClass) As Boolean
        Try
            Dim nDeleteRecCount As Integer = 0
            ' The cursor is non-recycling, so each feature returned is its own object and can be
            ' deleted while iteration continues.
            Dim pDelFeatCursor As IFeatureCursor = pNHDFC.Search(Nothing, False)
            Dim pDelFeature As IFeature = pDelFeatCursor.NextFeature
            While Not pDelFeature Is Nothing
                'If pDelFeature does not exist in HEM, delete it and update the corresponding record
                'in NHD's NHDFeatureStatus table.
                Dim pFields As IFields = pDelFeature.Fields
                Dim nIdxID As Integer = pFields.FindField("Permanent_Identifier")
                Dim sPermID As String = pDelFeature.Value(nIdxID)
                Dim nIdxComID As Integer = pFields.FindField("ComID")
                ' ComID is converted to Integer, so a null ComID throws and fails the whole pass.
                ' Both identifiers are read before Delete so that the status update still has
                ' them.
                Dim nComID As Integer = pDelFeature.Value(nIdxComID)
                Dim pDelQF As IQueryFilter = New QueryFilter
                ' Single quotes are doubled so the identifier stays inside the SQL literal. For
                ' example, ab'c becomes 'ab''c'.
                Dim sDelWC As String = "Permanent_Identifier = '" & Replace(sPermID, "'", "''") & "'"
                pDelQF.WhereClause = sDelWC
                Dim pDelSS As ISelectionSet = pHEMFC.Select(pDelQF, esriSelectionType.esriSelectionTypeHybrid, esriSelectionOption.esriSelectionOptionNormal, m_pWorkspace)
                ' Only a zero-count selection deletes. Any number of HEM matches keeps the NHD
                ' feature.
                If pDelSS.Count = 0 Then
                    'Delete pNHDFeature and update corresponding record in NHD's NHDFeatureStatus table
                    pDelFeature.Delete()
                    UpdateNHDStatus(m_pWorkspace, nComID, sPermID, 11)
                    nDeleteRecCount += 1
                End If
                pDelSS = Nothing
                pDelQF = Nothing
                pDelFeature = pDelFeatCursor.NextFeature
            End While
            m_sSummaryText = m_sSummaryText & vbNewLine & "Number of deleted " & m_sGeomType & " features: " & nDeleteRecCount
            pDelFeatCursor = Nothing
            pDelFeature = Nothing
            System.GC.Collect()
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
    ''' <summary>
    ''' Copies every HEM feature whose Permanent_Identifier is absent from the NHD class. Each added
    ''' feature gets its metadata copied and status 9 recorded.
    ''' </summary>
    Private Function AddToNHD(ByVal pHEMFC As IFeatureClass, ByVal pNHDFC As IFeatureClass) As Boolean
        Try
            'NEW FOR NHD 1.06
            'For Points, Lines, Areas.  Check to see if a feature exists in HEM that doesn't exist in NHD.
            'If so, add it to NHD, copy its metadata and update its NHD status.
            Dim nAddFeatCount As Integer = 0
            Dim pAddFeatCursor As IFeatureCursor = pHEMFC.Search(Nothing, False)
            Dim pAddFeature As IFeature = pAddFeatCursor.NextFeature
            While Not pAddFeature Is Nothing
                Dim pFields As IFields = pAddFeature.Fields
                Dim nIdxID As Integer = pFields.FindField("Permanent_Identifier")
                Dim sPermID As String = pAddFeature.Value(nIdxID)
                Dim nIdxComID As Integer = pFields.FindField("ComID")
                Dim nComID As Integer = pAddFeature.Value(nIdxComID)
                Dim pAddQF As IQueryFilter = New QueryFilter
                Dim sAddWC As String = "Permanent_Identifier = '" & Replace(sPermID, "'", "''") & "'"
                pAddQF.WhereClause = sAddWC
                ' Each insert is flushed immediately. Because of that, a second HEM feature with
                ' the same Permanent_Identifier should find the first copy here and be skipped.
                Dim pAddSS As ISelectionSet = pNHDFC.Select(pAddQF, esriSelectionType.esriSelectionTypeHybrid, esriSelectionOption.esriSelectionOptionNormal, m_pWorkspace)
                'If this feature does not exist in pNHDFC, add it.
                If pAddSS.Count = 0 Then
                    Dim pFeatBuff As IFeatureBuffer = pNHDFC.CreateFeatureBuffer()
                    Dim pAddFeatCur As IFeatureCursor = pNHDFC.Insert(False)
                    CopyFeature(pAddFeature, pFeatBuff, False)
                    ' Metadata copy and the status update happen only after the feature has been
                    ' inserted and flushed.
                    pAddFeatCur.InsertFeature(pFeatBuff)
                    'flush the insert buffer to the database. 
                    pAddFeatCur.Flush()
                    'Copy metadata to NHD and then update NHD status
                    CopyHEMMetadataToNHD(sPermID, m_pWorkspace, True)
                    UpdateNHDStatus(m_pWorkspace, nComID, sPermID, 9)
                    nAddFeatCount += 1
                    pAddFeatCur = Nothing
                    pFeatBuff = Nothing
                    System.GC.Collect()

                End If
                pAddQF = Nothing
                pAddFeature = pAddFeatCursor.NextFeature

            End While
            m_sSummaryText = m_sSummaryText & vbNewLine & "Number of added " & m_sGeomType & " features: " & nAddFeatCount
            'clean up
            pAddFeatCursor = Nothing
            pAddFeature = Nothing
            System.GC.Collect()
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

    ''' <summary>
    ''' For every HEM feature with exactly one NHD match, the NHD feature's shape and attributes are
    ''' brought in line with HEM. HEM features with no NHD match are left to AddToNHD.
    ''' </summary>
    Private Function UpdateNHDFromHEM(ByVal pHEMFC As IFeatureClass, ByVal pNHDFC As IFeatureClass) As Boolean
        Try
            Dim bAttributesModified As Boolean
            Dim bHasBeenModified As Boolean = False
            Dim nChangedCount As Integer = 0
            Dim nAttributeUpdateCount As Integer = 0
            'HEM fields with HEM and NHD fields with same names
            Dim pNHDFields As IFields, pHEMFields As IFields, nFieldCount As Integer
            'get NHD Fields in next line so field types an names can be accessed when HEM record is examined
            pNHDFields = pNHDFC.Fields
            'get HEM Fields so names and types can be examined
            pHEMFields = pHEMFC.Fields
            ' The field count comes from the HEM class, and each field is matched by name in the
            ' NHD class, so the two classes may order their fields differently.
            nFieldCount = pHEMFields.FieldCount
            'search all features in HEM
            Dim pHEMModFeatCur As IFeatureCursor = pHEMFC.Search(Nothing, False)
            Dim pHEMModFeat As IFeature = pHEMModFeatCur.NextFeature
            While Not pHEMModFeat Is Nothing
                'reset the modified flags to false
                bAttributesModified = False
                bHasBeenModified = False
                ' Get PermID and ComID of this feature
                Dim nIdxStewardField As Integer = pHEMFields.FindField("Permanent_Identifier")
                Dim sPermID As String = pHEMModFeat.Value(nIdxStewardField)
                Dim nIdxComID As Integer = pHEMFields.FindField("ComID")
                Dim nComID As Integer = pHEMModFeat.Value(nIdxComID)
                'now get the corresponding feature from NHD
                Dim pModQF As IQueryFilter = New QueryFilter
                Dim sModWC As String = "Permanent_Identifier = '" & Replace(sPermID, "'", "''") & "'"
                pModQF.WhereClause = sModWC
                Dim pModSS As ISelectionSet = pNHDFC.Select(pModQF, esriSelectionType.esriSelectionTypeHybrid, esriSelectionOption.esriSelectionOptionNormal, m_pWorkspace)
                ' More than one match aborts the pass. Exit Function leaves the Boolean result at
                ' its default False, which ConvertHEMToNHD reports as a failed modification pass.
                If pModSS.Count > 1 Then
                    MsgBox("ERROR: More than 1 NHD features exist with this Permanent_Identifier" & sPermID)
                    Exit Function
                ElseIf pModSS.Count = 1 Then
                    Dim pModFeatCur As IFeatureCursor
                    pModSS.Search(Nothing, False, pModFeatCur)
                    Dim pNHDFeat As IFeature = pModFeatCur.NextFeature
                    'Check whether geometry has changed.
                    Dim pRelatedOps As IRelationalOperator = pHEMModFeat.Shape
                    ' IRelationalOperator.Equals tests spatial equality, not object identity. A
                    ' shape with the same geometry but different vertex order is not treated as
                    ' changed.
                    If Not pRelatedOps.Equals(pNHDFeat.Shape) Then
                        'Update NHD Shape
                        Dim pModGeom As IGeometry = pHEMModFeat.ShapeCopy
                        ' ShapeCopy gives the NHD feature its own geometry instead of the HEM
                        ' feature's shape object.
                        pNHDFeat.Shape = pModGeom
                        pNHDFeat.Store()
                        bHasBeenModified = True
                        nChangedCount += 1
                    End If 'Not pRelatedOps.Equals(pNHDFeat.Shape)
                    Dim nFIdx As Integer
                    'Check for updates in fields, beginning with the third field
                    For nFIdx = 2 To nFieldCount - 1
                        ' A field is compared only when its type matches the NHD field of the same
                        ' name; a type mismatch skips it silently. If exactly one side is null,
                        ' the HEM value is copied. If both are null, nothing changes. If neither
                        ' is null, the values are compared with the late-bound <> operator.
                        Dim sFName As String = pHEMFields.Field(nFIdx).Name
                        'Check that field types match
                        If pHEMModFeat.Fields.Field(nFIdx).Type = pNHDFeat.Fields.Field(pNHDFields.FindField(sFName)).Type Then
                            'Compare HEM and NHD field names, attributes.  One is null, other isnt.
                            If (Not IsDBNull(pHEMModFeat.Value(nFIdx)) And IsDBNull(pNHDFeat.Value(pNHDFields.FindField(sFName)))) _
                                Or (IsDBNull(pHEMModFeat.Value(nFIdx)) And Not IsDBNull(pNHDFeat.Value(pNHDFields.FindField(sFName)))) Then

                                pNHDFeat.Value(pNHDFields.FindField(sFName)) = pHEMModFeat.Value(nFIdx)
                                pNHDFeat.Store()
                                bAttributesModified = True
                                bHasBeenModified = True
                            ElseIf Not IsDBNull(pNHDFeat.Value(pNHDFields.FindField(sFName))) And _
                                    Not IsDBNull(pHEMModFeat.Value(nFIdx)) Then
                                'Neither is null, compare values.  If different, update value in NHD
                                If pNHDFeat.Value(pNHDFields.FindField(sFName)) <> pHEMModFeat.Value(nFIdx) Then
                                    ' Store is called for each changed field, so one feature can
                                    ' be stored several times in a pass.
                                    pNHDFeat.Value(pNHDFields.FindField(sFName)) = pHEMModFeat.Value(nFIdx)
                                    pNHDFeat.Store()
                                    bAttributesModified = True
                                    bHasBeenModified = True
                                End If ' If pNHDFeat.Value(pNHDFields.FindField(sFName)) <> pHEMModFeat.Value(nFIdx)
                            End If
                        End If 'If pHEMModFeat.Fields.Field(nFIdx).Type = pNHDFeat.Fields.Field(pNHDFields.FindField(sFName)).Type


                    Next nFIdx
                    pNHDFeat = Nothing
                    pModFeatCur = Nothing
                    pModQF = Nothing
                    pModSS = Nothing
                    System.GC.Collect()
                End If 'If pModSS.Count > 1

                'Count features whose attributes have been modified
                If bAttributesModified Then
                    ' nChangedCount counts geometry changes only and this count covers attribute
                    ' changes. A feature with both kinds of change is counted in both.
                    nAttributeUpdateCount += 1

                End If

                ' Status 10 and the metadata copy are applied once per feature, whether the change
                ' was to the shape, the attributes or both.
                If bHasBeenModified Then
                    'Set NHD status to 10 and copy over the metadata
                    UpdateNHDStatus(m_pWorkspace, nComID, sPermID, 10)
                    CopyHEMMetadataToNHD(sPermID, m_pWorkspace, True)
                End If

                pHEMModFeat = pHEMModFeatCur.NextFeature
            End While
            m_sSummaryText = m_sSummaryText & vbNewLine & "Number of modified " & m_sGeomType & " features: " & nChangedCount
            m_sSummaryText = m_sSummaryText & vbNewLine & "Number of " & m_sGeomType & " features with modified attributes: " & nAttributeUpdateCount
            'clean up
            pHEMModFeatCur = Nothing
            pHEMModFeat = Nothing
            System.GC.Collect()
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
    ''' <summary>
    ''' The name notwithstanding, this returns True when no row has HEMtoNHDDate set, meaning
    ''' conversion may proceed. It returns False when any row is stamped, or when an error occurs.
    ''' </summary>
    Public Function CheckForHEMConversion() As Boolean
        Try
            'HEM_EVENT_TABLES Table variables
            ' Check if the HEMtoNHDDate field exists in the HEM_EVENT_TABLES table.
            ' If not, add the field to the table.
            Dim pHEMEventFields As IFields = m_pHEMEventTables.Fields
            Dim nHEMtoNHDDateIdx As Integer = pHEMEventFields.FindField("HEMtoNHDDate")
            ' On the first run the field is added as a nullable date, so existing rows read as
            ' null and conversion is allowed.
            If nHEMtoNHDDateIdx = -1 Then
                Dim pField As IField = New Field
                Dim pFields2 As IFieldsEdit = pHEMEventFields
                Dim pFieldEdit As IFieldEdit = pField
                pFieldEdit.Name = "HEMtoNHDDate"
                pFieldEdit.Type = esriFieldType.esriFieldTypeDate
                pFieldEdit.IsNullable = True
                m_pHEMEventTables.AddField(pField)
            End If
            ' Create a query to check if the HEMtoNHDDate field in this table is Null.
            Dim pQFHemEvent As IQueryFilter = New QueryFilter
            Dim sHemEventWC As String = "HEMtoNHDDate" & " IS NOT NULL"
            pQFHemEvent.WhereClause = sHemEventWC
            Dim pHemEventSS As ISelectionSet = _
                m_pHEMEventTables.Select(pQFHemEvent, _
                    esriSelectionType.esriSelectionTypeHybrid, _
                    esriSelectionOption.esriSelectionOptionNormal, _
                    m_pWorkspace)
            Dim nConvertedRecCount As Integer = pHemEventSS.Count
            ' A single stamped row is enough to block conversion, whichever event class it belongs
            ' to.
            If nConvertedRecCount > 0 Then
                Return False
            End If
            pQFHemEvent = Nothing
            pHemEventSS = Nothing
            System.GC.Collect()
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
    ''' <summary>
    ''' Stamps the current time on every HEM_EVENT_TABLES row whose EVENT_NAME equals the HEM class
    ''' name. If no row matches, nothing is stamped and the result is still True. These stamps are
    ''' what CheckForHEMConversion later finds.
    ''' </summary>
    Private Function UpdateHEMEventTables(ByVal sHEMFCName As String) As Boolean
        'Function that sets the HEMtoNHDDate field of the HEM_EVENT_TABLES rows for this event feature class.
        Try
            'Add current date to HEMtoNHDDate field of HEM_EVENT_TABLES rows
            Dim pQFRowUpd As IQueryFilter = New QueryFilter
            ' The class name is inserted without quote escaping, so it must not contain a single
            ' quote.
            Dim sRowUpdWC As String = "EVENT_NAME = '" & sHEMFCName & "'"
            pQFRowUpd.WhereClause = sRowUpdWC
            Dim pRowUpdCur As ICursor
            pRowUpdCur = m_pHEMEventTables.Search(pQFRowUpd, False)
            Dim pRowUpd As IRow = pRowUpdCur.NextRow()
            While Not pRowUpd Is Nothing
                pRowUpd.Value(m_pHEMEventTables.Fields.FindField("HEMtoNHDDate")) = Now()
                pRowUpd.Store()
                pRowUpd = pRowUpdCur.NextRow
            End While

            'clean up
            pRowUpdCur = Nothing
            pRowUpd = Nothing
            pQFRowUpd = Nothing
            System.GC.Collect()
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
    ''ADDED
    Private Function UpdateNHDProcessingParameters() As Boolean
        'Update the NHDProcessingParameters table, replacing the 'Processing_Organization' value
        'with processing org input by the user during this conversion process
        Try

            ' Get the NHDProcessingParameters table and query the processing organization row
            Dim pNHDPPTable As ITable
            pNHDPPTable = GetTableByName("NHDProcessingParameters", m_pWorkspace, "")
            Dim pQF As IQueryFilter = New QueryFilter
            Dim sWC As String = "ParameterName = 'Processing_Organization'"
            pQF.WhereClause = sWC
            ' Exactly one Processing_Organization row is required. Zero rows or duplicates return
            ' False, which makes OnClick clear the conversion dates.
            Dim pSS As ISelectionSet = pNHDPPTable.Select(pQF, esriSelectionType.esriSelectionTypeHybrid, esriSelectionOption.esriSelectionOptionNormal, m_pWorkspace)
            Dim pCur As ICursor
            Dim pR As IRow
            'Should be only one record.  If not, exit
            If pSS.Count = 1 Then
                'Search returns a cursor of 1 record
                pSS.Search(Nothing, False, pCur)
                pR = pCur.NextRow
                pR.Value(pNHDPPTable.Fields.FindField("ParameterValue")) = m_sProcessOrg
                pR.Store()
            Else
                Return False
            End If
            'clean up
            pCur = Nothing
            pR = Nothing
            pQF = Nothing
            System.GC.Collect()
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
    ''' <summary>
    ''' Clears HEMtoNHDDate on every row so a failed conversion can be started again. The Boolean
    ''' result is not checked by OnClick.
    ''' </summary>
    Private Function ResetHEMtoNHDDateField() As Boolean
        'Resets the HEMtoNHDDate field to DBNull.Value
        Try
            'Clear the HEMtoNHDDate field of all HEM_EVENT_TABLES rows
            Dim pRowUpdCur As ICursor = m_pHEMEventTables.Search(Nothing, False)
            Dim pRowUpd As IRow = pRowUpdCur.NextRow
            While Not pRowUpd Is Nothing
                pRowUpd.Value(m_pHEMEventTables.Fields.FindField("HEMtoNHDDate")) = System.DBNull.Value
                pRowUpd.Store()
                pRowUpd = pRowUpdCur.NextRow
            End While
            'clean up
            pRowUpdCur = Nothing
            pRowUpd = Nothing
            System.GC.Collect()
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
End Class
