' Creates the four HEM metadata tables (HEMFeatureToMetadata, HEMMetadata, HEMSourceCitation and
' HEMMetadataIDs) in a geodatabase workspace, under the owner taken from the name of a given
' table, and adds helpers that build field definitions and qualify table names. Both table-set
' routines follow the same order: parse the owner, look up all four tables, return at once if none
' is missing, read the configuration keyword on remote databases, create only the missing tables,
' then work out a seed DuuID and store it in a new HEMMetadataIDs table. Tables that already exist
' are never altered. The module-level ConfigKeyword and ConfigKeySet values are read before the
' tables are created and cleared in each routine's Finally block.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports System.Runtime.InteropServices
Imports VB = Microsoft.VisualBasic


Partial Public Module mdlShared

#Region "Metadata table set parameterizers"
    '20091013 - new parameterizer
    '20091021 - fix to use DMU_StandardInterface and IDMU_DataModelProperties
    '20100302 - Update to use HEMFeatureToMetadata METADCITE and HEMMetadataIDs METAIDS (METAIDS)
    '20100311 - Add HEMMetadataIDs table setup to include a master DuuID value
    '20100407 - Revert back to METAIDS table setup so no code changes break compatibility...
    '   This change breaks compatibility between newer and older tables and should be revisited
    '   when the next version level is setup...  Created a new configuration keyword that will
    '   practically guarantee that Metadata table sets will be setup here that are not compatible
    '   with older versions.
    '20100727 - Add code to check remote database for existance of tables with configuration keyword.
    '   Existing table sets are not altered, only any missing tables are added.
    '20101229 - Change to use HEMMetadataIDs table instead of METAIDS
    '20101230 - Change to use HEMMetadataIDs table instead of METAIDS
    '   This change applies GEN01 behavior changes to only newly created HEMMetadataIDs tables
    '20110329 - Change Metadata table set create to first look for an existing one and return
    '   successful create result if/when it is found.
    '20110330 - Revert to 20101230 code.
    '20110330 - Add test for database being SDE.  If SDE, apply Configuration Keyword.
    '20110413 - Change to apply conditionally set Configuration Keyword if running SDE version
    '   >= 10.x.x
    '20110414 - Add more robust error checking to Configuration Keyword determination.
    '20110501 - Add better error capture to the SDE test for Configuration Keyword.
    '20110718 - Add method for creating ComID MetadataIDs table
    '20111024 - Fix up CreateMetadataTableSet_Com
    '20111025 - Revert to use CreateMetadataTableSet procedure
    '20111025 - Add conditional test to CreateMetadataTableSet to post-apply GEN01 to created tables
    '   when HEMMetadataIDs is not present to insure that tables pre-post GEN01 are not mixed.
    '20121114 - Add new routine to address table set creation when only the HEMFeatureToMetadata table is missing
