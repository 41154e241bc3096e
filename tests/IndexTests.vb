''' <summary>
''' Indexes, index fields and relationships.
''' </summary>
Public Class IndexTests

    ''' <summary>
    ''' Creates and saves a table index with the given name and clustered flag. The type is left at
    ''' its new-row default, which the first test shows is 2, so callers get a non-primary index
    ''' unless they set idx_type themselves.
    ''' </summary>
    Private Shared Function NewIndex(ByVal TablePK As Integer, ByVal Name As String, Optional ByVal Clustered As Boolean = False) As DBEIndexesBO
        Dim index As New DBEIndexesBO
        index.NewRow()
        index.idx_tbl_pk = TablePK
        index.idx_name = Name
        index.idx_clustered = Clustered
        SaveOrFail(index)
        Return index
    End Function

    <Fact>
    Public Sub IndexesAndTheirFieldsAreListedCountedAndDeleted()
        Dim profile As DBEProfileBO = NewProfile()
        Dim orders As DBETablesBO = NewTable(NewDatabase(profile.dbe_pk).db_pk, "Orders")
        Dim id As DBEFieldsBO = NewField(orders.tbl_pk, "Id")
        Dim primary As New DBEIndexesBO
        primary.NewRow()
        ' A new index row starts with idx_type 2. The primary key index below switches it to 0
        ' before saving.
        Assert.Equal(2, primary.idx_type)
        primary.idx_tbl_pk = orders.tbl_pk
        primary.idx_name = "PK_Orders"
        primary.idx_type = 0
        primary.idx_clustered = True
        SaveOrFail(primary)
        NewIndex(orders.tbl_pk, "IX_B")
        NewIndex(orders.tbl_pk, "IX_A")

        Dim indexFields As New DBEIndexFieldsBO
        indexFields.NewRow()
        indexFields.idf_idx_pk = primary.idx_pk
        indexFields.idf_fieldpk = id.fld_pk
        SaveOrFail(indexFields)
        ' GetAll filters index fields by the owning index key, and GetAllByProfilePK filters them
        ' by profile. Both see exactly one row because each test creates its own profile.
        indexFields.GetAll(primary.idx_pk)
        Assert.Equal(1, indexFields.Count)
        indexFields.GetAllByProfilePK(profile.dbe_pk)
        Assert.Equal(1, indexFields.Count)
        Assert.Equal(1, indexFields.GetCountByFieldPK(id.fld_pk))
        ' For the same field key the two counts differ: GetCountByFieldPK gives 1 and
        ' GetIndexFieldCount gives 0, while the saved index field row is still current.
        Assert.Equal(0, indexFields.GetIndexFieldCount(id.fld_pk))

        Dim indexes As New DBEIndexesBO
        indexes.GetAll(orders.tbl_pk)
        ' The primary key index, with type 0, comes first. The two default-type indexes follow in
        ' name order, IX_A before IX_B, even though IX_B was saved first.
        Assert.Equal({"PK_Orders", "IX_A", "IX_B"}, indexes.GetEnumerable().Select(Function(i) CType(i, DBEIndexesBO).idx_name).ToArray())
        ' The first argument is an index key left out of the count. With -1 no index is skipped,
        ' so the single clustered index counts as 1; passing the primary's own key gives 0.
        Assert.Equal(1, indexes.GetClusteredCount(-1, orders.tbl_pk))
        Assert.Equal(0, indexes.GetClusteredCount(primary.idx_pk, orders.tbl_pk))
        ' Moves away from the first row, PK_Orders, before counting. With PK_Orders no longer
        ' current, its name counts once.
        indexes.MoveAbsolute(1)
        Assert.Equal(1, indexes.GetIndexNameCount("PK_Orders", orders.tbl_pk))

        ' The index field is deleted before the primary key index that owns it. Afterwards only
        ' IX_A and IX_B remain for the profile.
        Assert.True(indexFields.DeleteAllFields(primary.idx_pk))
        Assert.True(indexes.DeletePrimaryKeyIndex(orders.tbl_pk))
        indexes.GetAllByProfilePK(profile.dbe_pk)
        Assert.Equal(2, indexes.Count)
    End Sub

    <Fact>
    Public Sub IndexRulesRefuseDuplicateSecondClusteredAndBadNamesUnlessSkipped()
        Dim orders As DBETablesBO = NewTable(NewDatabase(NewProfile().dbe_pk).db_pk, "Orders")
        ' This index is clustered from the start, so the unsaved row below breaks both the
        ' duplicate-name rule and the one-clustered-index rule.
        NewIndex(orders.tbl_pk, "IX_A", Clustered:=True)
        Dim index As New DBEIndexesBO
        index.NewRow()
        index.idx_tbl_pk = orders.tbl_pk
        index.idx_name = "IX_A"
        index.idx_clustered = True
        Assert.False(index.Save())
        ' Both rules fire on one save, and the name message comes first.
        Assert.Equal({"An index with this name already exists.", "There can only be one clustered index per table."}, Messages(index))
        ' A fresh name and a non-clustered setting clear both earlier messages, which leaves only
        ' the name format rule.
        index.idx_name = "IX A"
        index.idx_clustered = False
        Assert.False(index.Save())
        Assert.Equal({"The index name cannot contain spaces or begin with a numeric value."}, Messages(index))
        index.idx_name = ""
        Assert.False(index.Save())
        ' An empty name gives a broken rule on idx_name; its message text is not pinned here.
        Assert.Contains("idx_name", index.BrokenRules.Select(Function(r) r.FieldName))
        ' With rules skipped, the row saves even with an empty name.
        index.SkipRulesCheck = True
        SaveOrFail(index)

        Dim indexFields As New DBEIndexFieldsBO
        indexFields.NewRow()
        indexFields.idf_idx_pk = index.idx_pk
        ' No field key is set, so the index field row names no field and is refused.
        Assert.False(indexFields.Save())
        Assert.Equal({"At least one field must exist for each index."}, Messages(indexFields))
        indexFields.SkipRulesCheck = True
        SaveOrFail(indexFields)
    End Sub

    <Fact>
    Public Sub RelationshipsAreListedByTableAndCounted()
        Dim profile As DBEProfileBO = NewProfile()
        Dim database As DBEDatabasesBO = NewDatabase(profile.dbe_pk)
        Dim orders As DBETablesBO = NewTable(database.db_pk, "Orders")
        Dim lines As DBETablesBO = NewTable(database.db_pk, "OrderLines")
        Dim orderId As DBEFieldsBO = NewField(orders.tbl_pk, "OrderId")
        Dim lineOrderId As DBEFieldsBO = NewField(lines.tbl_pk, "OrderId")
        Dim relationship As New DBERelationshipsBO
        ' AddRelationship fills in the row, and the two values checked next are defaults the new
        ' relationship carries.
        AddRelationship(relationship, "FK_Lines_Orders", orderId, lineOrderId)
        Assert.True(relationship.rl_EnforceInsertsUpdates)
        Assert.Equal(1, relationship.rl_CascadeDeletes)
        SaveOrFail(relationship)

        Dim relationships As New DBERelationshipsBO
        ' GetAll is given the foreign-key side's table (OrderLines), while GetAllByTableReference
        ' is given the primary-key side's table (Orders). Each finds the one relationship.
        relationships.GetAll(lines.tbl_pk)
        Assert.Equal("FK_Lines_Orders", relationships.rl_name)
        relationships.GetAllByTableReference(orders.tbl_pk)
        Assert.Equal(1, relationships.Count)
        relationships.GetAllByProfilePK(profile.dbe_pk)
        Assert.Equal(1, relationships.Count)
        Assert.Equal({"Orders"}, relationships.GetAllPrimaryTableNames(lines.tbl_pk))
        Assert.Equal({"OrderLines"}, relationships.GetAllForeignTableNames(orders.tbl_pk))
        Assert.Equal(database.db_pk, relationships.GetDatabasePrimaryKey(lines.tbl_pk))
        ' The saved name counts 0 while its own row is current, yet GetCountByForeignKeyTablePK
        ' and GetCountByFieldPK below still count it.
        Assert.Equal(0, relationships.GetRelationshipNameCount("FK_Lines_Orders"))
        Assert.Equal(1, relationships.GetCountByForeignKeyTablePK(lines.tbl_pk))
        Assert.Equal(1, relationships.GetCountByFieldPK(orderId.fld_pk))
    End Sub

    <Fact>
    Public Sub RelationshipRulesRefuseDuplicatesReversedPairsAndMissingSelections()
        Dim database As DBEDatabasesBO = NewDatabase(NewProfile().dbe_pk)
        Dim orders As DBETablesBO = NewTable(database.db_pk, "Orders")
        Dim lines As DBETablesBO = NewTable(database.db_pk, "OrderLines")
        Dim orderId As DBEFieldsBO = NewField(orders.tbl_pk, "OrderId")
        Dim lineOrderId As DBEFieldsBO = NewField(lines.tbl_pk, "OrderId")
        Dim relationship As New DBERelationshipsBO
        AddRelationship(relationship, "FK_Lines", orderId, lineOrderId)
        SaveOrFail(relationship)

        ' The same name is reused with the field pair reversed. The name rule fires once and the
        ' pair rule fires twice, so a reversed pair counts as already existing.
        AddRelationship(relationship, "FK_Lines", lineOrderId, orderId)
        Assert.False(relationship.Save())
        Assert.Equal({"Relationship with this name already exists in the database.", "Relationship between primary and foreign fields already exists.", "Relationship between primary and foreign fields already exists."}, Messages(relationship))

        relationship.rl_name = "FK Orders"
        relationship.rl_ForeignKeyTable = 0
        relationship.rl_PrimaryKeyField = 0
        relationship.rl_ForeignKeyField = 0
        Assert.False(relationship.Save())
        ' The first three broken rules are left unpinned. The last four come in this order:
        ' foreign table, primary field, foreign field, then name.
        Assert.Equal({"rl_ForeignKeyTable", "rl_PrimaryKeyField", "rl_ForeignKeyField", "rl_name"}, relationship.BrokenRules.Skip(3).Select(Function(r) r.FieldName).ToArray())
        Assert.Equal({"Foreign key table name must be selected.", "Primary key field name must be selected.", "Foreign key field name must be selected.", "The relationship name cannot contain spaces or begin with a numeric value."}, Messages(relationship).Skip(3).ToArray())
    End Sub

End Class
