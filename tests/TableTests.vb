''' <summary>
''' Tables and fields.
''' </summary>
Public Class TableTests

    <Fact>
    Public Sub TablesAreListedLookedUpAndFound()
        Dim profile As DBEProfileBO = NewProfile()
        Dim database As DBEDatabasesBO = NewDatabase(profile.dbe_pk)
        Dim orders As DBETablesBO = NewTable(database.db_pk, "Orders")
        ' A new table defaults to schema dbo, with automatic primary key index generation switched
        ' on.
        Assert.Equal("dbo", orders.tbl_schema)
        Assert.True(orders.tbl_AutoPkIndexGeneration)
        NewTable(database.db_pk, "Customers")
        ' The fields are created out of rank order (Status with rank 2 first), so
        ' GetColumnsInRankOrder below has to sort by rank to return OrderId before Status.
        NewField(orders.tbl_pk, "Status", 2)
        NewField(orders.tbl_pk, "OrderId", 1)

        Dim tables As New DBETablesBO
        tables.GetAll(database.db_pk)
        ' Tables are listed by name, so Customers comes before Orders although it was created
        ' later.
        Assert.Equal({"Customers", "Orders"}, tables.GetEnumerable().Select(Function(t) CType(t, DBETablesBO).tbl_name).ToArray())
        ' Name matching ignores case, so "orders" finds Orders, and the found row becomes current.
        Assert.True(tables.MoveByTableName(database.db_pk, "orders"))
        Assert.Equal(orders.tbl_pk, tables.tbl_pk)
        ' A failed lookup returns False and leaves the current row where it was, still Orders.
        ' Schema matching also ignores case, as the later "DBO" lookup shows.
        Assert.False(tables.MoveByTableNameAndSchema(database.db_pk, "Customers", "sales"))
        Assert.Equal(orders.tbl_pk, tables.tbl_pk)
        Assert.True(tables.MoveByTableNameAndSchema(database.db_pk, "Customers", "DBO"))

        Assert.Equal({"OrderId", "Status"}, tables.GetColumnsInRankOrder(orders.tbl_pk).Cast(Of String)().ToArray())
        Assert.Equal("Orders", tables.GetTableName(orders.tbl_pk))
        Assert.Equal("dbo.Orders", tables.GetTableNameAndSchema(orders.tbl_pk))
        Assert.Equal(database.db_pk, tables.GetTableParentPK(orders.tbl_pk))
        Assert.Equal(orders.tbl_pk, tables.GetTablePK(database.db_pk, "Orders"))
        ' HasTable takes a schema.name string, so the same table name under another schema is not
        ' found.
        Assert.True(tables.HasTable(database.db_pk, "dbo.Orders"))
        Assert.False(tables.HasTable(database.db_pk, "sales.Orders"))
        tables.GetAllByProfilePK(profile.dbe_pk)
        Assert.Equal(2, tables.Count)
    End Sub

    <Fact>
    Public Sub TableRulesRefuseBadInputUnlessSkipped()
        Dim database As DBEDatabasesBO = NewDatabase(NewProfile().dbe_pk)
        NewTable(database.db_pk, "Orders")
        Dim table As New DBETablesBO
        table.NewRow()
        table.tbl_db_pk = database.db_pk
        table.tbl_name = "Orders"
        Assert.False(table.Save())
        ' The schema is left at dbo, so dbo.Orders collides and the duplicate message is reported
        ' twice. A file group is also required.
        Assert.Equal({"A table with this schema.name combination already exists within the database.", "A table with this schema.name combination already exists within the database.", "Table must be associated with a file group."}, Messages(table))
        ' The count is 1, meaning only the stored Orders table is counted and not the unsaved row
        ' holding the same name.
        Assert.Equal(1, table.GetTableNameCount(database.db_pk, "Orders", "dbo"))

        ' Schema sales removes the clash with dbo.Orders, and the default file group satisfies
        ' that rule. Each value set after this breaks a rule of its own.
        table.tbl_schema = "sales"
        table.tbl_filegroup = New DBEFileGroupsBO().GetDefaultFileGroup(database.db_pk)
        table.tbl_name = "Order Items"
        table.tbl_insertsproc = True
        table.tbl_updatesproc = True
        table.tbl_updatesprocname = "2Update"
        table.tbl_updateconcurrency = ConcurrencyTypeOptions.VersioningInteger
        Assert.False(table.Save())
        ' The four messages are, in order: name format, a required entry, invalid characters, and
        ' the version column needed by row versioning. Setting the name, both procedure names and
        ' the version column below clears all of them.
        Assert.Equal({"The table name cannot contain spaces or begin with a numeric value.", "This field requires entry.", "This field contains invalid characters.", "This field requires entry if using row versioning on either UPDATE or DELETE stored procedures."}, Messages(table))

        ' Skipping rules saves the row with all four bad values. Rules are switched back on before
        ' the corrected save.
        table.SkipRulesCheck = True
        SaveOrFail(table)
        table.SkipRulesCheck = False
        ' Orders is accepted again because the row now sits in schema sales, and sales.Orders does
        ' not clash with dbo.Orders.
        table.tbl_name = "Orders"
        table.tbl_insertsprocname = "Orders_Insert"
        table.tbl_updatesprocname = "Orders_Update"
        table.tbl_versioncolumn = "Version"
        SaveOrFail(table)
    End Sub

    <Fact>
    Public Sub FieldsAreListedLookedUpAndTakeTheProfileDefault()
        Dim profile As DBEProfileBO = NewProfile()
        ' This change is made in memory only. The field reads it through ParentProfile, which is
        ' set before NewRow, so the new row starts with fld_allownull False.
        profile.dbe_allownulldefault = False
        Dim database As DBEDatabasesBO = NewDatabase(profile.dbe_pk)
        Dim orders As DBETablesBO = NewTable(database.db_pk, "Orders")
        Dim field As New DBEFieldsBO
        field.ParentProfile = profile
        field.NewRow()
        Assert.False(field.fld_allownull)
        field.fld_tbl_pk = orders.tbl_pk
        field.fld_name = "OrderId"
        field.fld_type = SqlDbType.Int
        field.fld_primarykey = True
        field.fld_rank = 1
        field.fld_defaultvalue = "(0)"
        field.fld_identity = True
        ' Turning identity on cleared the default value that was set just before it.
        Assert.Equal("", field.fld_defaultvalue)
        SaveOrFail(field)
        NewField(orders.tbl_pk, "Status", 2)

        Dim fields As New DBEFieldsBO
        fields.GetAll(orders.tbl_pk)
        Assert.Equal({"OrderId", "Status"}, fields.GetEnumerable().Select(Function(f) CType(f, DBEFieldsBO).fld_name).ToArray())
        ' The name lookup ignores case. A miss on another table key returns False and leaves
        ' Status as the current row.
        Assert.True(fields.MoveByFieldName(orders.tbl_pk, "status"))
        Assert.False(fields.MoveByFieldName(orders.tbl_pk + 1, "OrderId"))
        Assert.Equal("Status", fields.fld_name)
        fields.FillPrimaryKeyField(orders.tbl_pk)
        Assert.Equal("OrderId", fields.fld_name)
        Assert.Equal(1, fields.GetPrimaryKeyFields(orders.tbl_pk).Rows.Count)
        Assert.Equal("OrderId", fields.GetFieldName(field.fld_pk))
        Assert.Equal("Orders", fields.GetTableNameByField(database.db_pk, "Status"))
        ' A name found in no table of the database returns the text Unknown.
        Assert.Equal("Unknown", fields.GetTableNameByField(database.db_pk, "Missing"))
        ' OrderId is current after FillPrimaryKeyField. The count for its name is 0, while
        ' IsFieldNameInUse still reports the name as used.
        Assert.Equal(0, fields.GetFieldNameCount(orders.tbl_pk, "OrderId"))
        Assert.True(fields.IsFieldNameInUse(orders.tbl_pk, "OrderId"))
        fields.GetAllByProfilePK(profile.dbe_pk)
        Assert.Equal(2, fields.Count)
    End Sub

    <Fact>
    Public Sub FieldRulesRefuseBadSizesIdentitiesDefaultsAndKeys()
        Dim database As DBEDatabasesBO = NewDatabase(NewProfile().dbe_pk)
        Dim orders As DBETablesBO = NewTable(database.db_pk, "Orders")
        NewField(orders.tbl_pk, "Id")
        Dim field As New DBEFieldsBO
        field.NewRow()
        field.fld_tbl_pk = orders.tbl_pk
        field.fld_name = "Id"
        ' The size is one above the 1-8000 range, and the name also repeats the saved Id field.
        field.fld_size = 8001
        Assert.False(field.Save())
        Assert.Equal({"Field with this name already exists in the database.", "Invalid Field Size (Range: 1-8000)"}, Messages(field))

        field.fld_name = "Total"
        field.fld_type = SqlDbType.NVarChar
        ' Size -1 on NVarChar marks a MAX type, which the last of the four messages refuses as a
        ' primary key.
        field.fld_size = -1
        field.fld_primarykey = True
        field.fld_identity = True
        field.fld_defaultvalue = "abc"
        ' The seed of -1 is below zero and the increment of 0 is not above zero; each breaks its
        ' own identity rule.
        field.fld_identityseed = -1
        field.fld_identityincrement = 0
        Assert.False(field.Save())
        Assert.Equal({"You cannot have a default value on an Identity column.", "Identity seed must be greater than or equal to zero.", "Identity increment must be greater than zero.", "A field defined as a MAX data type cannot be defined as a primary key field."}, Messages(field))

        field.fld_identity = False
        ' Text cannot be a primary key, and the space breaks the name format rule. With identity
        ' off, the default value no longer conflicts.
        field.fld_type = SqlDbType.Text
        field.fld_name = "Total Amount"
        Assert.False(field.Save())
        Assert.Equal({"A field with data type IMAGE, NTEXT, or TEXT cannot be defined as a primary key field.", "The field name cannot contain spaces or begin with a numeric value."}, Messages(field))

        field.fld_name = "Total"
        field.fld_primarykey = False
        field.fld_type = SqlDbType.Int
        Assert.False(field.Save())
        ' Int cannot take the default abc, while 42 converts and the row saves.
        Assert.Equal({"The specified default value failed during the data type conversion.  Verify the value is legal for the data type."}, Messages(field))
        field.fld_defaultvalue = "42"
        SaveOrFail(field)

        field.NewRow()
        field.fld_tbl_pk = orders.tbl_pk
        ' A name that begins with a digit saves only because rules are skipped.
        field.fld_name = "2nd"
        field.SkipRulesCheck = True
        SaveOrFail(field)
    End Sub

    <Fact>
    Public Sub FieldNameMayRepeatInAnotherTableLoadedBeside()
        Dim profile As DBEProfileBO = NewProfile()
        Dim database As DBEDatabasesBO = NewDatabase(profile.dbe_pk)
        Dim orders As DBETablesBO = NewTable(database.db_pk, "Orders")
        Dim customers As DBETablesBO = NewTable(database.db_pk, "Customers")
        NewField(orders.tbl_pk, "Id")
        Dim fields As New DBEFieldsBO
        ' Loading the profile's fields puts the Orders Id row beside the new rows, so the
        ' duplicate check sees it.
        fields.GetAllByProfilePK(profile.dbe_pk)
        fields.NewRow()
        fields.fld_tbl_pk = customers.tbl_pk
        fields.fld_name = "Id"
        ' Id repeats a name from Orders but still saves, because field names only clash within one
        ' table.
        SaveOrFail(fields)
        fields.NewRow()
        fields.fld_tbl_pk = customers.tbl_pk
        fields.fld_name = "Name"
        ' There are now two unsaved Name rows in the same table, and the message appears twice,
        ' once for each row.
        fields.NewRow()
        fields.fld_tbl_pk = customers.tbl_pk
        fields.fld_name = "Name"
        Assert.False(fields.Save())
        Assert.Equal({"Field with this name already exists in the database.", "Field with this name already exists in the database."}, Messages(fields))
    End Sub

End Class