Public Function CreateMetadataTableSet_OLD(ByVal pFWS As IFeatureWorkspace, ByVal pTab As ITable) As Boolean
    ' Returns True when the set is complete or was completed, and False when a create call returns
    ' Nothing or throws. Tables created before a failure stay in place, so a later call creates
    ' only the ones still missing.
    Try
        Dim pUID As New UID
        Dim strConfigKeyword As String = ""
        Dim pDS As IDataset
        Dim strbase As String
        Dim strTable As String
        Dim strOwner As String
        Dim strTableName As String
        Dim pTabFeatMeta As ITable
        Dim pTabMeta As ITable
        Dim pTabSrcCite As ITable
        Dim pTabMetaIDs As ITable
        Dim pTabNewTables As ITable
        Dim pFields As IFields
        Dim pFld As IFieldsEdit
        'Hardcoded design constants
        Const c_sFeat2Meta As String = "HEMFeatureToMetadata"
        Const c_sMetadata As String = "HEMMetadata"
        Const c_sSrcCite As String = "HEMSourceCitation"
        Const c_sMetaIDs As String = "HEMMetadataIDs"

        ' The owner part of pTab's qualified name is the owner under which all four metadata
        ' tables are looked up, so the set is bound to the schema of the table passed in.
        pDS = pTab
        Dim pSS As ISQLSyntax = pDS.Workspace
        strTable = pDS.Name
        strOwner = ""
        pSS.ParseTableName(strTable, strbase, strOwner, strTableName)

        ' see if the tables we want are there - if so, return true
        pTabFeatMeta = GetTableByName2(c_sFeat2Meta, pFWS, strOwner, False)
        pTabMeta = GetTableByName2(c_sMetadata, pFWS, strOwner, False)
        pTabSrcCite = GetTableByName2(c_sSrcCite, pFWS, strOwner, False)
        pTabMetaIDs = GetTableByName2(c_sMetaIDs, pFWS, strOwner, False)
        ' The empty Then branch means "at least one table is missing, carry on". With all four
        ' present, the GoTo leaves the Try block, and the Finally still resets the configuration
        ' keyword state.
        If pTabFeatMeta Is Nothing Or pTabMeta Is Nothing Or pTabSrcCite Is Nothing Or pTabMetaIDs Is Nothing Then
        Else
            CreateMetadataTableSet_OLD = True
            GoTo CreateMetadataTableSet_Finally
        End If
        Dim pWS As IWorkspace
        pWS = pFWS
        ' Only remote (SDE) workspaces use a configuration keyword. For local workspaces
        ' ConfigKeyword keeps whatever value it has, which is empty after any earlier call because
        ' of the Finally reset.
        If pWS.Type = esriWorkspaceType.esriRemoteDatabaseWorkspace Then
            If Not ConfigKeySet Then ConfigKeyword = GetConfigKeyword(pFWS)
        End If
        ' Gives every new table the standard geodatabase object row class, so rows are plain
        ' objects with an ObjectID and no extension class.
        pUID.Value = "esriGeoDatabase.Object"

        '20100727 - Change logic for checking results of GetTableByName2 return and creating table if null
        If pTabFeatMeta Is Nothing Then
            ' The field order here fixes the column indexes of the new table: ObjectID is 0, and
            ' the remaining fields follow in the order they are added.
            pFields = New Fields
            pFld = pFields
            pFld.AddField(MakeField("ObjectID", esriFieldType.esriFieldTypeOID, False))
            pFld.AddField(MakeField("Permanent_Identifier", esriFieldType.esriFieldTypeString, True, 40))
            pFld.AddField(MakeField("Meta_ProcessID", esriFieldType.esriFieldTypeString, True, 40))
            pFld.AddField(MakeField("ComID", esriFieldType.esriFieldTypeInteger, True))
            pFld.AddField(MakeField("DuuID", esriFieldType.esriFieldTypeInteger, True))
            pTabNewTables = pFWS.CreateTable(c_sFeat2Meta, pFields, pUID, Nothing, ConfigKeyword)
            ' CreateTable normally throws on failure, which lands in the Catch blocks below. This
            ' Nothing check is a second guard that returns False without a message.
            If pTabNewTables Is Nothing Then
                CreateMetadataTableSet_OLD = False
                GoTo CreateMetadataTableSet_Finally
            End If
        End If

        ' ProcessDescription and ProcessDate are created non-nullable, so any row written to
        ' HEMMetadata must supply both along with DuuID.
        If pTabMeta Is Nothing Then
            pFields = New Fields
            pFld = pFields
            pFld.AddField(MakeField("ObjectID", esriFieldType.esriFieldTypeOID, False))
            pFld.AddField(MakeField("DuuID", esriFieldType.esriFieldTypeInteger, False))
            pFld.AddField(MakeField("Meta_ProcessID", esriFieldType.esriFieldTypeString, True, 40))
            pFld.AddField(MakeField("ProcessDescription", esriFieldType.esriFieldTypeString, False, 4000))
            pFld.AddField(MakeField("ProcessDate", esriFieldType.esriFieldTypeDate, False, 8))
            pFld.AddField(MakeField("AttributeAccuracyReport", esriFieldType.esriFieldTypeString, True, 1800))
            pFld.AddField(MakeField("LogicalConsistencyReport", esriFieldType.esriFieldTypeString, True, 1000))
            pFld.AddField(MakeField("CompletenessReport", esriFieldType.esriFieldTypeString, True, 2400))
            pFld.AddField(MakeField("HorizPositionalAccuracyReport", esriFieldType.esriFieldTypeString, True, 3100))
            pFld.AddField(MakeField("VertPositionalAccuracyReport", esriFieldType.esriFieldTypeString, True, 3100))
            pFld.AddField(MakeField("MetadataStandardName", esriFieldType.esriFieldTypeString, True, 100))
            pFld.AddField(MakeField("MetadataStandardVersion", esriFieldType.esriFieldTypeString, True, 40))
            pFld.AddField(MakeField("MetadataDate", esriFieldType.esriFieldTypeDate, True, 8))
            pFld.AddField(MakeField("DataSetCredit", esriFieldType.esriFieldTypeString, True, 4000))
            pFld.AddField(MakeField("ContactOrganization", esriFieldType.esriFieldTypeString, True, 100))
            pFld.AddField(MakeField("AddressType", esriFieldType.esriFieldTypeString, True, 40))
            pFld.AddField(MakeField("Address", esriFieldType.esriFieldTypeString, True, 100))
            pFld.AddField(MakeField("City", esriFieldType.esriFieldTypeString, True, 40))
            pFld.AddField(MakeField("StateOrProvince", esriFieldType.esriFieldTypeString, True, 30))
            pFld.AddField(MakeField("PostalCode", esriFieldType.esriFieldTypeString, True, 20))
            pFld.AddField(MakeField("ContactVoiceTelephone", esriFieldType.esriFieldTypeString, True, 40))
            pFld.AddField(MakeField("ContactInstructions", esriFieldType.esriFieldTypeString, True, 120))
            pFld.AddField(MakeField("ContactEmailAddress", esriFieldType.esriFieldTypeString, True, 40))
            pTabNewTables = pFWS.CreateTable(c_sMetadata, pFields, pUID, Nothing, ConfigKeyword)
            If pTabNewTables Is Nothing Then
                CreateMetadataTableSet_OLD = False
                GoTo CreateMetadataTableSet_Finally
            End If
        End If

        If pTabSrcCite Is Nothing Then
            pFields = New Fields
            pFld = pFields
            pFld.AddField(MakeField("ObjectID", esriFieldType.esriFieldTypeOID, False))
            pFld.AddField(MakeField("Source_DatasetID", esriFieldType.esriFieldTypeString, True, 40))
            pFld.AddField(MakeField("Title", esriFieldType.esriFieldTypeString, True, 255))
            pFld.AddField(MakeField("SourceCitationAbbreviation", esriFieldType.esriFieldTypeString, True, 255))
            pFld.AddField(MakeField("Originator", esriFieldType.esriFieldTypeString, True, 400))
            pFld.AddField(MakeField("PublicationDate", esriFieldType.esriFieldTypeDate, True, 8))
            pFld.AddField(MakeField("BeginningDate", esriFieldType.esriFieldTypeDate, True, 8))
            pFld.AddField(MakeField("EndingDate", esriFieldType.esriFieldTypeDate, True, 8))
            pFld.AddField(MakeField("SourceContribution", esriFieldType.esriFieldTypeString, True, 255))
            pFld.AddField(MakeField("SourceScaleDenominator", esriFieldType.esriFieldTypeInteger, True))
            pFld.AddField(MakeField("TypeofSourceMedia", esriFieldType.esriFieldTypeString, True, 255))
            pFld.AddField(MakeField("CalendarDate", esriFieldType.esriFieldTypeDate, True, 8))
            ' No length is passed, so MakeField leaves the string length at the field's default.
            pFld.AddField(MakeField("SourceCurrentnessReference", esriFieldType.esriFieldTypeString, True))
            pFld.AddField(MakeField("DuuID", esriFieldType.esriFieldTypeInteger, False))
            pFld.AddField(MakeField("Meta_ProcessID", esriFieldType.esriFieldTypeString, True, 40))
            pTabNewTables = pFWS.CreateTable(c_sSrcCite, pFields, pUID, Nothing, ConfigKeyword)
            If pTabNewTables Is Nothing Then
                CreateMetadataTableSet_OLD = False
                GoTo CreateMetadataTableSet_Finally
            End If
        End If

        ' Default seed DuuID. It changes only when the older metadata table holds a matching row.
        Dim lDuuID As Integer = -200

        Const c_sOldMeta As String = "NHDMetadata"
        Dim pTabOldMeta As ITable
        ' Looks for the older NHDMetadata table under the same owner. When it is absent, the seed
        ' stays -200.
        pTabOldMeta = GetTableByName2(c_sOldMeta, pFWS, strOwner, False)
        If Not pTabOldMeta Is Nothing Then
            Dim pQF As IQueryFilter
            Dim pCur As ICursor
            Dim pRow As IRow
            pQF = New QueryFilter
            '20081017 - add protect block to guarantee cursor is dereferenced when
            '   an exit must be taken due to any error
            Try
                pQF.WhereClause = "DUUID = -200"
                pCur = pTabOldMeta.Search(pQF, False)
                pRow = pCur.NextRow
                Do While Not pRow Is Nothing
                    ' When the DuuID column exists, any row returned by the DUUID = -200 filter
                    ' sets the seed to -201, so the new IDs table starts from a value different
                    ' from the one the old table already uses.
                    If pRow.Fields.FindField("DuuID") > -1 Then
                        If Not IsDBNull(pRow.Fields.FindField("DuuID")) Then
                            lDuuID = -201
                        End If
                    End If
                    pRow = pCur.NextRow
                Loop
            Catch exOldMeta As Exception
                ' Any error while reading the old table falls back to the -200 seed instead of
                ' aborting creation of the set.
                lDuuID = -200
            Finally
                pQF = Nothing
                pCur = Nothing
                pRow = Nothing
                ' Clearing the references and forcing a collection releases the COM cursor on the
                ' old table before more tables are created in the same workspace.
                GC.Collect()
            End Try
        End If

        If Not (pTabFeatMeta Is Nothing Or pTabMeta Is Nothing Or pTabSrcCite Is Nothing Or pTabMetaIDs Is Nothing) Then
            CreateMetadataTableSet_OLD = True
            Exit Function
        End If

        ' A seed row is written only when HEMMetadataIDs itself is newly created. If that table
        ' already existed while others were missing, no row is added.
        If pTabMetaIDs Is Nothing Then
            pFields = New Fields
            pFld = pFields
            pFld.AddField(MakeField("ObjectID", esriFieldType.esriFieldTypeOID, False))
            pFld.AddField(MakeField("ComID", esriFieldType.esriFieldTypeInteger, False))
            pFld.AddField(MakeField("DuuID", esriFieldType.esriFieldTypeInteger, False))
            pTabNewTables = pFWS.CreateTable(c_sMetaIDs, pFields, pUID, Nothing, ConfigKeyword)
            If pTabNewTables Is Nothing Then
                CreateMetadataTableSet_OLD = False
                GoTo CreateMetadataTableSet_Finally
            End If
            Dim pRow As IRow = pTabNewTables.CreateRow
            ' Index 1 is ComID and index 2 is DuuID, following the field order above (ObjectID is
            ' 0). This routine stores ComID -1 and the derived DuuID, e.g. -201 when the old table
            ' held a -200 row.
            pRow.Value(1) = -1
            pRow.Value(2) = lDuuID
            pRow.Store()
        End If
        pFld = Nothing
        pFields = Nothing
        pTabNewTables = Nothing
        pUID = Nothing

        CreateMetadataTableSet_OLD = True

        Exit Function

    Catch exCOM As COMException

        ' COMException comes first so that geodatabase errors get their own caption. Both handlers
        ' report through showErrorMessage and return False.
        showErrorMessage(True, exCOM, "COM Error.")

        CreateMetadataTableSet_OLD = False

        Exit Function

    Catch ex As Exception

        showErrorMessage(True, ex, "HEM Error")

        CreateMetadataTableSet_OLD = False

        Exit Function

    Finally
        ' Runs on every exit path, including the GoTo and Exit Function returns, so each call
        ' starts without a cached keyword unless a caller sets ConfigKeySet again before the next
        ' call.
        ConfigKeyword = ""
        ConfigKeySet = False
    End Try

