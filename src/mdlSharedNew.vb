' Copies and builds the geodatabase objects used for hydrography event work. It tests a workspace
' for the NHD status and schema-version tables, creates event feature classes with their domains
' and a tracking row, copies feature classes and their features field by field, and moves metadata
' rows from the HEM tables into the NHD tables and back out again. The copy routines nest:
' CopyFeatureClass builds the schema and hands off to CopyFeatureClassFeatures, which calls
' CopyFeature per row. CopyHEMMetadataToNHD calls the row copiers and UpdateNHDStatus. The status
' rows written during that copy are the keys RemoveHEMMetadataToNHD later uses to find them, so
' both must agree on what goes into ID and Permanent_Identifier. Shared state lives only in the
' workspace tables named by the module constants, and most routines report failures through
' showErrorMessage or logError and signal them with False or Nothing.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.EditorExt
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.GeoDatabaseUI
Imports System.Runtime.InteropServices

''' <summary>
''' Module-level routines with no instance state; everything they share is held in the tables of the
''' workspace passed to them.
''' </summary>
Public Module mdlSharedNew
    ''' <summary>
    ''' Table names opened through IFeatureWorkspace.OpenTable. When metadata is copied, the HEM
    ''' tables are the source and the NHD tables the target, and the row copiers look up the same
    ''' column names on both sides.
    ''' </summary>
    Public Const c_sNHDStatus As String = "NHDStatus"
    Public Const c_sNHDProcessingParameters As String = "NHDProcessingParameters"
    Public Const c_sNHDFeat2Meta As String = "NHDFeatureToMetadata"
    Public Const c_sNHDMetadata As String = "NHDMetadata"
    Public Const c_sNHDSrcCite As String = "NHDSourceCitation"
    Public Const c_sFeat2Meta As String = "HEMFeatureToMetadata"
    Public Const c_sMetadata As String = "HEMMetadata"
    Public Const c_sSrcCite As String = "HEMSourceCitation"
    Public Const c_sMetaIDs As String = "HEMMetadataIDs"
    Public Const c_sNHDHydrography As String = "Hydrography"

    Public Const c_sNHDPointEventFC As String = "NHDPointEventFC"
    Public Const c_sNHDLineEventFC As String = "NHDLineEventFC"
    Public Const c_sNHDAreaEventFC As String = "NHDAreaEventFC"
    Public Const c_sHEMPointEventFC As String = "HEMPointEventFC"
    Public Const c_sHEMLineEventFC As String = "HEMLineEventFC"
    Public Const c_sHEMAreaEventFC As String = "HEMAreaEventFC"


    ''' <summary>
    ''' Returns True only when the workspace has an NHDStatus table that opens and an
    ''' NHDProcessingParameters table with at least one row whose ParameterName is SchemaVersion and
    ''' ParameterValue is 2.0. A missing table or version gives False, and any exception is reported
    ''' and also gives False.
    ''' </summary>
    Public Function IsValidNHDCheckout(ByVal pGxDB As IGxDatabase) As Boolean
        Try
            ' The same workspace is viewed through two interfaces: IWorkspace2 for the existence
            ' checks and IFeatureWorkspace for opening the tables.
            Dim pWorkspace As IWorkspace2 = pGxDB.Workspace
            Dim pFeatWkSpace As IFeatureWorkspace = pGxDB.Workspace

            ' NameExists is checked before OpenTable so an absent table yields False directly
            ' instead of going through the exception handlers.
            If pWorkspace.NameExists(esriDatasetType.esriDTTable, c_sNHDStatus) Then
                Dim pNHDStat As ITable = Nothing
                pNHDStat = pFeatWkSpace.OpenTable(c_sNHDStatus)
                If pNHDStat Is Nothing Then
                    Return False
                End If
            Else
                Return False
            End If

            If pWorkspace.NameExists(esriDatasetType.esriDTTable, c_sNHDProcessingParameters) Then
                Dim pNHDSParams As ITable = Nothing
                pNHDSParams = pFeatWkSpace.OpenTable(c_sNHDProcessingParameters)
                If pNHDSParams Is Nothing Then
                    Return False
                Else
                    Dim pQF As IQueryFilter = New QueryFilter
                    ' The version is compared as text, so a stored value such as 2.00 does not
                    ' count as a match.
                    pQF.WhereClause = "ParameterName = 'SchemaVersion' AND ParameterValue = '2.0'"
                    Dim iRow As Integer = pNHDSParams.RowCount(pQF)

                    ' One matching row is enough; two rows carrying the version still give True.
                    If iRow > 0 Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            Else
                Return False
            End If

        Catch ex As COMException
            ' COM errors from the geodatabase and all other exceptions are both reported through
            ' showErrorMessage, with different captions, and turned into False.
            showErrorMessage(True, ex, "COM Error.")
            Return False
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            Return False
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Creates sNewName with pFCToCopy's schema, inside pFDS when one is given and otherwise
    ''' directly in pFWS, then fills it with every source feature. Returns False if creation or
    ''' copying throws or CopyFeatureClassFeatures reports failure; nothing here removes a class
    ''' that was created but only partly filled.
    ''' </summary>
    Public Function CopyFeatureClass(ByVal sNewName As String, ByVal pFCToCopy As IFeatureClass, ByVal pFWS As IFeatureWorkspace, Optional ByVal pFDS As IFeatureDataset = Nothing) As Boolean

        Try

            Dim pFCReturn As IFeatureClass
            Dim pOldFields As IFields
            Dim I As Integer
            Dim pCloneField As ESRI.ArcGIS.esriSystem.IClone
            Dim pNewFld As IField
            Dim pFCheck As IFieldChecker
            pFCheck = New FieldChecker
            pFCheck.ValidateWorkspace = pFWS
            Dim pNewFields As IFields
            pNewFields = New Fields
            Dim pFieldsEdit As IFieldsEdit
            pFieldsEdit = pNewFields
            ' FieldCount is set first so each field can be placed by index, which keeps the new
            ' field order the same as the source's.
            pFieldsEdit.FieldCount = pFCToCopy.Fields.FieldCount
            Dim pNewFieldEdit As IField
            Dim pNewFldEd As IFieldEdit
            Dim pEnumFieldErr As IEnumFieldError

            Dim pOutFields As IFields

            For I = 0 To pFCToCopy.Fields.FieldCount - 1
                ' The OID field is rebuilt under the name ObjectID, the name
                ' CopyFeatureClassFeatures sorts on, instead of being cloned. Every other field,
                ' the geometry field included, is cloned with its properties.
                If pFCToCopy.Fields.Field(I).Type() = esriFieldType.esriFieldTypeOID Then
                    'create a new OID field.
                    pNewFieldEdit = New Field
                    pNewFldEd = pNewFieldEdit
                    pNewFldEd.Name = "ObjectID"
                    pNewFldEd.Type = esriFieldType.esriFieldTypeOID
                    pFieldsEdit.Field(I) = pNewFieldEdit

                Else
                    'clone all other fields.
                    pCloneField = pFCToCopy.Fields.Field(I)
                    pNewFld = pCloneField.Clone
                    pFieldsEdit.Field(I) = pNewFld
                End If
            Next
            ' FieldChecker validates the field set against the target workspace and returns a
            ' possibly adjusted set in pOutFields. The class is created from that adjusted set,
            ' not from pNewFields, and pEnumFieldErr is not examined.
            pFCheck.Validate(pNewFields, pEnumFieldErr, pOutFields)

            'create a new feature class.
            Dim pUid As ESRI.ArcGIS.esriSystem.IUID
            ' The new class reuses the source's CLSID, gets no extension CLSID, and its geometry
            ' field is assumed to be named Shape.
            pUid = pFCToCopy.CLSID
            Dim strGeomField As String
            strGeomField = "Shape"

            If Not (pFDS Is Nothing) Then
                pFCReturn = pFDS.CreateFeatureClass(sNewName, pOutFields, pUid, Nothing, esriFeatureType.esriFTSimple, strGeomField, "")
            Else
                pFCReturn = pFWS.CreateFeatureClass(sNewName, pOutFields, pUid, Nothing, esriFeatureType.esriFTSimple, strGeomField, "")
            End If


            ' No where clause is passed, so every source feature is copied, each through
            ' CopyFeature in single-route mode.
            If Not CopyFeatureClassFeatures(pFCToCopy, pFCReturn) Then
                Return (False)
            End If

            Return (True)
        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
            Return (False)
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            Return (False)
        Finally

        End Try
    End Function

    ''' <summary>
    ''' For each source field whose name also exists in the target and that carries a domain, this
    ''' assigns the domain of the same name from the target's workspace through AssignDomainToField.
    ''' Fields are matched by name only. An exception on any field is logged and returns False, and
    ''' the fields after it are not processed.
    ''' </summary>
    Public Function CopyFeatureClassDomains(ByVal FClassSource As IFeatureClass, ByVal FClassTarget As IFeatureClass) As Boolean
        Try
            Dim pFields2 As IFields2 = CType(FClassSource.Fields, IFields2)
            Dim pField As IField2
            Dim pDom As IDomain
            For I As Integer = 0 To pFields2.FieldCount - 1
                pField = pFields2.Field(I)
                ' FindField returns -1 when the target lacks the field, so such source fields are
                ' skipped.
                If FClassTarget.Fields.FindField(pField.Name) > -1 Then
                    pDom = pField.Domain
                    If pDom IsNot Nothing Then
                        AssignDomainToField(FClassTarget, pDom.Name, pField.Name)
                    End If

                End If
            Next I
            Return True
        Catch ex As Exception
            logError(ex)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Looks up domainName in the feature class's own workspace. When the domain's field type
    ''' equals the named field's type, it attaches the domain to that field under an exclusive
    ''' schema lock. A type mismatch only writes a message to the console and leaves the field
    ''' unchanged.
    ''' </summary>
    Public Sub AssignDomainToField(featureClass As IFeatureClass, _
                               domainName As String, ByVal fieldName As String)

        Dim dataset As IDataset = CType(featureClass, IDataset)
        Dim workspace As IWorkspace = dataset.Workspace
        Dim wsDomains As IWorkspaceDomains = CType(workspace, IWorkspaceDomains)
        ' The domain must already exist in this workspace; this routine neither creates nor copies
        ' it.
        Dim domain As IDomain = wsDomains.DomainByName(domainName)
        Dim fields As IFields = featureClass.Fields
        Dim fieldIndex As Integer = featureClass.FindField(fieldName)
        Dim field As IField = fields.Field(fieldIndex)

        ' AlterDomain is attempted only for matching types, for example an integer field with an
        ' integer coded-value domain.
        If field.Type = domain.FieldType Then
            Dim schemaLock As ISchemaLock = CType(featureClass, ISchemaLock)
            Dim fcSchemaEdit As IClassSchemaEdit = _
                CType(featureClass, IClassSchemaEdit)

            Try
                ' Obtain an exclusive schema lock.
                schemaLock.ChangeSchemaLock(esriSchemaLock.esriExclusiveSchemaLock)
                fcSchemaEdit.AlterDomain(fieldName, domain)
            Catch e As Exception
                logError(e)

            Finally
                ' Release the schema lock.
                schemaLock.ChangeSchemaLock(esriSchemaLock.esriSharedSchemaLock)
            End Try
        Else
            Console.WriteLine( _
                "The field and the domain have different field types: " + _
                "Field = {0}, Domain = {1}", field.Type, domain.FieldType)
        End If

    End Sub


    ''' <summary>
    ''' Inserts a copy of each feature of pOriginalFC that passes sWhereClause into pTargetFC, in
    ''' ascending ObjectID order; all features pass when sWhereClause is Nothing or empty. Each copy
    ''' goes through CopyFeature with bMultiRouteLine False, so both classes need ReachCode and
    ''' ReachSMDate rather than the FReachCode/TReachCode pair. Returns False at the first feature
    ''' CopyFeature rejects.
    ''' </summary>
    Public Function CopyFeatureClassFeatures(ByVal pOriginalFC As IFeatureClass, ByVal pTargetFC As IFeatureClass, Optional ByVal sWhereClause As String = Nothing) As Boolean

        Dim pFCursor As IFeatureCursor
        Dim pFeat As IFeature
        Dim pFBuffer As IFeatureBuffer
        Dim pFCursorIns As IFeatureCursor

        Try

            ' Insert(True) gives a buffered insert cursor that batches rows in memory; the Flush
            ' after the loop writes whatever is still pending.
            pFCursorIns = pTargetFC.Insert(True)

            Dim pQFilter As IQueryFilter
            pQFilter = New QueryFilter
            If Not String.IsNullOrEmpty(sWhereClause) Then
                pQFilter.WhereClause = sWhereClause
            End If

            ' TableSort orders rows by the field named ObjectID, so the source must have a field
            ' with that name. Sort receives Nothing in place of a cancel tracker.
            Dim pTableSort As ITableSort
            pTableSort = New TableSort
            pTableSort.Fields = "ObjectID"
            pTableSort.Ascending("ObjectID") = True
            pTableSort.Table = pOriginalFC
            pTableSort.QueryFilter = pQFilter
            pTableSort.Sort(Nothing)

            ' The sorted rows come back as a cursor that is read here as a feature cursor, one
            ' NextFeature per sorted feature.
            pFCursor = pTableSort.Rows


            pFeat = pFCursor.NextFeature
            Do While Not pFeat Is Nothing
                ' A fresh buffer per feature keeps values from the previous feature out of fields
                ' CopyFeature leaves unset, such as Offset when the source value is null.
                pFBuffer = pTargetFC.CreateFeatureBuffer
                If Not CopyFeature(pFeat, pFBuffer, False) Then
                    Return False
                End If
                pFCursorIns.InsertFeature(pFBuffer)
                pFeat = pFCursor.NextFeature
            Loop

            pFCursorIns.Flush()

            Return True
        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
            Return (False)
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            Return (False)
        Finally
            ' Dropping the cursor references and forcing a collection lets the runtime release the
            ' underlying COM cursors now rather than at some later collection.
            pFCursor = Nothing
            pFCursorIns = Nothing
            System.GC.Collect()
        End Try
    End Function

    ''' <summary>
    ''' Copies the event attributes of one feature into a buffer of another class, looking up each
    ''' field by name on both sides. bMultiRouteLine chooses the FReachCode/TReachCode pair or
    ''' ReachCode with ReachSMDate. The geometry type chooses the measure fields: Measure for
    ''' points, FMeasure and TMeasure for polylines, none for polygons. A field named here but
    ''' absent on either side gives an index of -1, the assignment fails into the catch, and the
    ''' result is False.
    ''' </summary>
    Public Function CopyFeature(ByVal pFeatureToCopy As IFeature, ByRef pNewFeatureBuffer As IFeatureBuffer, ByVal bMultiRouteLine As Boolean) As Boolean
        Try
            ' The geometry is read first because its type later decides which measure and offset
            ' fields are copied.
            Dim pGeom As IGeometry = pFeatureToCopy.Value(pFeatureToCopy.Fields.FindField("Shape"))
            pNewFeatureBuffer.Value(pNewFeatureBuffer.Fields.FindField("Shape")) = pGeom
            pNewFeatureBuffer.Value(pNewFeatureBuffer.Fields.FindField("ComID")) = pFeatureToCopy.Value(pFeatureToCopy.Fields.FindField("ComID"))
            pNewFeatureBuffer.Value(pNewFeatureBuffer.Fields.FindField("Permanent_Identifier")) = pFeatureToCopy.Value(pFeatureToCopy.Fields.FindField("Permanent_Identifier"))
            pNewFeatureBuffer.Value(pNewFeatureBuffer.Fields.FindField("EventDate")) = pFeatureToCopy.Value(pFeatureToCopy.Fields.FindField("EventDate"))

            If bMultiRouteLine Then
                pNewFeatureBuffer.Value(pNewFeatureBuffer.Fields.FindField("FReachCode")) = pFeatureToCopy.Value(pFeatureToCopy.Fields.FindField("FReachCode"))
                pNewFeatureBuffer.Value(pNewFeatureBuffer.Fields.FindField("TReachCode")) = pFeatureToCopy.Value(pFeatureToCopy.Fields.FindField("TReachCode"))
            Else
                pNewFeatureBuffer.Value(pNewFeatureBuffer.Fields.FindField("ReachCode")) = pFeatureToCopy.Value(pFeatureToCopy.Fields.FindField("ReachCode"))
                pNewFeatureBuffer.Value(pNewFeatureBuffer.Fields.FindField("ReachSMDate")) = pFeatureToCopy.Value(pFeatureToCopy.Fields.FindField("ReachSMDate"))
            End If

            pNewFeatureBuffer.Value(pNewFeatureBuffer.Fields.FindField("ReachResolution")) = pFeatureToCopy.Value(pFeatureToCopy.Fields.FindField("ReachResolution"))

            ' The feature and source reference fields are copied for every geometry type, null
            ' values included.
            pNewFeatureBuffer.Value(pNewFeatureBuffer.Fields.FindField("FeatureComID")) = pFeatureToCopy.Value(pFeatureToCopy.Fields.FindField("FeatureComID"))
            pNewFeatureBuffer.Value(pNewFeatureBuffer.Fields.FindField("Feature_Permanent_Identifier")) = pFeatureToCopy.Value(pFeatureToCopy.Fields.FindField("Feature_Permanent_Identifier"))
            pNewFeatureBuffer.Value(pNewFeatureBuffer.Fields.FindField("FeatureClassRef")) = pFeatureToCopy.Value(pFeatureToCopy.Fields.FindField("FeatureClassRef"))
            pNewFeatureBuffer.Value(pNewFeatureBuffer.Fields.FindField("Source_Originator")) = pFeatureToCopy.Value(pFeatureToCopy.Fields.FindField("Source_Originator"))
            pNewFeatureBuffer.Value(pNewFeatureBuffer.Fields.FindField("Source_DataDesc")) = pFeatureToCopy.Value(pFeatureToCopy.Fields.FindField("Source_DataDesc"))
            pNewFeatureBuffer.Value(pNewFeatureBuffer.Fields.FindField("Source_FeatureID")) = pFeatureToCopy.Value(pFeatureToCopy.Fields.FindField("Source_FeatureID"))
            pNewFeatureBuffer.Value(pNewFeatureBuffer.Fields.FindField("FeatureDetailURL")) = pFeatureToCopy.Value(pFeatureToCopy.Fields.FindField("FeatureDetailURL"))

            ' For example, a polyline event copies FMeasure and TMeasure and, if the target has
            ' it, Offset. A polygon event copies neither measures nor Offset.
            If pGeom.GeometryType = esriGeometryType.esriGeometryPoint Then
                pNewFeatureBuffer.Value(pNewFeatureBuffer.Fields.FindField("Measure")) = pFeatureToCopy.Value(pFeatureToCopy.Fields.FindField("Measure"))
            End If

            If pGeom.GeometryType = esriGeometryType.esriGeometryPolyline Then
                pNewFeatureBuffer.Value(pNewFeatureBuffer.Fields.FindField("FMeasure")) = pFeatureToCopy.Value(pFeatureToCopy.Fields.FindField("FMeasure"))
                pNewFeatureBuffer.Value(pNewFeatureBuffer.Fields.FindField("TMeasure")) = pFeatureToCopy.Value(pFeatureToCopy.Fields.FindField("TMeasure"))
            End If

            If pGeom.GeometryType <> esriGeometryType.esriGeometryPolygon Then
                ' Offset is copied only when the target has the field and the source value is not
                ' empty. DBNull's ToString is empty, so a null offset leaves the buffer's default
                ' in place. The source is expected to have Offset whenever the target does.
                If pNewFeatureBuffer.Fields.FindField("Offset") > -1 Then
                    Dim pVal As Object = pFeatureToCopy.Value(pFeatureToCopy.Fields.FindField("Offset"))
                    If String.IsNullOrEmpty(pVal.ToString) Then
                    Else
                        pNewFeatureBuffer.Value(pNewFeatureBuffer.Fields.FindField("Offset")) = pVal
                    End If
                End If
            End If

            ' EventType is copied for every geometry type.
            pNewFeatureBuffer.Value(pNewFeatureBuffer.Fields.FindField("EventType")) = pFeatureToCopy.Value(pFeatureToCopy.Fields.FindField("EventType"))

            Return (True)
        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
            Return (False)
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            Return (False)
        Finally

        End Try
    End Function


    ''' <summary>
    ''' Creates an event feature class named sEvtName in pFDSInput or, when that is Nothing,
    ''' directly in pWksp, then records it in the HEM tracking table. pType is LINE, POINT,
    ''' POINTSONPOINTS or AREA, compared case-insensitively, and chooses geometry and measure
    ''' fields. bMulti swaps ReachCode/ReachSMDate for FReachCode/TReachCode and adds a companion
    ''' table, while bContinuous is only recorded. Returns the new class. It returns Nothing when
    ''' pApp or pWksp is Nothing, the user cancels the spatial reference dialog, precision cannot be
    ''' raised, or any step throws.
    ''' </summary>
    Public Function CreateEventObjects(ByVal pApp As IApplication, _
                                ByVal pWksp As IWorkspace, _
                                ByVal sEvtName As String, _
                                ByVal pType As String, _
                                ByVal bMulti As Boolean, _
                                ByVal bContinuous As Boolean, _
                                Optional ByVal pSpatRef As ISpatialReference = Nothing, _
                                Optional ByVal pFDSInput As IFeatureDataset = Nothing) As IFeatureClass

        Dim pHEMTrackICur As ICursor
        ' pTransactions stays Nothing until the tracking insert, so the Finally block can only
        ' abort a transaction this call started.
        Dim pTransactions As ITransactions = Nothing
        Try

            If Not pApp Is Nothing Then
                If Not pWksp Is Nothing Then
                    Dim pFeatWksp As IFeatureWorkspace = pWksp

                    ' Without a supplied spatial reference the user is asked for one. Cancelling
                    ' makes Exit Try leave with the function's default result, Nothing.
                    If pSpatRef Is Nothing Then
                        pSpatRef = GetUserDefSpatRef()
                    End If
                    If pSpatRef Is Nothing Then
                        Exit Try
                    End If
                    Dim pPrec As IControlPrecision2 = pSpatRef
                    Dim pGDBRel As IGeodatabaseRelease2 = pWksp

                    ' An upgrade to high precision is attempted only when the workspace is at the
                    ' current geodatabase release and the reference is low precision. If the
                    ' upgrade fails, the user is told to pick a high precision reference and
                    ' Nothing is returned before anything is created.
                    If pGDBRel.CurrentRelease And Not pPrec.IsHighPrecision Then
                        Try
                            pPrec.IsHighPrecision = True
                        Catch ex As Exception
                            MsgBox("Failure occurred trying to upgrade input " & _
                                    "spatial reference from low to high precision." & vbNewLine & _
                                    "Please select a high precision spatial reference for this workspace.", MsgBoxStyle.Information, "Create New Event Featureclass")
                            Return Nothing
                        End Try
                    End If


                    Dim pField As IField
                    Dim pFieldEdit As IFieldEdit

                    Dim pFields As IFields
                    pFields = New Fields
                    Dim pFldsEd As IFieldsEdit
                    pFldsEd = pFields

                    pField = New Field
                    'need to modify shape field here.
                    pFieldEdit = pField
                    pFieldEdit.Name = "SHAPE"
                    pFieldEdit.Type = esriFieldType.esriFieldTypeGeometry

                    Dim pGeomDef As IGeometryDef
                    pGeomDef = New GeometryDef
                    Dim pGeomDefEd As IGeometryDefEdit
                    pGeomDefEd = pGeomDef

                    ' A pType other than the four recognised values leaves the geometry type unset
                    ' on the definition.
                    If UCase(pType) = "LINE" Then
                        pGeomDefEd.GeometryType = esriGeometryType.esriGeometryPolyline
                    Else
                        If UCase(pType) = "POINT" Or UCase(pType) = "POINTSONPOINTS" Then
                            pGeomDefEd.GeometryType = esriGeometryType.esriGeometryPoint
                        Else
                            If UCase(pType) = "AREA" Then
                                pGeomDefEd.GeometryType = esriGeometryType.esriGeometryPolygon
                            End If
                        End If
                    End If

                    pGeomDefEd.SpatialReference = pSpatRef
                    pFieldEdit.GeometryDef = pGeomDef
                    pFldsEd.AddField(pField)

                    ' CopyFeature reads exactly these field names, so any rename here must be
                    ' matched there.
                    pFldsEd.AddField(MakeField("ObjectID", esriFieldType.esriFieldTypeOID, False, 0))
                    pFldsEd.AddField(MakeField("ComID", esriFieldType.esriFieldTypeInteger, False, 0))
                    pFldsEd.AddField(MakeField("Permanent_Identifier", esriFieldType.esriFieldTypeString, False, 40))
                    pFldsEd.AddField(MakeField("EventDate", esriFieldType.esriFieldTypeDate, True, 0))

                    ' For a multi-route event the from and to reach codes replace the single
                    ' ReachCode and its ReachSMDate; the per-reach pieces live in the _M table
                    ' created below.
                    If bMulti Then
                        pFldsEd.AddField(MakeField("FReachCode", esriFieldType.esriFieldTypeString, False, 14))
                        pFldsEd.AddField(MakeField("TReachCode", esriFieldType.esriFieldTypeString, False, 14))
                    Else
                        pFldsEd.AddField(MakeField("ReachCode", esriFieldType.esriFieldTypeString, False, 14))
                        pFldsEd.AddField(MakeField("ReachSMDate", esriFieldType.esriFieldTypeDate, False, 0))
                    End If

                    pFldsEd.AddField(MakeField("ReachResolution", esriFieldType.esriFieldTypeInteger, False, 0))
                    ' ReachResolution gets the workspace domain of that name, created first when
                    ' absent, and default value 2, which is High in the domain CreateHEMDomain
                    ' builds.
                    pFieldEdit = pFldsEd.Field(pFldsEd.FindField("ReachResolution"))
                    Dim pWSDom As IWorkspaceDomains = pWksp
                    Dim pDom As IDomain = pWSDom.DomainByName("ReachResolution")
                    Dim pFCRefDomain As IDomain
                    Dim iRspn As Int32
                    If pDom Is Nothing Then

                        ' iRspn is fixed to vbYes, so a missing ReachResolution domain is always
                        ' created without asking.
                        iRspn = vbYes

                        If iRspn = vbYes Then
                            'go create and import the domain
                            pFCRefDomain = CreateHEMDomain("ReachResolution", pWSDom)
                            pFieldEdit.Domain = pFCRefDomain
                        End If

                    Else
                        pFieldEdit.Domain = pDom
                    End If

                    pFieldEdit.DefaultValue = 2

                    pFldsEd.AddField(MakeField("FeatureComID", esriFieldType.esriFieldTypeInteger, True, 0))
                    pFldsEd.AddField(MakeField("Feature_Permanent_Identifier", esriFieldType.esriFieldTypeString, True, 40))
                    pFldsEd.AddField(MakeField("FeatureClassRef", esriFieldType.esriFieldTypeInteger, True, 0))
                    pFldsEd.AddField(MakeField("Source_Originator", esriFieldType.esriFieldTypeString, True, 130))
                    pFldsEd.AddField(MakeField("Source_DataDesc", esriFieldType.esriFieldTypeString, True, 100))
                    pFldsEd.AddField(MakeField("Source_FeatureID", esriFieldType.esriFieldTypeString, True, 40))
                    pFldsEd.AddField(MakeField("FeatureDetailURL", esriFieldType.esriFieldTypeString, True, 255))

                    ' Point types get one Measure, lines get FMeasure and TMeasure, and areas get
                    ' no measure. Every type except AREA gets Offset, matching the checks
                    ' CopyFeature makes.
                    If UCase(pType) = "POINT" Or UCase(pType) = "POINTSONPOINTS" Then
                        pFldsEd.AddField(MakeField("Measure", esriFieldType.esriFieldTypeDouble, False, 0))
                    Else
                        If UCase(pType) = "LINE" Then
                            pFldsEd.AddField(MakeField("FMeasure", esriFieldType.esriFieldTypeDouble, False, 0))
                            pFldsEd.AddField(MakeField("TMeasure", esriFieldType.esriFieldTypeDouble, False, 0))
                        End If
                    End If

                    If Not (UCase(pType) = "AREA") Then
                        pFldsEd.AddField(MakeField("Offset", esriFieldType.esriFieldTypeDouble, True, 0))
                    End If

                    'create the event feature class field. This could be a hard coded value.  
                    pFieldEdit = pFldsEd.Field(pFldsEd.FindField("FeatureClassRef"))

                    ' The FeatureClassRef domain is shared by all event classes in the workspace
                    ' and is created only if absent.
                    pFCRefDomain = pWSDom.DomainByName("Event Feature Class Reference")

                    If pFCRefDomain Is Nothing Then

                        pFCRefDomain = CreateHEMDomain("Event Feature Class Reference", pWSDom)

                    End If

                    pFieldEdit.Domain = pFCRefDomain

                    ' The default FeatureClassRef follows pType through that domain's codes as
                    ' CreateHEMDomain builds them: POINT and LINE give 2 (NHDFlowline),
                    ' POINTSONPOINTS gives 4 (NHDPoint), AREA gives 5 (NHDWaterbody). Any other
                    ' pType gets no default.
                    Select Case UCase(pType)
                        Case "POINT"
                            pFieldEdit.DefaultValue = 2
                        Case "POINTSONPOINTS"
                            pFieldEdit.DefaultValue = 4
                        Case "LINE"
                            pFieldEdit.DefaultValue = 2
                        Case "AREA"
                            pFieldEdit.DefaultValue = 5
                    End Select

                    pFldsEd.AddField(MakeField("EventType", esriFieldType.esriFieldTypeInteger, False, 0))
                    pFieldEdit = pFldsEd.Field(pFldsEd.FindField("EventType"))
                    Dim pFC As IFeatureClass
                    Dim sConFigKey As String = ""
                    ' The class is created with no CLSID or extension and SHAPE as its geometry
                    ' field. The configuration keyword is empty, which selects the workspace
                    ' default.
                    If Not (pFDSInput Is Nothing) Then
                        pFC = pFDSInput.CreateFeatureClass(sEvtName, pFields, Nothing, Nothing, esriFeatureType.esriFTSimple, "SHAPE", sConFigKey)
                    Else
                        pFC = pFeatWksp.CreateFeatureClass(sEvtName, pFields, Nothing, Nothing, esriFeatureType.esriFTSimple, "SHAPE", sConFigKey)
                    End If

                    ' The multi-route companion table, named sEvtName followed by _M, is created
                    ' in the workspace itself even when pFDSInput is given. Its non-OID columns
                    ' are the ones CopyMultiRouteLineRow copies.
                    If bMulti Then
                        pFields = New Fields
                        pFldsEd = pFields
                        pFldsEd.AddField(MakeField("ObjectID", esriFieldType.esriFieldTypeOID, False, 0))
                        pFldsEd.AddField(MakeField("ReachCode", esriFieldType.esriFieldTypeString, False, 14))
                        pFldsEd.AddField(MakeField("ReachSMDate", esriFieldType.esriFieldTypeDate, False, 0))
                        pFldsEd.AddField(MakeField("FMeasure", esriFieldType.esriFieldTypeDouble, False, 0))
                        pFldsEd.AddField(MakeField("TMeasure", esriFieldType.esriFieldTypeDouble, False, 0))
                        pFldsEd.AddField(MakeField("Permanent_Identifier", esriFieldType.esriFieldTypeString, False, 40))

                        Dim pTable As ITable
                        pTable = pFeatWksp.CreateTable(sEvtName & "_M", pFields, Nothing, Nothing, "")
                    End If

                    ' Only the tracking-row insert runs inside the transaction; the class and
                    ' table above are created before it starts.
                    pTransactions = pWksp
                    pTransactions.StartTransaction()
                    ' The tracking row records the event name, pType exactly as passed (not
                    ' upper-cased), and Y or N for the multi-route and continuous flags.
                    Dim pHEMTrack As ITable = GetHEMTrackTable(pWksp, Nothing, True)
                    pHEMTrackICur = pHEMTrack.Insert(True)
                    Dim pRowBuff As IRowBuffer
                    pRowBuff = pHEMTrack.CreateRowBuffer
                    pRowBuff.Value(pHEMTrackICur.FindField("EVENT_NAME")) = sEvtName
                    pRowBuff.Value(pHEMTrackICur.FindField("EVENT_TYPE")) = pType
                    If bMulti Then
                        pRowBuff.Value(pHEMTrackICur.FindField("MULTIROUTE_YN")) = "Y"
                    Else
                        pRowBuff.Value(pHEMTrackICur.FindField("MULTIROUTE_YN")) = "N"
                    End If
                    If bContinuous Then
                        pRowBuff.Value(pHEMTrackICur.FindField("CONTINUOUS_YN")) = "Y"
                    Else
                        pRowBuff.Value(pHEMTrackICur.FindField("CONTINUOUS_YN")) = "N"
                    End If
                    pHEMTrackICur.InsertRow(pRowBuff)
                    pHEMTrackICur.Flush()
                    ' After a successful commit InTransaction is false, so the Finally block
                    ' aborts only when an exception interrupted the tracking insert.
                    pTransactions.CommitTransaction()
                    Return pFC
                End If
            End If
            Return Nothing

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
            Return Nothing
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            Return Nothing
        Finally
            pHEMTrackICur = Nothing
            System.GC.Collect()
            If pTransactions IsNot Nothing AndAlso pTransactions.InTransaction Then
                pTransactions.AbortTransaction()
            End If
            ' The mouse cursor is reset to the default on every exit path, success or failure.
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Builds one of two integer coded-value domains by name and adds it to pDomWS. ReachResolution
    ''' gets 1 Local, 2 High and 3 Medium; Event Feature Class Reference gets 1 NHDArea through 5
    ''' NHDWaterbody. The new domain is returned only when no domain of that name exists yet.
    ''' Otherwise nothing is added and Exit Try makes the function return Nothing, which is why
    ''' callers check DomainByName first.
    ''' </summary>
    Private Function CreateHEMDomain(ByVal pDomainName As String, ByVal pDomWS As IWorkspaceDomains) As IDomain

        Dim pNewDom As IDomain = Nothing
        Try


            Dim pDom As IDomain = Nothing
            If pDomainName = "ReachResolution" Then
                Dim pdomCV As ICodedValueDomain = New CodedValueDomain
                pNewDom = pdomCV

                pNewDom.FieldType = esriFieldType.esriFieldTypeInteger
                pNewDom.Name = pDomainName
                pNewDom.Description = pDomainName
                ' When a feature is split, both parts take this domain's default value, and a
                ' merge also falls back to the default value.
                pNewDom.SplitPolicy = esriSplitPolicyType.esriSPTDefaultValue
                pNewDom.MergePolicy = esriMergePolicyType.esriMPTDefaultValue

                pdomCV.AddCode(1, "Local")
                pdomCV.AddCode(2, "High")
                pdomCV.AddCode(3, "Medium")

                pdomCV = Nothing
            ElseIf pDomainName = "Event Feature Class Reference" Then
                Dim pdomCV As ICodedValueDomain = New CodedValueDomain
                pNewDom = pdomCV

                pNewDom.FieldType = esriFieldType.esriFieldTypeInteger
                pNewDom.Name = pDomainName
                pNewDom.Description = pDomainName
                ' A split copies the FeatureClassRef value onto both parts, while a merge still
                ' falls back to the default value.
                pNewDom.SplitPolicy = esriSplitPolicyType.esriSPTDuplicate
                pNewDom.MergePolicy = esriMergePolicyType.esriMPTDefaultValue

                pdomCV.AddCode(1, "NHDArea")
                pdomCV.AddCode(2, "NHDFlowline")
                pdomCV.AddCode(3, "NHDLine")
                pdomCV.AddCode(4, "NHDPoint")
                pdomCV.AddCode(5, "NHDWaterbody")

                pdomCV = Nothing
            End If
            pDom = pDomWS.DomainByName(pDomainName)
            If pDom Is Nothing Then

                pDomWS.AddDomain(pNewDom)
                Return pNewDom
            End If
            Exit Try

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
            Return Nothing
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            Return Nothing
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Shows the modal spatial reference dialog and returns the reference the user defines. Cancel
    ''' gives Nothing through Exit Try, and any error gives Nothing after logging.
    ''' </summary>
    Public Function GetUserDefSpatRef() As ISpatialReference
        Dim psr As ISpatialReferenceFactory2
        Dim pSRE2 As ISpatialReference2
        Try
            psr = New SpatialReferenceEnvironment
            Dim pSRD As ISpatialReferenceDialog = New SpatialReferenceDialog
            pSRE2 = pSRD.DoModalCreate(True, False, True, 0)

            If pSRE2 Is Nothing Then
                Exit Try
            Else
                Return pSRE2
            End If
        Catch ex As Exception
            logError(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Copies the metadata linked to the feature with Permanent_Identifier sPermID from the HEM
    ''' tables into the NHD tables, adding only rows the NHD tables do not already hold. For each
    ''' HEM feature-to-metadata link it copies the metadata row, the link and every source citation
    ''' of that Meta_ProcessID, and, when bUpdateNHDStatusTable is set, writes NHD status rows. A
    ''' link whose Meta_ProcessID has no HEM metadata row is skipped entirely. Any failing step
    ''' returns False.
    ''' </summary>
    Public Function CopyHEMMetadataToNHD(ByVal sPermID As String, _
                                         ByVal pWksp As IWorkspace, _
                                         ByVal bUpdateNHDStatusTable As Boolean) As Boolean

        Dim pHemFeat2MetaICur As ICursor
        Dim pHemMetaICur As ICursor
        Dim pNHDFeat2MetaICur As ICursor
        Dim pNHDMetaICur As ICursor
        Dim pNHDSrcCiteICur As ICursor
        Dim pHemSrcCiteICur As ICursor
        Try
            Dim iCOMID As Integer
            Dim iDuuID As Integer
            Dim sMetaProcessID As String
            Dim iRowCt As Integer = 0
            Dim pFeatWksp As IFeatureWorkspace = pWksp
            Dim sSrcDatsetID As String
            Dim lMetaID As Long = 0

            Dim pMetaQF As IQueryFilter
            Dim pHemMetaTable As ITable = pFeatWksp.OpenTable(c_sMetadata)
            Dim pHemSrcCiteTable As ITable = pFeatWksp.OpenTable(c_sSrcCite)
            Dim pHemFeat2MetaTable As ITable = pFeatWksp.OpenTable(c_sFeat2Meta)
            Dim pNHDMetaTable As ITable = pFeatWksp.OpenTable(c_sNHDMetadata)
            Dim pNHDSrcCiteTable As ITable = pFeatWksp.OpenTable(c_sNHDSrcCite)
            Dim pNHDFeat2MetaTable As ITable = pFeatWksp.OpenTable(c_sNHDFeat2Meta)
            ' The three NHD insert cursors are buffered and shared across all iterations; they are
            ' flushed once after the loop.
            pNHDMetaICur = pNHDMetaTable.Insert(True)
            pNHDSrcCiteICur = pNHDSrcCiteTable.Insert(True)
            pNHDFeat2MetaICur = pNHDFeat2MetaTable.Insert(True)
            pHemFeat2MetaTable = pFeatWksp.OpenTable(c_sFeat2Meta)
            Dim pMetQueryFilter As IQueryFilter
            pMetQueryFilter = New QueryFilter
            ' Single quotes are doubled so each value stays one SQL string literal; for example
            ' a'b becomes 'a''b'.
            pMetQueryFilter.WhereClause = "Permanent_Identifier = " & "'" & Replace(sPermID, "'", "''") & "'"
            pHemFeat2MetaICur = pHemFeat2MetaTable.Search(pMetQueryFilter, True)
            Dim pMetFRow As IRow
            pMetFRow = pHemFeat2MetaICur.NextRow
            Do While Not pMetFRow Is Nothing
                ' lMetaID is reset for each link so a previous link's ID is never reused for a
                ' later status 16 row.
                lMetaID = 0
                ' DuuID becomes the status 7 row's ID, and Meta_ProcessID keys every later lookup
                ' for this link.
                iCOMID = pMetFRow.Value(pMetFRow.Fields.FindField("ComID"))
                iDuuID = pMetFRow.Value(pMetFRow.Fields.FindField("DuuID"))
                sMetaProcessID = pMetFRow.Value(pMetFRow.Fields.FindField("Meta_ProcessID"))
                pMetaQF = New QueryFilter
                pMetaQF.WhereClause = "Meta_ProcessID = " & "'" & Replace(sMetaProcessID, "'", "''") & "'"
                ' The first HEM metadata row with this process ID is taken; any further matches
                ' are ignored.
                pHemMetaICur = pHemMetaTable.Search(pMetaQF, True)
                Dim pRowMetaRow As IRow
                pRowMetaRow = pHemMetaICur.NextRow
                If Not pRowMetaRow Is Nothing Then
                    Dim pMetRQF As IQueryFilter
                    pMetRQF = New QueryFilter
                    pMetRQF.WhereClause = "Meta_ProcessID = " & "'" & Replace(sMetaProcessID, "'", "''") & "'"
                    ' An NHD metadata row is inserted only when none with this Meta_ProcessID
                    ' exists, so features sharing one process share one metadata row.
                    iRowCt = pNHDMetaTable.RowCount(pMetRQF)
                    If iRowCt = 0 Then
                        'add to nhd tables
                        Dim pMetaRowBuffer As IRowBuffer
                        pMetaRowBuffer = pNHDMetaTable.CreateRowBuffer
                        If Not CopyHEMMetadataRow(pRowMetaRow, pMetaRowBuffer) Then
                            Return False
                        End If
                        pNHDMetaICur.InsertRow(pMetaRowBuffer)
                    End If
                    Dim pFMetaQF As IQueryFilter
                    pFMetaQF = New QueryFilter
                    pFMetaQF.WhereClause = "Permanent_Identifier = " & "'" & Replace(sPermID, "'", "''") & "'" & " AND Meta_ProcessID = " & "'" & Replace(sMetaProcessID, "'", "''") & "'"
                    ' The link is keyed on Permanent_Identifier plus Meta_ProcessID, and lMetaID
                    ' receives the OBJECTID that InsertRow returns for the new link.
                    iRowCt = pNHDFeat2MetaTable.RowCount(pFMetaQF)
                    If iRowCt = 0 Then
                        Dim pFCRowBuffer As IRowBuffer
                        pFCRowBuffer = pNHDFeat2MetaTable.CreateRowBuffer
                        pFCRowBuffer.Value(pFCRowBuffer.Fields.FindField("ComID")) = pMetFRow.Value(pMetFRow.Fields.FindField("ComID"))
                        pFCRowBuffer.Value(pFCRowBuffer.Fields.FindField("DuuID")) = pMetFRow.Value(pMetFRow.Fields.FindField("DuuID"))
                        pFCRowBuffer.Value(pFCRowBuffer.Fields.FindField("Permanent_Identifier")) = pMetFRow.Value(pMetFRow.Fields.FindField("Permanent_Identifier"))
                        pFCRowBuffer.Value(pFCRowBuffer.Fields.FindField("Meta_ProcessID")) = pMetFRow.Value(pMetFRow.Fields.FindField("Meta_ProcessID"))
                        lMetaID = pNHDFeat2MetaICur.InsertRow(pFCRowBuffer)
                    End If


                    Dim pSrcCQFilter As IQueryFilter
                    pSrcCQFilter = New QueryFilter
                    pSrcCQFilter.WhereClause = "Meta_ProcessID = " & "'" & Replace(sMetaProcessID, "'", "''") & "'"
                    pHemSrcCiteICur = pHemSrcCiteTable.Search(pSrcCQFilter, True)

                    Dim pRowSrcCRow As IRow
                    pRowSrcCRow = pHemSrcCiteICur.NextRow
                    Dim pNHDSRCQueryFilter As IQueryFilter
                    ' Each HEM source citation for the process is copied unless NHD already has
                    ' one with the same Source_DatasetID and Meta_ProcessID.
                    Do Until pRowSrcCRow Is Nothing

                        sSrcDatsetID = pRowSrcCRow.Value(pRowSrcCRow.Fields.FindField("Source_DatasetID"))

                        pNHDSRCQueryFilter = New QueryFilter
                        pNHDSRCQueryFilter.WhereClause = "Source_DatasetID = " & "'" & Replace(sSrcDatsetID, "'", "''") & "'" & " AND Meta_ProcessID = " & "'" & Replace(sMetaProcessID, "'", "''") & "'"
                        iRowCt = pNHDSrcCiteTable.RowCount(pNHDSRCQueryFilter)
                        If iRowCt = 0 Then
                            'add source citation row
                            Dim pSrcRowBuffer As IRowBuffer
                            pSrcRowBuffer = pNHDSrcCiteTable.CreateRowBuffer
                            If Not CopyHEMMetadataSourceCitationRow(pRowSrcCRow, pSrcRowBuffer) Then
                                Return False
                            End If
                            pNHDSrcCiteICur.InsertRow(pSrcRowBuffer)
                        End If
                        pRowSrcCRow = pHemSrcCiteICur.NextRow
                    Loop

                    If bUpdateNHDStatusTable Then

                        ' Status 7 is written with DuuID as ID and the Meta_ProcessID as
                        ' Permanent_Identifier. RemoveHEMMetadataToNHD deletes status rows whose
                        ' Permanent_Identifier equals a process ID, which is how these rows are
                        ' found again.
                        If Not UpdateNHDStatus(pWksp, iDuuID, sMetaProcessID, 7) Then
                            Return False
                        End If
                        ' When the link row already existed, lMetaID is 0 and no status 16 row
                        ' is added here. RemoveHEMMetadataToNHD finds status 16
                        ' rows by ID equal to a link row's OBJECTID, so this ID must stay that
                        ' ObjectID.
                        If lMetaID <> 0 AndAlso Not UpdateNHDStatus(pWksp, lMetaID, lMetaID.ToString, 16) Then
                            Return False
                        End If
                    End If
                End If

                pMetFRow = pHemFeat2MetaICur.NextRow


            Loop

            ' Flushing writes any buffered inserts; the Finally block then drops all six cursor
            ' references and forces a collection.
            pNHDMetaICur.Flush()
            pNHDSrcCiteICur.Flush()
            pNHDFeat2MetaICur.Flush()

            Return True
        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
            Return (False)
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            Return (False)
        Finally
            pHemMetaICur = Nothing
            pHemSrcCiteICur = Nothing
            pHemFeat2MetaICur = Nothing
            pNHDMetaICur = Nothing
            pNHDSrcCiteICur = Nothing
            pNHDFeat2MetaICur = Nothing
            System.GC.Collect()
        End Try

    End Function

    ''' <summary>
    ''' Copies the named metadata columns, DuuID through ContactEmailAddress, from a HEM metadata
    ''' row into an NHD metadata buffer. Both tables need every one of these names; otherwise the
    ''' lookup gives -1 and the copy returns False after reporting.
    ''' </summary>
    Public Function CopyHEMMetadataRow(ByVal pMetadataRowToCopy As IRow, ByRef pNewMetadataRowBuffer As IRowBuffer) As Boolean

        Try

            pNewMetadataRowBuffer.Value(pNewMetadataRowBuffer.Fields.FindField("DuuID")) = pMetadataRowToCopy.Value(pMetadataRowToCopy.Fields.FindField("DuuID"))
            pNewMetadataRowBuffer.Value(pNewMetadataRowBuffer.Fields.FindField("Meta_ProcessID")) = pMetadataRowToCopy.Value(pMetadataRowToCopy.Fields.FindField("Meta_ProcessID"))
            pNewMetadataRowBuffer.Value(pNewMetadataRowBuffer.Fields.FindField("ProcessDescription")) = pMetadataRowToCopy.Value(pMetadataRowToCopy.Fields.FindField("ProcessDescription"))
            pNewMetadataRowBuffer.Value(pNewMetadataRowBuffer.Fields.FindField("ProcessDate")) = pMetadataRowToCopy.Value(pMetadataRowToCopy.Fields.FindField("ProcessDate"))
            pNewMetadataRowBuffer.Value(pNewMetadataRowBuffer.Fields.FindField("AttributeAccuracyReport")) = pMetadataRowToCopy.Value(pMetadataRowToCopy.Fields.FindField("AttributeAccuracyReport"))
            pNewMetadataRowBuffer.Value(pNewMetadataRowBuffer.Fields.FindField("LogicalConsistencyReport")) = pMetadataRowToCopy.Value(pMetadataRowToCopy.Fields.FindField("LogicalConsistencyReport"))
            pNewMetadataRowBuffer.Value(pNewMetadataRowBuffer.Fields.FindField("CompletenessReport")) = pMetadataRowToCopy.Value(pMetadataRowToCopy.Fields.FindField("CompletenessReport"))
            pNewMetadataRowBuffer.Value(pNewMetadataRowBuffer.Fields.FindField("HorizPositionalAccuracyReport")) = pMetadataRowToCopy.Value(pMetadataRowToCopy.Fields.FindField("HorizPositionalAccuracyReport"))
            pNewMetadataRowBuffer.Value(pNewMetadataRowBuffer.Fields.FindField("VertPositionalAccuracyReport")) = pMetadataRowToCopy.Value(pMetadataRowToCopy.Fields.FindField("VertPositionalAccuracyReport"))
            pNewMetadataRowBuffer.Value(pNewMetadataRowBuffer.Fields.FindField("MetadataStandardName")) = pMetadataRowToCopy.Value(pMetadataRowToCopy.Fields.FindField("MetadataStandardName"))
            pNewMetadataRowBuffer.Value(pNewMetadataRowBuffer.Fields.FindField("MetadataStandardVersion")) = pMetadataRowToCopy.Value(pMetadataRowToCopy.Fields.FindField("MetadataStandardVersion"))
            pNewMetadataRowBuffer.Value(pNewMetadataRowBuffer.Fields.FindField("MetadataDate")) = pMetadataRowToCopy.Value(pMetadataRowToCopy.Fields.FindField("MetadataDate"))
            pNewMetadataRowBuffer.Value(pNewMetadataRowBuffer.Fields.FindField("DataSetCredit")) = pMetadataRowToCopy.Value(pMetadataRowToCopy.Fields.FindField("DataSetCredit"))
            pNewMetadataRowBuffer.Value(pNewMetadataRowBuffer.Fields.FindField("ContactOrganization")) = pMetadataRowToCopy.Value(pMetadataRowToCopy.Fields.FindField("ContactOrganization"))
            pNewMetadataRowBuffer.Value(pNewMetadataRowBuffer.Fields.FindField("AddressType")) = pMetadataRowToCopy.Value(pMetadataRowToCopy.Fields.FindField("AddressType"))
            pNewMetadataRowBuffer.Value(pNewMetadataRowBuffer.Fields.FindField("Address")) = pMetadataRowToCopy.Value(pMetadataRowToCopy.Fields.FindField("Address"))
            pNewMetadataRowBuffer.Value(pNewMetadataRowBuffer.Fields.FindField("City")) = pMetadataRowToCopy.Value(pMetadataRowToCopy.Fields.FindField("City"))
            pNewMetadataRowBuffer.Value(pNewMetadataRowBuffer.Fields.FindField("StateOrProvince")) = pMetadataRowToCopy.Value(pMetadataRowToCopy.Fields.FindField("StateOrProvince"))
            pNewMetadataRowBuffer.Value(pNewMetadataRowBuffer.Fields.FindField("PostalCode")) = pMetadataRowToCopy.Value(pMetadataRowToCopy.Fields.FindField("PostalCode"))
            pNewMetadataRowBuffer.Value(pNewMetadataRowBuffer.Fields.FindField("ContactVoiceTelephone")) = pMetadataRowToCopy.Value(pMetadataRowToCopy.Fields.FindField("ContactVoiceTelephone"))
            pNewMetadataRowBuffer.Value(pNewMetadataRowBuffer.Fields.FindField("ContactInstructions")) = pMetadataRowToCopy.Value(pMetadataRowToCopy.Fields.FindField("ContactInstructions"))
            pNewMetadataRowBuffer.Value(pNewMetadataRowBuffer.Fields.FindField("ContactEmailAddress")) = pMetadataRowToCopy.Value(pMetadataRowToCopy.Fields.FindField("ContactEmailAddress"))


            Return (True)
        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
            Return (False)
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            Return (False)
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Copies the source citation columns into a new NHD source citation buffer, including the
    ''' DuuID and Meta_ProcessID keys that CopyHEMMetadataToNHD and RemoveHEMMetadataToNHD match on.
    ''' </summary>
    Public Function CopyHEMMetadataSourceCitationRow(ByVal pSourceCitationRowToCopy As IRow, ByRef pNewSourceCitationRowBuffer As IRowBuffer) As Boolean

        Try

            pNewSourceCitationRowBuffer.Value(pNewSourceCitationRowBuffer.Fields.FindField("Source_DatasetID")) = pSourceCitationRowToCopy.Value(pSourceCitationRowToCopy.Fields.FindField("Source_DatasetID"))
            pNewSourceCitationRowBuffer.Value(pNewSourceCitationRowBuffer.Fields.FindField("Title")) = pSourceCitationRowToCopy.Value(pSourceCitationRowToCopy.Fields.FindField("Title"))
            pNewSourceCitationRowBuffer.Value(pNewSourceCitationRowBuffer.Fields.FindField("SourceCitationAbbreviation")) = pSourceCitationRowToCopy.Value(pSourceCitationRowToCopy.Fields.FindField("SourceCitationAbbreviation"))
            pNewSourceCitationRowBuffer.Value(pNewSourceCitationRowBuffer.Fields.FindField("Originator")) = pSourceCitationRowToCopy.Value(pSourceCitationRowToCopy.Fields.FindField("Originator"))
            pNewSourceCitationRowBuffer.Value(pNewSourceCitationRowBuffer.Fields.FindField("PublicationDate")) = pSourceCitationRowToCopy.Value(pSourceCitationRowToCopy.Fields.FindField("PublicationDate"))
            pNewSourceCitationRowBuffer.Value(pNewSourceCitationRowBuffer.Fields.FindField("BeginningDate")) = pSourceCitationRowToCopy.Value(pSourceCitationRowToCopy.Fields.FindField("BeginningDate"))
            pNewSourceCitationRowBuffer.Value(pNewSourceCitationRowBuffer.Fields.FindField("EndingDate")) = pSourceCitationRowToCopy.Value(pSourceCitationRowToCopy.Fields.FindField("EndingDate"))
            pNewSourceCitationRowBuffer.Value(pNewSourceCitationRowBuffer.Fields.FindField("SourceContribution")) = pSourceCitationRowToCopy.Value(pSourceCitationRowToCopy.Fields.FindField("SourceContribution"))
            pNewSourceCitationRowBuffer.Value(pNewSourceCitationRowBuffer.Fields.FindField("SourceScaleDenominator")) = pSourceCitationRowToCopy.Value(pSourceCitationRowToCopy.Fields.FindField("SourceScaleDenominator"))
            pNewSourceCitationRowBuffer.Value(pNewSourceCitationRowBuffer.Fields.FindField("TypeofSourceMedia")) = pSourceCitationRowToCopy.Value(pSourceCitationRowToCopy.Fields.FindField("TypeofSourceMedia"))
            pNewSourceCitationRowBuffer.Value(pNewSourceCitationRowBuffer.Fields.FindField("CalendarDate")) = pSourceCitationRowToCopy.Value(pSourceCitationRowToCopy.Fields.FindField("CalendarDate"))
            pNewSourceCitationRowBuffer.Value(pNewSourceCitationRowBuffer.Fields.FindField("SourceCurrentnessReference")) = pSourceCitationRowToCopy.Value(pSourceCitationRowToCopy.Fields.FindField("SourceCurrentnessReference"))
            pNewSourceCitationRowBuffer.Value(pNewSourceCitationRowBuffer.Fields.FindField("DuuID")) = pSourceCitationRowToCopy.Value(pSourceCitationRowToCopy.Fields.FindField("DuuID"))
            pNewSourceCitationRowBuffer.Value(pNewSourceCitationRowBuffer.Fields.FindField("Meta_ProcessID")) = pSourceCitationRowToCopy.Value(pSourceCitationRowToCopy.Fields.FindField("Meta_ProcessID"))

            Return (True)
        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
            Return (False)
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            Return (False)
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Copies the reach and measure columns of one multi-route piece: the same set the _M table
    ''' from CreateEventObjects has, apart from ObjectID.
    ''' </summary>
    Public Function CopyMultiRouteLineRow(ByVal pMRLRowToCopy As IRow, ByRef pNewMRLRowBuffer As IRowBuffer) As Boolean

        Try

            pNewMRLRowBuffer.Value(pNewMRLRowBuffer.Fields.FindField("ReachCode")) = pMRLRowToCopy.Value(pMRLRowToCopy.Fields.FindField("ReachCode"))
            pNewMRLRowBuffer.Value(pNewMRLRowBuffer.Fields.FindField("ReachSMDate")) = pMRLRowToCopy.Value(pMRLRowToCopy.Fields.FindField("ReachSMDate"))
            pNewMRLRowBuffer.Value(pNewMRLRowBuffer.Fields.FindField("FMeasure")) = pMRLRowToCopy.Value(pMRLRowToCopy.Fields.FindField("FMeasure"))
            pNewMRLRowBuffer.Value(pNewMRLRowBuffer.Fields.FindField("TMeasure")) = pMRLRowToCopy.Value(pMRLRowToCopy.Fields.FindField("TMeasure"))
            pNewMRLRowBuffer.Value(pNewMRLRowBuffer.Fields.FindField("Permanent_Identifier")) = pMRLRowToCopy.Value(pMRLRowToCopy.Fields.FindField("Permanent_Identifier"))

            Return (True)
        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
            Return (False)
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            Return (False)
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Adds one NHDStatus row with ID, Permanent_Identifier and Status unless a row with the same
    ''' Permanent_Identifier and Status already exists. ID takes no part in that check. For example,
    ''' two calls with status 7 for the same process ID add one row, and the second call's iID is
    ''' ignored. Returns True whether or not a row was added.
    ''' </summary>
    Public Function UpdateNHDStatus(ByVal pWksp As IWorkspace, ByVal iID As Integer, ByVal sPermID As String, ByVal iStatus As Integer) As Boolean
        Dim pNHDStatusICur As ICursor
        Try
            Dim pFeatWksp As IFeatureWorkspace
            pFeatWksp = pWksp

            Dim iRowcount As Integer = 0
            Dim pNHDStatusTable As ITable
            pNHDStatusTable = pFeatWksp.OpenTable(c_sNHDStatus)
            pNHDStatusICur = pNHDStatusTable.Insert(True)
            Dim pQF As IQueryFilter
            pQF = New QueryFilter
            ' Status is appended as an unquoted integer, while the identifier is quoted with its
            ' single quotes doubled.
            pQF.WhereClause = "Permanent_Identifier = '" & Replace(sPermID, "'", "''") & "' AND Status = " & iStatus.ToString
            iRowcount = pNHDStatusTable.RowCount(pQF)

            If iRowcount = 0 Then
                Dim pRowBuffer As IRowBuffer
                pRowBuffer = pNHDStatusTable.CreateRowBuffer
                pRowBuffer.Value(pRowBuffer.Fields.FindField("ID")) = iID
                pRowBuffer.Value(pRowBuffer.Fields.FindField("Permanent_Identifier")) = sPermID
                pRowBuffer.Value(pRowBuffer.Fields.FindField("Status")) = iStatus
                pNHDStatusICur.InsertRow(pRowBuffer)
            End If

            pNHDStatusICur.Flush()
            Return True

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
            Return False
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            Return False
        Finally
            pNHDStatusICur = Nothing
            System.GC.Collect()
        End Try

    End Function

    ''' <summary>
    ''' Removes from the NHD tables the rows CopyHEMMetadataToNHD may have added, for every
    ''' Meta_ProcessID in the HEM metadata table, not for a single feature. For each process it
    ''' deletes the NHD source citations, the NHD metadata, the status rows keyed by the process ID,
    ''' the status 16 rows tied to its links, and finally the links themselves. The HEM tables are
    ''' only read.
    ''' </summary>
    Public Function RemoveHEMMetadataToNHD(ByVal pWorkspace As IWorkspace) As Boolean
        Dim pFWksp As IFeatureWorkspace
        Dim pHemMetaTable As ITable
        Dim pHemFeat2MetaTable As ITable
        Dim pNhdMetaTable As ITable
        Dim pNHDSrcCiteTable As ITable
        Dim pNHDFeat2MetaTable As ITable
        Dim pNHDStatusTable As ITable

        Dim pMetaCur As ICursor
        Dim pMetaRow As IRow
        Dim pF2MetaCur As ICursor
        Dim pF2MetaRow As IRow
        Dim sHEMMetaProcessID As String
        Dim sStatusID As String
        Dim pMetaQF As IQueryFilter
        Dim pSrcCiteQF As IQueryFilter
        Dim pNHDMetaQF As IQueryFilter
        Dim pNHDStatusQF As IQueryFilter
        Dim pF2MetaQF As IQueryFilter
        Try
            pFWksp = pWorkspace
            pHemMetaTable = pFWksp.OpenTable(c_sMetadata)
            pHemFeat2MetaTable = pFWksp.OpenTable(c_sFeat2Meta)
            pNhdMetaTable = pFWksp.OpenTable(c_sNHDMetadata)
            pNHDSrcCiteTable = pFWksp.OpenTable(c_sNHDSrcCite)
            pNHDFeat2MetaTable = pFWksp.OpenTable(c_sNHDFeat2Meta)
            pNHDStatusTable = pFWksp.OpenTable(c_sNHDStatus)

            pMetaQF = New QueryFilter
            ' Only HEM metadata rows that carry a Meta_ProcessID drive deletions.
            pMetaQF.WhereClause = "Meta_ProcessID is not null"

            pMetaCur = pHemMetaTable.Search(pMetaQF, True)
            pMetaRow = pMetaCur.NextRow
            Do While Not pMetaRow Is Nothing
                sHEMMetaProcessID = pMetaRow.Value(pMetaRow.Fields.FindField("Meta_ProcessID"))
                pSrcCiteQF = New QueryFilter
                Dim iRCT As Integer
                pSrcCiteQF.WhereClause = "Meta_ProcessID = " & "'" & Replace(sHEMMetaProcessID, "'", "''") & "'"
                iRCT = pNHDSrcCiteTable.RowCount(pSrcCiteQF)
                ' RowCount is checked before each DeleteSearchedRows, so a delete runs only when
                ' there is something to remove.
                If iRCT > 0 Then
                    pNHDSrcCiteTable.DeleteSearchedRows(pSrcCiteQF)
                End If
                pSrcCiteQF = Nothing
                pNHDMetaQF = New QueryFilter
                pNHDMetaQF.WhereClause = "Meta_ProcessID = " & "'" & Replace(sHEMMetaProcessID, "'", "''") & "'"
                iRCT = pNhdMetaTable.RowCount(pNHDMetaQF)
                If iRCT > 0 Then
                    pNhdMetaTable.DeleteSearchedRows(pNHDMetaQF)
                End If
                pNHDMetaQF = Nothing
                pNHDStatusQF = New QueryFilter
                ' Status rows written with the process ID as Permanent_Identifier, which are the
                ' status 7 rows from CopyHEMMetadataToNHD, are removed here whatever their status
                ' value.
                pNHDStatusQF.WhereClause = "Permanent_Identifier = " & "'" & Replace(sHEMMetaProcessID, "'", "''") & "'"
                iRCT = pNHDStatusTable.RowCount(pNHDStatusQF)
                If iRCT > 0 Then
                    pNHDStatusTable.DeleteSearchedRows(pNHDStatusQF)
                End If
                pNHDStatusQF = Nothing
                pF2MetaQF = New QueryFilter
                pF2MetaQF.WhereClause = "Meta_ProcessID = " & "'" & Replace(sHEMMetaProcessID, "'", "''") & "'"
                ' Status 16 rows store a link's OBJECTID in ID, so they must be found by walking
                ' the links before those links are deleted below.
                pF2MetaCur = pNHDFeat2MetaTable.Search(pF2MetaQF, True)
                pF2MetaRow = pF2MetaCur.NextRow
                Do While Not pF2MetaRow Is Nothing
                    sStatusID = pF2MetaRow.Value(pF2MetaRow.Fields.FindField("OBJECTID"))
                    pNHDStatusQF = New QueryFilter
                    ' The OBJECTID is numeric and is appended unquoted; for example a link with
                    ' OBJECTID 42 gives the filter ID = 42 and status = 16.
                    pNHDStatusQF.WhereClause = "ID = " & sStatusID & " and status = 16"
                    iRCT = pNHDStatusTable.RowCount(pNHDStatusQF)
                    If iRCT > 0 Then
                        pNHDStatusTable.DeleteSearchedRows(pNHDStatusQF)
                    End If
                    pNHDStatusQF = Nothing
                    pF2MetaRow = pF2MetaCur.NextRow

                Loop 'next nhdfeature2metadata row
                ' The search cursor on the link table is released and collected before
                ' DeleteSearchedRows runs on that same table.
                pF2MetaCur = Nothing
                System.GC.Collect()
                ' The filter that walked the links now deletes all of them for this process.
                pNHDFeat2MetaTable.DeleteSearchedRows(pF2MetaQF)

                pMetaRow = pMetaCur.NextRow
            Loop 'next metadata row
            pMetaCur = Nothing
            System.GC.Collect()

            Return (True)
        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
            Return False
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            Return False
        Finally
            ' Every local reference is cleared and a collection forced so COM objects held by this
            ' call are released on both success and failure.
            pFWksp = Nothing
            pHemMetaTable = Nothing
            pMetaQF = Nothing
            pMetaCur = Nothing
            pMetaRow = Nothing
            sHEMMetaProcessID = Nothing
            sStatusID = Nothing
            pHemFeat2MetaTable = Nothing
            pF2MetaRow = Nothing
            pF2MetaQF = Nothing
            pF2MetaCur = Nothing
            pNhdMetaTable = Nothing
            pNHDMetaQF = Nothing
            pNHDSrcCiteTable = Nothing
            pSrcCiteQF = Nothing
            pNHDFeat2MetaTable = Nothing
            pNHDStatusTable = Nothing
            pNHDStatusQF = Nothing
            System.GC.Collect()
        End Try

    End Function
End Module
