Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.ArcMapUI
Imports System.IO
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Location
Imports System.Runtime.InteropServices

Partial Module mdlShared


#Region "Table/featureclass/layer lookup methods"

    Public Function GetTableByName(ByVal Name As String, _
                                   ByVal pWorkspace As IWorkspace, _
                                   ByVal strOwner As String) As ITable
        ' Summary: Locates and returns a Table object for a feature class with
        '     the passed-in Name, inside the passed workspace. Uses the supplied
        '     owner name for personal geodatabases.  This routine will find the
        '     file geodatabase, egdb tables regardless of the owner.  If geodatabase
        '     we're looking for is NOT owned by the connected user, then the
        '     owner name should be prepended to the geodatbase object name. For
        '     example, if one user is connected and wants to get to an object
        '     owned by another user in an enterprise geodatabase, then that owner
        '     name and a '.' must be prepended to the geodatabase object name.

        Try

            Dim pDSnames As IEnumDatasetName
            Dim pTableName As IDatasetName
            Dim pFWorkspace As IFeatureWorkspace
            Dim pTable As ITable

            pDSnames = pWorkspace.DatasetNames(esriDatasetType.esriDTTable)
            pFWorkspace = pWorkspace
            pDSnames.Reset()
            pTableName = pDSnames.Next

            Dim pGDBLayerName As String


            ' look with the qualified name in the case of a Oracle or SQLServer gdb
            pGDBLayerName = UCase(GetQualifiedName(pWorkspace, UCase(Name), strOwner))

            ' step through the datasets/featureclasses within the workspace
            Do Until pTableName Is Nothing

                ' in Oracle and SQLServer, first look at the fully qualified name of the featureclass or table
                If UCase(GetQualifiedName(pWorkspace, pTableName.Name, strOwner)) = pGDBLayerName Then
                    ' The table is opened by the name the workspace enumerated, not by the
                    ' caller's spelling.
                    pTable = pFWorkspace.OpenTable(pTableName.Name)
                    Exit Do ' we found the FC we need

                Else
                    pTableName = pDSnames.Next
                End If
            Loop

            ' Nope, nothing is found, return a nothing FC
            If pTable Is Nothing Then
                GetTableByName = Nothing
            Else
                GetTableByName = pTable
            End If

        Catch ex As COMException
            logError(ex)
            ' Any failure, including a Nothing workspace, yields Nothing, so callers cannot tell
            ' an error from a missing table.
            GetTableByName = Nothing

        Catch ex As Exception
            logError(ex)
            GetTableByName = Nothing

        Finally
        End Try
    End Function

    Public Function GetTableByName2(ByVal Name As String, _
                                        ByVal pWorkspace As IWorkspace, _
                                        ByVal strOwner As String, _
                                        ByVal blnUseCache As Boolean) As ITable
        ' Summary: Locates and returns a Table object for a feature class with
        '     the passed-in Name, inside the passed workspace. Uses the supplied
        '     owner name for personal geodatabases.  This routine will find the
        '     file geodatabase, egdb tables regardless of the owner.  If geodatabase
        '     we're looking for is NOT owned by the connected user, then the
        '     owner name should be prepended to the geodatbase object name. For
        '     example, if one user is connected and wants to get to an object
        '     owned by another user in an enterprise geodatabase, then that owner
        '     name and a '.' must be prepended to the geodatabase object name.

        Dim pTable As ITable = Nothing
        Dim pHEMObject As clsHEMObjects
        Dim pFWS As IFeatureWorkspace
        Dim pWS2 As IWorkspace2
        Dim strQualifiedName As String

        Try
            If m_HEMDict Is Nothing Then
                m_HEMDict = New clsHEMObjectsDict
            End If

            ' With blnUseCache False the entry is dropped first, so the table is opened fresh and
            ' the entry is rebuilt below.
            If blnUseCache = False Then
                If m_HEMDict.Contains(Name) Then
                    m_HEMDict.Remove(Name)
                End If
            End If

            If m_HEMDict.Contains(Name) Then
                pHEMObject = m_HEMDict.Item(Name)

                ' A cached entry counts only when it was opened from this same workspace object;
                ' "Is" compares COM references, so another connection to the same geodatabase
                ' misses the cache.
                If (pHEMObject.Workspace Is pWorkspace) And (Not pHEMObject.Table Is Nothing) Then
                    pTable = pHEMObject.Table
                End If
            End If
            
            If pTable Is Nothing Then
                pFWS = pWorkspace
                pWS2 = pWorkspace

                ' NameExists is checked before OpenTable so that a missing table returns Nothing
                ' quietly instead of raising a COM error.
                strQualifiedName = GetQualifiedName(pWorkspace, Name, strOwner)

                If pWS2.NameExists(esriDatasetType.esriDTTable, strQualifiedName) Then
                    pTable = pFWS.OpenTable(strQualifiedName)

                    pHEMObject = New clsHEMObjects
                    pHEMObject.Name = Name
                    pHEMObject.ObjectType = "TABLE"
                    pHEMObject.EventOrNHD = "?"
                    pHEMObject.QualifiedName = strQualifiedName
                    pHEMObject.Workspace = pWorkspace
                    pHEMObject.Table = pTable

                    ' The key is the unqualified Name and not the qualified name, so one entry
                    ' stands for that name whichever workspace it came from; only the Workspace
                    ' check above tells them apart.
                    m_HEMDict.Add(Name, pHEMObject)
                End If
            End If

            If pTable Is Nothing Then
                GetTableByName2 = Nothing
            Else
                GetTableByName2 = pTable
            End If

        Catch ex As COMException
            logError(ex)
            GetTableByName2 = Nothing

        Catch ex As Exception
            logError(ex)
            GetTableByName2 = Nothing

        Finally
            ' The return value already holds its own reference, so clearing the local here does
            ' not affect what the caller receives.
            pTable = Nothing
            pFWS = Nothing
            pWS2 = Nothing
        End Try
    End Function


    Function GetSATByName(ByVal pTabName As String, _
                                 ByVal pMap As IMap) As IStandaloneTable

        Try
            GetSATByName = Nothing

            Dim pStandaloneTableCol As IStandaloneTableCollection
            Dim pSAT As IStandaloneTable
            Dim I As Integer

            pStandaloneTableCol = pMap

            ' loop through all the standalone tables, look for a matching name
            For I = 0 To pStandaloneTableCol.StandaloneTableCount - 1

                pSAT = pStandaloneTableCol.StandaloneTable(I)

                ' The match is exact but ignores case, and the first match in collection order is
                ' returned. COM errors are shown to the user, while other errors are only logged.
                If UCase(pSAT.Name) = UCase(pTabName) Then
                    GetSATByName = pSAT
                    Exit For
                End If
            Next I

        Catch ex As COMException
            showErrorMessage(True, ex, "HEM Get Layer")
            GetSATByName = Nothing
        Catch ex As Exception
            logError(ex)
            GetSATByName = Nothing
        End Try

    End Function


    Public Function getLayerByName2(ByVal strLayer As String) As ILayer

        Try

            Dim pLayer As ILayer = Nothing
            Dim pLayerTemp As ILayer
            Dim pFC As IFeatureClass
            Dim pFeatLayer As IFeatureLayer
            Dim pMxDoc As IMxDocument
            Dim pMap As IMap
            Dim pEnumLayer As IEnumLayer
            Dim pDataset As IDataset

            pMxDoc = CType(GetHEMApp.Document, IMxDocument)
            pMap = pMxDoc.FocusMap

            ' A Nothing UID enumerates every layer type, and True recurses into group layers.
            pEnumLayer = pMap.Layers(Nothing, True)
            pEnumLayer.Reset()
            pLayerTemp = pEnumLayer.Next


            ' look for this layer
            Do Until (pLayerTemp Is Nothing)
                ' Invalid layers are skipped because their data source is broken, so the feature
                ' class cannot be read.
                If pLayerTemp.Valid Then
                    If TypeOf pLayerTemp Is IFeatureLayer Then
                        pFeatLayer = CType(pLayerTemp, IFeatureLayer)
                        pFC = pFeatLayer.FeatureClass
                        pDataset = CType(pFC, IDataset)

                        ' A browse name shorter than the search text is skipped. Otherwise the
                        ' match is on the end of the name, ignoring case, so both "OWNER.ROUTE"
                        ' and "ROUTE" match "route", and the first such layer in map order is
                        ' returned.
                        If pDataset.BrowseName.Length >= strLayer.Length Then
                            If UCase(Right(pDataset.BrowseName, strLayer.Length)) = UCase(strLayer) Then
                                pLayer = pLayerTemp
                                Exit Do
                            End If
                        End If
                    End If
                End If
                pLayerTemp = pEnumLayer.Next
            Loop

            If pLayer Is Nothing Then
                getLayerByName2 = Nothing
            Else
                getLayerByName2 = pLayer
            End If

        Catch ex As COMException
            showErrorMessage(True, ex, "HEM Get Layer")
            getLayerByName2 = Nothing
        Catch ex As Exception
            logError(ex)
            getLayerByName2 = Nothing
        End Try

    End Function

    ' pass in the start of a relationship class name with instance number.  In Oracle, you MUST have the fully qualified name.
    '   The pWorkspace must be connected as the table owner or as SDE in Oracle.  So, the procedure works for both personal and enterprise geodatabase.
    '   The input name CAN be fully qualified name (e.g., "SDE.tablename") or not qualified with the owner name. When searching the workspace-level datasets, the
    '   procedure compares the end of each relationship class name with the input name.
    '
    '   Returns the name of the RC in the the pWorkspace, or "nothing" if no dataset found
    Function Get_RelationshipClassName(ByVal strInputName As String, _
                            ByVal pWorkspace As IWorkspace) As String

        Try

            Dim pDSnames As IEnumDatasetName
            Dim pDSname As IDatasetName


            pDSnames = pWorkspace.DatasetNames(esriDatasetType.esriDTRelationshipClass)

            ' step through the datasets/RCs within the workspace
            pDSname = pDSnames.Next()
            Do Until pDSname Is Nothing

                ' compare the end of the relationship class name with the input name
                If UCase(Right(pDSname.Name, strInputName.Length)) = UCase(strInputName) Then
                    Get_RelationshipClassName = pDSname.Name
                    Exit Do
                End If
                pDSname = pDSnames.Next()
            Loop

        Catch ex As Exception
            logError(ex)
            ' If nothing matches, the function still returns Nothing, because a String function's
            ' default result is Nothing.
            Get_RelationshipClassName = Nothing
        End Try
    End Function


    Public Function GetHEMTrackTable(ByVal pFWS As IFeatureWorkspace, _
                                    ByVal CallingForm As frmEventTableManager, _
                                    ByVal CreateIfMissing As Boolean) As ITable


        ' This procedure searches for the HEM table in a workspace. If the table is not found, AND CreateIfMissing is true, then
        '   a new table will be created. The workspace is the first parameter, the third parameter causes the table to be created if
        '   it is missing.

        ' The owner for an Oracle database, or defined by a config keyword. If the
        '  table is imported from a featureclass in an Oracle gdb, the config keyword function doesn't execute.
        Dim strOwner As String
        ' to search for dataset in the gdb
        Dim pWS As IWorkspace
        Dim pTable As ITable

        ' get a Table object from the same gdb where the hydro layer was found
        Dim pConKywrd As String
        ' layer from the TOC
        Dim pFC As IFeatureClass
        ' dataset of the layer from the TOC
        Dim pDataset As IDataset

        Try
            If pFWS Is Nothing Then
                GetHEMTrackTable = Nothing
                Exit Function
            End If

            pWS = pFWS

            strOwner = ""

            ' Owner determined here because we're going to look for the "master" layer in the TOC, then use that to
            '   find the gdb where the user wants to place the new Table.  The Table might not be in the same gdb as the "master" layer.
            If TypeOf GetHEMApp Is IMxApplication Then

                ' Assume that no master layer will be found.
                ' if the user has a map file and the target workspace is the SAME as one of the layers, NO need to search for a Keyword
                If pWS.Type = esriWorkspaceType.esriRemoteDatabaseWorkspace Then

                    Dim pUID As UID
                    pUID = New UID
                    pUID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}"


                    ' Feature layers
                    Dim pMxDoc As IMxDocument
                    Dim pMap As IMap
                    Dim pFLayer As IFeatureLayer
                    Dim pEnumLayer As IEnumLayer

                    pMxDoc = CType(GetHEMApp.Document, IMxDocument)
                    pMap = pMxDoc.FocusMap
                    pEnumLayer = pMap.Layers(pUID, True)

                    pEnumLayer.Reset()
                    pFLayer = CType(pEnumLayer.Next, IFeatureLayer)

                    Do Until (pFLayer Is Nothing)
                        If pFLayer.Valid Then
                            pDataset = CType(pFLayer.FeatureClass, IDataset)

                            ' use the first FC found in the same GDB as the target workspace
                            If (pDataset.Workspace Is pWS) Then

                                Exit Do ' FC in the Workspace
                            End If
                        End If
                        pFLayer = CType(pEnumLayer.Next, IFeatureLayer)
                    Loop

                    If pFLayer Is Nothing Then
                        ' no layer in this workspace, so use the connected user as the owner
                        Dim pDBConInfo As IDatabaseConnectionInfo
                        pDBConInfo = pWS
                        pConKywrd = pDBConInfo.ConnectedUser
                    Else
                        Dim pSQLSyntax As ISQLSyntax
                        pSQLSyntax = pDataset.Workspace
                        Dim strTableName As String
                        Dim strDBO As String
                        Dim strTable As String

                        strTableName = pDataset.Name

                        ' parse the table name and extract the owner name
                        pSQLSyntax.ParseTableName(strTableName, strDBO, pConKywrd, strTable)
                    End If

                Else
                    ' for a file GDB, we won't be asking for the keyword
                    pConKywrd = ""
                End If

            ElseIf TypeOf GetHEMApp Is IGxApplication Then

                ' If it's a Oracle GBD, then get the username
                If TypeOf pWS Is IRemoteDatabaseWorkspace Then

                    Dim pConInfo As IDatabaseConnectionInfo
                    pConInfo = pWS

                    ' In the catalog the connected user stands in as the owner for building the
                    ' qualified name, so the table is looked for under the current login.
                    pConKywrd = pConInfo.ConnectedUser

                Else ' Not a enterprise database

                    pConKywrd = ""

                End If

            End If

            ' this call will set the global STRINGS so subsequent calls are faster.
            pTable = GetTableByName2("HEM_EVENT_TABLES", pWS, pConKywrd, False)

            'Create the Table if not found and should create it.
            If (pTable Is Nothing And CreateIfMissing) Then
                'create the fields needed for the Table.
                ConfigKeyword = GetConfigKeyword(pFWS)
                ConfigKeySet = True

                Dim newFields As IFields
                Dim newFieldsEdit As IFieldsEdit
                newFields = New Fields
                newFieldsEdit = CType(newFields, IFieldsEdit)

                Dim newFieldEdit As IFieldEdit
                Dim newField As IField
                newFields = New Fields
                newFieldsEdit = CType(newFields, IFieldsEdit)

                ' 1. ObjectID field -- required for ArcObjects
                newField = New Field
                newFieldEdit = CType(newField, IFieldEdit)
                newFieldEdit.Name = "ObjectID"
                newFieldEdit.Type = esriFieldType.esriFieldTypeOID
                newFieldsEdit.AddField(newField)

                'Create the fields using the required template.
                ' 2.
                newField = New Field
                newFieldEdit = CType(newField, IFieldEdit)
                newFieldEdit.Name = "EVENT_NAME"
                newFieldEdit.Type = esriFieldType.esriFieldTypeString
                newFieldEdit.Length = 50
                newFieldsEdit.AddField(newField)

                ' 3.
                newField = New Field
                newFieldEdit = CType(newField, IFieldEdit)
                newFieldEdit.Name = "EVENT_TYPE"
                newFieldEdit.Type = esriFieldType.esriFieldTypeString
                newFieldEdit.Length = 15
                newFieldsEdit.AddField(newField)

                ' 4. multi-route - max of 1 character in the field.
                newField = New Field
                newFieldEdit = CType(newField, IFieldEdit)
                newFieldEdit.Name = "MULTIROUTE_YN"
                newFieldEdit.Type = esriFieldType.esriFieldTypeString
                newFieldEdit.Length = 1
                newFieldsEdit.AddField(newField)

                ' 5. continuous - max of 1 character in the field
                newField = New Field
                newFieldEdit = CType(newField, IFieldEdit)
                newFieldEdit.Name = "CONTINUOUS_YN"
                newFieldEdit.Type = esriFieldType.esriFieldTypeString
                newFieldEdit.Length = 1
                newFieldsEdit.AddField(newField)


                ' 6.
                newField = New Field
                newFieldEdit = CType(newField, IFieldEdit)
                newFieldEdit.Name = "LAST_SYNC_DATE"
                newFieldEdit.Type = esriFieldType.esriFieldTypeDate
                newFieldsEdit.AddField(newField)

                ' 7.  Last time the user manually synchronized Event table to HEM Table data.
                newField = New Field
                newFieldEdit = CType(newField, IFieldEdit)
                newFieldEdit.Name = "HEMTONHDDATE"
                newFieldEdit.Type = esriFieldType.esriFieldTypeDate
                newFieldsEdit.AddField(newField)

                ' 8.
                newField = New Field
                newFieldEdit = CType(newField, IFieldEdit)
                newFieldEdit.Name = "COMMENTS"
                newFieldEdit.Type = esriFieldType.esriFieldTypeString
                newFieldEdit.Length = 200
                newFieldsEdit.AddField(newField)

                'Define a UID for the table's class extension if you have one.
                Dim classExtensionUID As UID
                classExtensionUID = New UID
                ' A ProgID string is accepted here in place of the CLSID; it gives the new table
                ' the plain object class behavior.
                classExtensionUID.Value = "esriGeoDatabase.Object"

                'Create the Table and save a local reference.
                ' The field lengths are fixed at creation time: EVENT_NAME 50, EVENT_TYPE 15, the
                ' two Y/N flags 1, and COMMENTS 200. Values longer than these are rejected on
                ' insert.
                pTable = pFWS.CreateTable("HEM_EVENT_TABLES", newFields, classExtensionUID, Nothing, ConfigKeyword)
            End If

            If Not pTable Is Nothing Then
                ' This runs for a table that was found as well as for one just created. A failure
                ' only shows a message, and the tracking table is still returned.
                If Not CreateMetadataTableSet(pFWS, pTable) Then
                    MsgBox("Could NOT create Metadata table set for this workspace.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "HEM: Create Metadata Tables")
                End If
            End If

            GetHEMTrackTable = pTable

        Catch ex As COMException
            logError(ex)
            GetHEMTrackTable = Nothing
        Catch ex As Exception
            logError(ex)
            GetHEMTrackTable = Nothing
        End Try
    End Function

#End Region


    Public Function GetConfigKeyword(ByVal pWS As IWorkspace) As String

        Try
            Dim strKeyword As String

            strKeyword = ""

            If pWS.Type = esriWorkspaceType.esriRemoteDatabaseWorkspace Then
                Dim pConfigKySet As IEnumConfigurationKeyword
                Dim pKeyword As IConfigurationKeyword
                Dim pWS1 As IWorkspaceProperties
                Dim pWSProp As IWorkspaceProperty

                Dim pForm As frmGetConfigKeyword

                Dim pWorkspaceConfiguration As IWorkspaceConfiguration

                pForm = New frmGetConfigKeyword
                pForm.cboKeyword.Items.Clear()
                pWS1 = pWS

                ' property 6: support for configuration keywords
                pWSProp = pWS1.Property(esriWorkspacePropertyGroupType.esriWorkspacePropertyGroup, 6)
                ' When keywords are unsupported the list stays empty, so no dialog is shown and ""
                ' is returned.
                If pWSProp.IsSupported Then
                    pWorkspaceConfiguration = pWS
                    pConfigKySet = pWorkspaceConfiguration.ConfigurationKeywords
                    pKeyword = pConfigKySet.Next()

                    Do Until pKeyword Is Nothing
                        pForm.cboKeyword.Items.Add(pKeyword.Name)
                        pKeyword = pConfigKySet.Next()
                    Loop
                    ' Set up the form and query for the keyword
                    pForm.cboKeyword.Sorted = True
                End If

                ' An empty string is returned for non-enterprise workspaces, for an empty keyword
                ' list, and when the dialog is cancelled.
                If Not pForm.cboKeyword.Items.Count <= 0 Then
                    pForm.ShowDialog()

                    If pForm.OK Then
                        ' Surrounding spaces typed or selected in the dialog are removed before
                        ' the keyword is used.
                        strKeyword = Trim(pForm.Keyword)
                        pForm.Dispose()
                        GetConfigKeyword = strKeyword
                        Exit Function
                    End If
                End If
                pForm.Dispose()
                pForm = Nothing
            End If

            GetConfigKeyword = ""

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
            GetConfigKeyword = ""
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            GetConfigKeyword = ""
        End Try

    End Function


End Module