' Reached only through the GoTo statements. The Exit Function paths return the same function-name
' variable directly.
CreateMetadataTableSet_Finally:
    Return CreateMetadataTableSet_OLD

End Function

''' <summary>
''' Same creation flow as CreateMetadataTableSet_OLD, but the HEMMetadataIDs seed comes from the
''' NRW_NHD_SEQ entry of a SEQUENCE table instead of the older NHDMetadata table, and both ComID and
''' DuuID of the seed row get that value.
''' </summary>
Public Function CreateMetadataTableSet(ByVal pFWS As IFeatureWorkspace, ByVal pTab As ITable) As Boolean

    Try
        Dim lDuuID As Integer
        Dim pUID As New UID
        Dim strConfigKeyword As String = ""
        Dim pDS As IDataset
        Dim strbase As String
        Dim strTable As String
        Dim strOwner As String
        Dim strTableName As String

        Dim pTabFeatMeta As ITable
        Dim pTabMeta As ITable
        Dim pTabSrcCite As ITable
        Dim pTabMetaIDs As ITable
        Dim pTabNewTables As ITable
        Dim pFields As IFields
        Dim pFld As IFieldsEdit

        pDS = pTab
        Dim pSS As ISQLSyntax = pDS.Workspace
        strTable = pDS.Name
        strOwner = ""
        ' ParseTableName splits the name of pTab into database, owner and table. The owner lands
        ' in strOwner and is the owner under which the four metadata tables are looked up below.
        pSS.ParseTableName(strTable, strbase, strOwner, strTableName)

        ' The table names come from module-level constants, so these lookups must match the names
        ' used when the tables are created below.
        pTabFeatMeta = GetTableByName2(c_sFeat2Meta, pFWS, strOwner, False)
        pTabMeta = GetTableByName2(c_sMetadata, pFWS, strOwner, False)
        pTabSrcCite = GetTableByName2(c_sSrcCite, pFWS, strOwner, False)
        pTabMetaIDs = GetTableByName2(c_sMetaIDs, pFWS, strOwner, False)
        ' If all four exist, the routine returns True before touching the configuration keyword or
        ' the sequence table.
        If pTabFeatMeta Is Nothing Or pTabMeta Is Nothing Or pTabSrcCite Is Nothing Or pTabMetaIDs Is Nothing Then
        Else
            CreateMetadataTableSet = True
            GoTo CreateMetadataTableSet_Finally
        End If
        Dim pWS As IWorkspace
        pWS = pFWS
        ' On SDE the keyword is fetched once per call and passed to every CreateTable below, so
        ' all new tables share one storage configuration.
        If pWS.Type = esriWorkspaceType.esriRemoteDatabaseWorkspace Then
            If Not ConfigKeySet Then ConfigKeyword = GetConfigKeyword(pFWS)
        End If
        pUID.Value = "esriGeoDatabase.Object"

        '20100727 - Change logic for checking results of GetTableByName2 return and creating table if null
        If pTabFeatMeta Is Nothing Then
            pFields = New Fields
            pFld = pFields
            pFld.AddField(MakeField("ObjectID", esriFieldType.esriFieldTypeOID, False))
            pFld.AddField(MakeField("Permanent_Identifier", esriFieldType.esriFieldTypeString, True, 40))
            pFld.AddField(MakeField("Meta_ProcessID", esriFieldType.esriFieldTypeString, True, 40))
            pFld.AddField(MakeField("ComID", esriFieldType.esriFieldTypeInteger, True))
            pFld.AddField(MakeField("DuuID", esriFieldType.esriFieldTypeInteger, True))
            pTabNewTables = pFWS.CreateTable(c_sFeat2Meta, pFields, pUID, Nothing, ConfigKeyword)
            ' Returning here leaves any tables already created in this call in place.
            ' HEMMetadataIDs and its seed row are then not created until a later call succeeds.
            If pTabNewTables Is Nothing Then
                CreateMetadataTableSet = False
                GoTo CreateMetadataTableSet_Finally
            End If
        End If

        If pTabMeta Is Nothing Then
            pFields = New Fields
            pFld = pFields
            pFld.AddField(MakeField("ObjectID", esriFieldType.esriFieldTypeOID, False))
            pFld.AddField(MakeField("DuuID", esriFieldType.esriFieldTypeInteger, False))
            pFld.AddField(MakeField("Meta_ProcessID", esriFieldType.esriFieldTypeString, True, 40))
            pFld.AddField(MakeField("ProcessDescription", esriFieldType.esriFieldTypeString, False, 4000))
            pFld.AddField(MakeField("ProcessDate", esriFieldType.esriFieldTypeDate, False, 8))
            pFld.AddField(MakeField("AttributeAccuracyReport", esriFieldType.esriFieldTypeString, True, 1800))
            pFld.AddField(MakeField("LogicalConsistencyReport", esriFieldType.esriFieldTypeString, True, 1000))
            pFld.AddField(MakeField("CompletenessReport", esriFieldType.esriFieldTypeString, True, 2400))
            pFld.AddField(MakeField("HorizPositionalAccuracyReport", esriFieldType.esriFieldTypeString, True, 3100))
            pFld.AddField(MakeField("VertPositionalAccuracyReport", esriFieldType.esriFieldTypeString, True, 3100))
            pFld.AddField(MakeField("MetadataStandardName", esriFieldType.esriFieldTypeString, True, 100))
            pFld.AddField(MakeField("MetadataStandardVersion", esriFieldType.esriFieldTypeString, True, 40))
            pFld.AddField(MakeField("MetadataDate", esriFieldType.esriFieldTypeDate, True, 8))
            pFld.AddField(MakeField("DataSetCredit", esriFieldType.esriFieldTypeString, True, 4000))
            pFld.AddField(MakeField("ContactOrganization", esriFieldType.esriFieldTypeString, True, 100))
            pFld.AddField(MakeField("AddressType", esriFieldType.esriFieldTypeString, True, 40))
            pFld.AddField(MakeField("Address", esriFieldType.esriFieldTypeString, True, 100))
            pFld.AddField(MakeField("City", esriFieldType.esriFieldTypeString, True, 40))
            pFld.AddField(MakeField("StateOrProvince", esriFieldType.esriFieldTypeString, True, 30))
            pFld.AddField(MakeField("PostalCode", esriFieldType.esriFieldTypeString, True, 20))
            pFld.AddField(MakeField("ContactVoiceTelephone", esriFieldType.esriFieldTypeString, True, 40))
            pFld.AddField(MakeField("ContactInstructions", esriFieldType.esriFieldTypeString, True, 120))
            pFld.AddField(MakeField("ContactEmailAddress", esriFieldType.esriFieldTypeString, True, 40))
            pTabNewTables = pFWS.CreateTable(c_sMetadata, pFields, pUID, Nothing, ConfigKeyword)
            If pTabNewTables Is Nothing Then
                CreateMetadataTableSet = False
                GoTo CreateMetadataTableSet_Finally
            End If
        End If

        If pTabSrcCite Is Nothing Then
            pFields = New Fields
            pFld = pFields
            pFld.AddField(MakeField("ObjectID", esriFieldType.esriFieldTypeOID, False))
            pFld.AddField(MakeField("Source_DatasetID", esriFieldType.esriFieldTypeString, True, 40))
            pFld.AddField(MakeField("Title", esriFieldType.esriFieldTypeString, True, 255))
            pFld.AddField(MakeField("SourceCitationAbbreviation", esriFieldType.esriFieldTypeString, True, 255))
            pFld.AddField(MakeField("Originator", esriFieldType.esriFieldTypeString, True, 400))
            pFld.AddField(MakeField("PublicationDate", esriFieldType.esriFieldTypeDate, True, 8))
            pFld.AddField(MakeField("BeginningDate", esriFieldType.esriFieldTypeDate, True, 8))
            pFld.AddField(MakeField("EndingDate", esriFieldType.esriFieldTypeDate, True, 8))
            pFld.AddField(MakeField("SourceContribution", esriFieldType.esriFieldTypeString, True, 255))
            pFld.AddField(MakeField("SourceScaleDenominator", esriFieldType.esriFieldTypeInteger, True))
            pFld.AddField(MakeField("TypeofSourceMedia", esriFieldType.esriFieldTypeString, True, 255))
            pFld.AddField(MakeField("CalendarDate", esriFieldType.esriFieldTypeDate, True, 8))
            pFld.AddField(MakeField("SourceCurrentnessReference", esriFieldType.esriFieldTypeString, True))
            pFld.AddField(MakeField("DuuID", esriFieldType.esriFieldTypeInteger, False))
            pFld.AddField(MakeField("Meta_ProcessID", esriFieldType.esriFieldTypeString, True, 40))
            pTabNewTables = pFWS.CreateTable(c_sSrcCite, pFields, pUID, Nothing, ConfigKeyword)
            If pTabNewTables Is Nothing Then
                CreateMetadataTableSet = False
                GoTo CreateMetadataTableSet_Finally
            End If
        End If

        ' Stays 0 unless a usable NEXTVALUE is read, and 0 selects the -200 fallback below.
        Dim idxRec As Integer = 0

        Const c_sSeq As String = "SEQUENCE"
        Dim pTabSeq As ITable
        ' An empty owner is passed, so the SEQUENCE table is looked up unqualified rather than
        ' under the metadata owner.
        pTabSeq = GetTableByName2(c_sSeq, pFWS, "", False)
        If Not pTabSeq Is Nothing Then
            Dim pQF As IQueryFilter
            Dim pCur As ICursor
            Dim pRow As IRow
            pQF = New QueryFilter
            Try
                ' Only the first row matching the name is read. Any further rows are ignored.
                pQF.WhereClause = "NAME = 'NRW_NHD_SEQ'"
                pCur = pTabSeq.Search(pQF, False)
                pRow = pCur.NextRow
                If Not pRow Is Nothing Then
                    If pRow.Fields.FindField("NEXTVALUE") > -1 Then
                        If Not IsDBNull(pRow.Value(pRow.Fields.FindField("NEXTVALUE"))) Then
                            ' With Option Strict Off, the field value is converted to Integer
                            ' implicitly. A value outside Integer range throws, the empty Catch
                            ' swallows it, and idxRec stays 0.
                            idxRec = pRow.Value(pRow.Fields.FindField("NEXTVALUE"))
                        End If
                    End If
                End If
            Catch exSeq As Exception

            Finally
                pQF = Nothing
                pCur = Nothing
                pRow = Nothing
                ' Every failure in the sequence read, including a missing NEXTVALUE field or a
                ' null value, is silently ignored and leads to the -200 seed.
                GC.Collect()
            End Try
        End If

        ' Negates the sequence value to form the seed. For example, NEXTVALUE 1500 gives lDuuID
        ' -1500, and no table, no row or a null value gives -200.
        If idxRec = 0 Then
            lDuuID = -200
        Else
            lDuuID = idxRec
            lDuuID = lDuuID * -1
        End If

        If Not (pTabFeatMeta Is Nothing Or pTabMeta Is Nothing Or pTabSrcCite Is Nothing Or pTabMetaIDs Is Nothing) Then
            CreateMetadataTableSet = True
            Exit Function
        End If

        ' As in the older routine, the seed row is added only to a newly created HEMMetadataIDs
        ' table.
        If pTabMetaIDs Is Nothing Then
            pFields = New Fields
            pFld = pFields
            pFld.AddField(MakeField("ObjectID", esriFieldType.esriFieldTypeOID, False))
            pFld.AddField(MakeField("ComID", esriFieldType.esriFieldTypeInteger, False))
            pFld.AddField(MakeField("DuuID", esriFieldType.esriFieldTypeInteger, False))
            pTabNewTables = pFWS.CreateTable(c_sMetaIDs, pFields, pUID, Nothing, ConfigKeyword)
            If pTabNewTables Is Nothing Then
                CreateMetadataTableSet = False
                GoTo CreateMetadataTableSet_Finally
            End If
            Dim pRow As IRow = pTabNewTables.CreateRow
            ' Index 1 is ComID and index 2 is DuuID, so with NEXTVALUE 1500 the seed row holds
            ' ComID -1500 and DuuID -1500.
            pRow.Value(1) = lDuuID
            pRow.Value(2) = lDuuID
            pRow.Store()
        End If
        pFld = Nothing
        pFields = Nothing
        pTabNewTables = Nothing
        pUID = Nothing

        CreateMetadataTableSet = True

        Exit Function

    Catch exCOM As COMException

        ' Both handlers show the error and return False. Tables created before the exception are
        ' kept.
        showErrorMessage(True, exCOM, "COM Error.")

        CreateMetadataTableSet = False

        Exit Function

    Catch ex As Exception

        showErrorMessage(True, ex, "HEM Error")

        CreateMetadataTableSet = False

        Exit Function

    Finally
        ' Clears the shared keyword state on every exit so the next call determines the keyword
        ' again.
        ConfigKeyword = ""
        ConfigKeySet = False
    End Try

CreateMetadataTableSet_Finally:
    Return CreateMetadataTableSet


End Function
#End Region

#Region "Other table parameterizers"
''' <summary>
''' Builds an unattached field definition for a Fields collection. A length of 0 or less leaves the
''' type's default length, so only string fields that need a size pass lLen. With Option Strict Off,
''' the Long length is narrowed to the Integer Length property implicitly.
''' </summary>
Public Function MakeField(ByVal strName As String, ByVal varType As esriFieldType, ByVal bAllowNull As Boolean, Optional ByVal lLen As Long = 0) As IField
    Dim pField As IFieldEdit

    pField = New Field
    pField.Name = strName
    pField.Type = varType
    ' Date and integer fields in this module pass 8 or nothing. The length matters only for string
    ' fields.
    If lLen > 0 Then pField.Length = lLen
    pField.IsNullable = bAllowNull
    MakeField = pField
