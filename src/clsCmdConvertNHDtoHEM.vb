' An ArcCatalog command that backs up the three NHD event feature classes of a selected
' geodatabase and rebuilds each one as a matching HEM event feature class. The Enabled property
' keeps the catalog's current database selection in m_pGxDatabase, and OnClick hands that database
' to IsValidNHDCheckout and then to ConvertNHDToHEM. ConvertNHDToHEM runs all three backups, then
' all three conversions, and stops at the first step that returns False. Each helper catches its
' own exceptions, shows them through showErrorMessage and returns False, so a failure reaches
' OnClick as a failed result rather than as an exception.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' COM exposes the class under the three GUID constants below and under this ProgId; changing any
''' of them makes COM and ArcGIS treat the command as a different class.
''' </summary>
<ComClass(clsCmdConvertNHDtoHEM.ClassId, clsCmdConvertNHDtoHEM.InterfaceId, clsCmdConvertNHDtoHEM.EventsId), _
 ProgId("DORDEZO.clsCmdConvertNHDtoHEM")> _
Public NotInheritable Class clsCmdConvertNHDtoHEM
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand

#Region "Class Constants"
    Public Const ClassId As String = "c24725c6-9658-460f-a354-e72bbd15893c"
    Public Const InterfaceId As String = "e01f3972-96ed-488d-9714-eb49ba0f3c88"
    Public Const EventsId As String = "62175345-9e08-46a7-a08e-e2749e62321b"
#End Region

    ''' <summary>
    ''' Set from the hook in OnCreate; Enabled reads it to find the catalog selection, and
    ''' CreateHEMFeatureClass passes it to CreateEventObjects.
    ''' </summary>
    Private m_pApp As IApplication
    ''' <summary>
    ''' Cleared on every Enabled query and set only when the selected catalog object is a database,
    ''' so OnClick acts on the selection seen at the most recent Enabled call.
    ''' </summary>
    Private m_pGxDatabase As IGxDatabase

#Region "COM Registration Function(s)"
    <ComRegisterFunction(), ComVisibleAttribute(False)> _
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
        ' The doubled braces escape to literal braces, so a GUID g gives the key
        ' HKEY_CLASSES_ROOT\CLSID\{g}, which is registered in the GxCommands category so that
        ' catalog applications list the command.
        Dim sKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ESRI.ArcGIS.ADF.CATIDs.GxCommands.Register(sKey)

    End Sub
    ''' <summary>
    ''' Builds the same key as registration so that unregistering removes exactly the entry that
    ''' registration added.
    ''' </summary>
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim sKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ESRI.ArcGIS.ADF.CATIDs.GxCommands.Unregister(sKey)
    End Sub

