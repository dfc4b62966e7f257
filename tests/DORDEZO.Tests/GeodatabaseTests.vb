Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' The add-in's table routines (tracking and metadata tables, the ID counter, table lookup) on a
''' workspace made through the host stand-in's factory, and what survives saving it.
''' </summary>
Public Class GeodatabaseTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this constructor runs before every test and
    ''' resets the add-in's shared state to the same starting values each time.
    ''' </summary>
    Public Sub New()
        GetHEMApp = Nothing
        MetaIDTab = Nothing
        SyncQCIsOn = False
        ImportQCIsOn = False
        MetadataSessionON = False
    End Sub

    ''' <summary>A table with an ObjectID field and the given fields (name, type) made by the add-in's MakeField.</summary>
    Private Shared Function NewTable(ByVal ws As IWorkspace, ByVal sName As String, ByVal ParamArray pairs() As Object) As ITable
        ' ObjectID is added first, so each given field lands at index 1, 2 and so on, which is the
        ' order the tests use for pRow.Value. The pairs alternate name then type and must come in
        ' even numbers.
        Dim pFields As IFieldsEdit = New Fields
        pFields.AddField(MakeField("ObjectID", esriFieldType.esriFieldTypeOID, False))
        For i As Integer = 0 To pairs.Length - 1 Step 2
            pFields.AddField(MakeField(CStr(pairs(i)), CType(pairs(i + 1), esriFieldType), True, 50))
        Next
        Return CType(ws, IFeatureWorkspace).CreateTable(sName, CType(pFields, IFields), Nothing, Nothing, "")
    End Function

    ''' <summary>
    ''' Every row's requested fields are joined, each followed by ";", in cursor order. The
    ''' invariant culture keeps number text the same in any locale. For example, one row with ComID
    ''' -200 and DuuID -200 gives "-200;-200;".
    ''' </summary>
    Private Shared Function Values(ByVal pTable As ITable, ByVal ParamArray sFields() As String) As String
        Dim sb As New Text.StringBuilder
        Dim pCursor As ICursor = pTable.Search(Nothing, False)
        Dim pRow As IRow = pCursor.NextRow()
        Do Until pRow Is Nothing
            For Each s As String In sFields
                sb.Append(Convert.ToString(pRow.Value(pRow.Fields.FindField(s)), Globalization.CultureInfo.InvariantCulture)).Append(";")
            Next
            pRow = pCursor.NextRow()
        Loop
        Return sb.ToString()
    End Function

    <Fact>
    Public Sub GetHEMTrackTable_CreatesTrackingAndMetadataTablesThenFindsTheSameTable()
        Dim ws As IWorkspace = NewWorkspace()
        ' Passing True lets the call create the tracking table and the metadata table set. The
        ' second call, with False, must return this same object.
        Dim pTrack As ITable = GetHEMTrackTable(CType(ws, IFeatureWorkspace), Nothing, True)

        Assert.Equal("HEM_EVENT_TABLES", CType(pTrack, IDataset).Name)
        Assert.Equal(8, pTrack.Fields.FieldCount)
        Assert.Equal(esriFieldType.esriFieldTypeDate, pTrack.Fields.Field(pTrack.FindField("hemtonhddate")).Type)
        For Each s As String In {"HEMMetadata", "HEMFeatureToMetadata", "HEMSourceCitation", "HEMMetadataIDs"}
            Assert.True(CType(ws, IWorkspace2).NameExists(esriDatasetType.esriDTTable, s), s)
        Next
        ' No SEQUENCE table: the counter starts at -200 for both IDs.
        Assert.Equal("-200;-200;", Values(CType(ws, IFeatureWorkspace).OpenTable("HEMMetadataIDs"), "ComID", "DuuID"))
        Assert.Same(pTrack, GetHEMTrackTable(CType(ws, IFeatureWorkspace), Nothing, False))
    End Sub

    <Fact>
    Public Sub CreateMetadataTableSet_SeedsTheCounterFromTheSequenceRowOnly()
        Dim ws As IWorkspace = NewWorkspace()
        ' NAME is at index 1 and NEXTVALUE at index 2, after ObjectID. The OTHER_SEQ row with 7 is
        ' there to show that only the NRW_NHD_SEQ row seeds the counter.
        Dim pSeq As ITable = NewTable(ws, "SEQUENCE", "NAME", esriFieldType.esriFieldTypeString, "NEXTVALUE", esriFieldType.esriFieldTypeInteger)
        For Each pair As Object() In {New Object() {"OTHER_SEQ", 7}, New Object() {"NRW_NHD_SEQ", 5000}}
            Dim pRow As IRow = pSeq.CreateRow()
            pRow.Value(1) = pair(0)
            pRow.Value(2) = pair(1)
            pRow.Store()
        Next

        Assert.True(CreateMetadataTableSet(CType(ws, IFeatureWorkspace), pSeq))

        ' The counter starts at the negated NRW_NHD_SEQ value, so 5000 becomes -5000 for both IDs.
        ' The 7 of OTHER_SEQ is ignored.
        Assert.Equal("-5000;-5000;", Values(CType(ws, IFeatureWorkspace).OpenTable("HEMMetadataIDs"), "ComID", "DuuID"))
        Dim pMeta As ITable = CType(ws, IFeatureWorkspace).OpenTable("HEMMetadata")
        Assert.Equal(23, pMeta.Fields.FieldCount)
        Assert.Equal(4000, pMeta.Fields.Field(pMeta.FindField("processdescription")).Length)
    End Sub

    <Fact>
    Public Sub GetTableByName_FindsATableWhateverTheCaseOfItsName()
        Dim ws As IWorkspace = NewWorkspace()
        ' The table is created in mixed case. The lookups below match it lowercased and with an
        ' owner prefix, and a name with no table gives Nothing.
        Dim pTable As ITable = NewTable(ws, "HEM_Event_Tables")

        Assert.Same(pTable, GetTableByName("hem_EVENT_tables", ws, ""))
        Assert.Same(pTable, GetTableByName("owner.HEM_EVENT_TABLES", ws, ""))
        Assert.Null(GetTableByName("HEMMetadata", ws, ""))
    End Sub

    <Fact>
    Public Sub CalcIDValues_TakesTheNextComIDAndMovesTheCounter()
        Dim ws As IWorkspace = NewWorkspace()
        Dim pEvents As ITable = NewTable(ws, "Events", "COMID", esriFieldType.esriFieldTypeInteger)
        ' The Events table has no SEQUENCE row, so the counter starts at -200. MetaIDTab is set
        ' before CalcIDValues.
        Assert.True(CreateMetadataTableSet(CType(ws, IFeatureWorkspace), pEvents))
        MetaIDTab = GetTableByName("HEMMetadataIDs", ws, "")
        Dim pRow As IRow = pEvents.CreateRow()
        ' A COMID of 0 marks the row as having no ID yet. The trace is: the row takes -200, the
        ' counter moves to -201, and the second call sees -200 and leaves the counter alone.
        pRow.Value(1) = 0

        Assert.Equal(-200L, CalcIDValues(pRow, "{P1}"))

        ' The row holds the ID but is not stored; the counter (negative) counts down.
        Assert.Equal(-200, pRow.Value(1))
        ' GetRow reads what is stored, and that is still null because pRow was never stored.
        Assert.IsType(Of DBNull)(pEvents.GetRow(pRow.OID).Value(1))
        Assert.Equal("-201;-201;", Values(MetaIDTab, "ComID", "DuuID"))
        ' A row that has an ID keeps it and the counter stays.
        Assert.Equal(-200L, CalcIDValues(pRow, "{P1}"))
        Assert.Equal("-201;-201;", Values(MetaIDTab, "ComID", "DuuID"))
    End Sub

End Class