End Function

''' <summary>
''' Returns an owner-qualified name for remote databases and a bare name for other workspaces, so
''' the same table name works with both kinds of workspace.
''' </summary>
Public Function GetQualifiedName(ByVal pWorkspace As IWorkspace, ByVal strName As String, ByVal strOwner As String) As String
    'this routine returns a table or feature class name appropriate for the
    'index function for add join
    'if in an SDE db, the SDE db prepends the owner of the table to the name: NHD.ArcReachatcher
    'if in a FGDB, the FGDB strips the leading qualifier: ArcReachatcher

    Dim pDBInfo As IDatabaseConnectionInfo
    Dim pSQLS As ISQLSyntax


    ' Only remote workspaces get qualification. A name that already contains a dot is assumed to
    ' carry its owner and is returned unchanged.
    If pWorkspace.Type = esriWorkspaceType.esriRemoteDatabaseWorkspace Then

        If InStr(strName, ".") = 0 Then
            'name contains no owner, add it
            pDBInfo = pWorkspace
            pSQLS = pWorkspace
            ' QualifyTableName combines the connected database, the given owner and the bare name
            ' in the syntax of that database.
            GetQualifiedName = pSQLS.QualifyTableName(pDBInfo.ConnectedDatabase, strOwner, strName)
        Else
            GetQualifiedName = strName
        End If
    Else
        'if name contains an owner, it is not needed
        'cannot run index table with an owner spec in FGDB

        If InStr(strName, ".") > 0 Then
            ' Keeps only the text after the last dot. For example, "db.owner.Flow" has its last
            ' dot at position 9 of 13 characters, so Right(…, 4) returns "Flow".
            strName = VB.Right(strName, Len(strName) - InStrRev(strName, "."))
        End If
        GetQualifiedName = strName

    End If


End Function
#End Region


End Module