#End Region
#End Region

    Public Sub New()
        MyBase.New()
        m_category = "PNW HEM Tools"
        m_caption = "Convert NHD to HEM"
        m_message = "Convert NHD to HEM"
        m_toolTip = "Convert NHD to HEM"
        m_name = "Convert NHD to HEM"

        Try
            ' The icon is an embedded resource named after the type, here
            ' clsCmdConvertNHDtoHEM.bmp; if loading fails the error is only traced, so the command
            ' is still built, just without a bitmap.
            Dim bitmapResourceName As String = Me.GetType().Name & ".bmp"
            m_bitmap = New System.Drawing.Bitmap(Me.GetType(), bitmapResourceName)

        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then
            m_pApp = CType(hook, IApplication)

            'Disable if it is not a catalog application
            If TypeOf hook Is IGxApplication Then
                m_enabled = True
            Else
                m_enabled = False
            End If
        End If
    End Sub

    Public Overrides Sub OnClick()
        Try

            ' A Nothing database, left when Enabled found no database selected, is passed to the
            ' validity check the same way as a real one.
            If IsValidNHDCheckout(m_pGxDatabase) = False Then
                MsgBox("You must select a valid NHD 2.0 database.")
                Exit Sub
            End If
            ' Cancel returns without touching the database; only OK starts the backup and
            ' conversion.
            If MsgBoxResult.Ok = MsgBox("This tool will convert the NHDPointEventFC, NHDLineEventFC, and NHDAreaEventFC feature classes to " & vbCrLf & _
                                        "HEMPointEventFC, HEMLineEventFC, and HEMAreaEventFC feature classes. " & vbCrLf & vbCrLf & _
                                        "Do you wish to proceed?", MsgBoxStyle.OkCancel) Then
                ' Each exit after this point, both result branches and both catch blocks, puts
                ' back the default cursor.
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

                If ConvertNHDToHEM(m_pGxDatabase) Then
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                    MsgBox("Convert NHD to HEM complete!")
                Else
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                    MsgBox("Convert NHD to HEM failed!")
                End If
            Else
                Exit Sub
            End If

        Catch COMExc As System.Runtime.InteropServices.COMException
            System.Windows.Forms.Cursor.Current = Cursors.Default
            showErrorMessage(True, COMExc, "COM Error.")
        Catch Exc As Exception
            System.Windows.Forms.Cursor.Current = Cursors.Default
            showErrorMessage(True, Exc, "HEM Error")
        Finally
        End Try
    End Sub

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Try

                ' A Return happens only inside the IGxApplication branch; when m_pApp is Nothing,
                ' the application is not a catalog, or an exception is caught, the getter ends
                ' without one and Visual Basic returns the default False.
                Dim bEnable As Boolean = False
                m_pGxDatabase = Nothing
                If m_pApp Is Nothing Then
                    Exit Try
                End If

                If TypeOf m_pApp Is IGxApplication Then
                    Dim pGxApp As IGxApplication = CType(m_pApp, IGxApplication)
                    Dim pGxObject As IGxObject
                    pGxObject = pGxApp.SelectedObject

                    If TypeOf pGxObject Is IGxDatabase Then
                        m_pGxDatabase = CType(pGxObject, IGxDatabase)
                        bEnable = True
                    End If

                    Return bEnable

                End If

            Catch COMExc As System.Runtime.InteropServices.COMException
                showErrorMessage(True, COMExc, "COM Error.")
            Catch Exc As Exception
                showErrorMessage(True, Exc, "HEM Error")
            Finally
            End Try
        End Get

    End Property
    ''' <summary>
    ''' Backups run first and in full, so all three copies exist before any HEM class is created;
    ''' steps that already succeeded are not undone when a later step fails.
    ''' </summary>
    Private Function ConvertNHDToHEM(ByVal pGxDB As IGxDatabase) As Boolean

        Try

            'create backup feature classes
            If Not BackupNHDFeatureClass("NHDPointEventFC", pGxDB) Then
                ConvertNHDToHEM = False
                Exit Function
            End If

            If Not BackupNHDFeatureClass("NHDLineEventFC", pGxDB) Then
                ConvertNHDToHEM = False
                Exit Function
            End If

            If Not BackupNHDFeatureClass("NHDAreaEventFC", pGxDB) Then
                ConvertNHDToHEM = False
                Exit Function
            End If


            'create the HEM point event feature class
            If Not CreateHEMFeatureClass("NHDPointEventFC", "HEMPointEventFC", pGxDB) Then
                ConvertNHDToHEM = False
                Exit Function
            End If

            'create the HEM line and area event feature classes
            If Not CreateHEMFeatureClass("NHDLineEventFC", "HEMLineEventFC", pGxDB) Then
                ConvertNHDToHEM = False
                Exit Function
            End If
            If Not CreateHEMFeatureClass("NHDAreaEventFC", "HEMAreaEventFC", pGxDB) Then
                ConvertNHDToHEM = False
                Exit Function
            End If

            ConvertNHDToHEM = True

        Catch COMExc As System.Runtime.InteropServices.COMException
            showErrorMessage(True, COMExc, "COM Error.")
            ConvertNHDToHEM = False
        Catch Exc As Exception
            showErrorMessage(True, Exc, "HEM Error")
            ConvertNHDToHEM = False
        Finally
        End Try

    End Function
    ''' <summary>
    ''' Builds one HEM class from one NHD class: it reads the source's spatial reference and shape
    ''' type, drops any existing target class and its rows in the HEM track table, creates a new
    ''' event class in the Hydrography dataset, then copies domains and features. For example,
    ''' NHDLineEventFC with a polyline shape becomes HEMLineEventFC of type LINE.
    ''' </summary>
    Private Function CreateHEMFeatureClass(ByVal sNHD_FCName As String, ByVal sHEM_FCName As String, ByVal pGxDB As IGxDatabase) As Boolean

        Try

            ''Get the feature workspace and workspace extension
            Dim pFWS As IFeatureWorkspace = CType(pGxDB.Workspace, IFeatureWorkspace)
            Dim pWS2 As IWorkspace2 = CType(pGxDB.Workspace, IWorkspace2)

            Dim pFDS As IFeatureDataset = pFWS.OpenFeatureDataset("Hydrography")
            ' Stays Nothing for any shape type other than point, polyline or polygon, and is then
            ' passed on to CreateEventObjects that way.
            Dim sFeatureType As String = Nothing


            'open the nhd featureclass
            Dim pNHDFC As IFeatureClass = Nothing
            pNHDFC = pFWS.OpenFeatureClass(sNHD_FCName)

            ' The spatial reference comes from the geometry definition of the source's shape
            ' field, so the HEM class uses the same coordinate system.
            Dim pField As IField = pNHDFC.Fields.Field(pNHDFC.FindField(pNHDFC.ShapeFieldName))
            Dim pSpatRef As ISpatialReference = pField.GeometryDef.SpatialReference

            'set feature type based on feature class shape type
            Select Case pNHDFC.ShapeType
                Case esriGeometryType.esriGeometryPoint
                    sFeatureType = "POINT"
                Case esriGeometryType.esriGeometryPolyline
                    sFeatureType = "LINE"
                Case esriGeometryType.esriGeometryPolygon
                    sFeatureType = "AREA"
            End Select

            'delete the target HEM feature class if it already exists
            If pWS2.NameExists(esriDatasetType.esriDTFeatureClass, sHEM_FCName) = True Then
                Dim pDS As IDataset = CType(pFWS.OpenFeatureClass(sHEM_FCName), IDataset)
                pDS.Delete()
            End If

            'delete target HEM records
            Dim pTargetTrackTable As ITable = Nothing
            pTargetTrackTable = GetHEMTrackTable(pFWS, Nothing, False)
            ' Stale tracking rows are cleared only when GetHEMTrackTable returns a table;
            ' otherwise this step is skipped.
            If Not pTargetTrackTable Is Nothing Then
                Dim pQueryFilter As IQueryFilter = New QueryFilter
                ' Single quotes are doubled for the SQL literal, so a name A'B would become
                ' EVENT_NAME = 'A''B'.
                pQueryFilter.WhereClause = "EVENT_NAME = '" & Replace(sHEM_FCName, "'", "''") & "'"
                pTargetTrackTable.DeleteSearchedRows(pQueryFilter)
            End If

            'create the target HEM event feature classes
            Dim pHEMFC As IFeatureClass = CreateEventObjects(m_pApp, pGxDB.Workspace, sHEM_FCName, sFeatureType, False, False, pSpatRef, pFDS)

            ''copy code domains from nhd features class to hem feature class
            CopyFeatureClassDomains(pNHDFC, pHEMFC)

            ''copy the features from nhd to hem feature class
            If Not CopyFeatureClassFeatures(pNHDFC, pHEMFC, Nothing) Then
                CreateHEMFeatureClass = False
                Exit Function
            End If

            CreateHEMFeatureClass = True

        Catch COMExc As System.Runtime.InteropServices.COMException
            showErrorMessage(True, COMExc, "COM Error.")
            CreateHEMFeatureClass = False
        Catch Exc As Exception
            showErrorMessage(True, Exc, "HEM Error")
            CreateHEMFeatureClass = False
        Finally
        End Try

    End Function
    ''' <summary>
    ''' Copies one NHD class to sFCName plus "_Backup" in the Hydrography dataset, for example
    ''' NHDPointEventFC to NHDPointEventFC_Backup; any earlier backup of that name is deleted first,
    ''' so each run keeps only the latest copy.
    ''' </summary>
    Private Function BackupNHDFeatureClass(ByVal sFCName As String, ByVal pGxDB As IGxDatabase) As Boolean

        Try
            ''Get the feature workspace and workspace extension
            Dim pFWS As IFeatureWorkspace = CType(pGxDB.Workspace, IFeatureWorkspace)
            Dim pWS2 As IWorkspace2 = CType(pGxDB.Workspace, IWorkspace2)

            Dim pFDS As IFeatureDataset = pFWS.OpenFeatureDataset("Hydrography")

            'open the copy feature class
            Dim pCopyFC As IFeatureClass = Nothing
            pCopyFC = pFWS.OpenFeatureClass(sFCName)

            'delete the backup feature class if it already exists
            Dim sBackupFC As String = sFCName & "_Backup"
            If pWS2.NameExists(esriDatasetType.esriDTFeatureClass, sBackupFC) = True Then
                Dim pDS As IDataset = CType(pFWS.OpenFeatureClass(sBackupFC), IDataset)
                pDS.Delete()
            End If

            ''copy the nhd feature class to the backup feature class
            If Not CopyFeatureClass(sBackupFC, pCopyFC, pFWS, pFDS) Then
                BackupNHDFeatureClass = False
                Exit Function
            End If

            BackupNHDFeatureClass = True

        Catch COMExc As System.Runtime.InteropServices.COMException
            showErrorMessage(True, COMExc, "COM Error.")
            BackupNHDFeatureClass = False
        Catch Exc As Exception
            showErrorMessage(True, Exc, "HEM Error")
            BackupNHDFeatureClass = False
        Finally
        End Try

    End Function

End Class
