''' <summary>
''' Saved rows that the tests build on, each with a name of its own.
''' </summary>
Friend Module Fixtures

    Function Unique(ByVal Prefix As String) As String
        ' The "N" format gives a GUID as 32 hex digits without hyphens. Eight of them are enough
        ' to keep names apart between tests sharing one store.
        Return Prefix & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    Function Messages(ByVal BO As BusinessLayer) As String()
        ' The messages keep broken-rule order, so tests can compare them with an exact array.
        Return BO.BrokenRules.Select(Function(r) r.Message).ToArray()
    End Function

    Sub SaveOrFail(ByVal BO As BusinessLayer)
        ' When Save returns False the test fails, and its message carries the joined rule messages
        ' to show why.
        Assert.True(BO.Save(), String.Join("; ", Messages(BO)))
    End Sub

    Function NewProfile(Optional ByVal Category As String = "") As DBEProfileBO
        Dim profile As New DBEProfileBO
        profile.NewRow()
        profile.dbe_title = Unique("Profile")
        profile.dbe_Category = Category
        profile.dbe_desc = "Description"
        ' The profile stores the temp folder as its package location.
        profile.dbe_packagelocation = IO.Path.GetTempPath()
        profile.dbe_packagename = "package"
        SaveOrFail(profile)
        Return profile
    End Function

    Function NewDatabase(ByVal ProfilePK As Integer, Optional ByVal Name As String = Nothing) As DBEDatabasesBO
        Dim database As New DBEDatabasesBO
        database.NewRow()
        database.db_dbe_pk = ProfilePK
        ' A unique name is used only when Name is Nothing; an empty string would be kept as the
        ' name.
        database.db_name = If(Name, Unique("Db"))
        SaveOrFail(database)
        Return database
    End Function

    Function NewTable(ByVal DatabasePK As Integer, Optional ByVal Name As String = Nothing) As DBETablesBO
        Dim fileGroups As New DBEFileGroupsBO
        Dim table As New DBETablesBO
        table.NewRow()
        table.tbl_db_pk = DatabasePK
        table.tbl_name = If(Name, Unique("Tbl"))
        ' The table takes the database's current default file group. After SetDefaultFileGroup, a
        ' new table lands in the new default.
        table.tbl_filegroup = fileGroups.GetDefaultFileGroup(DatabasePK)
        SaveOrFail(table)
        Return table
    End Function

    Function NewField(ByVal TablePK As Integer, ByVal Name As String, Optional ByVal Rank As Integer = 0) As DBEFieldsBO
        Dim field As New DBEFieldsBO
        field.NewRow()
        field.fld_tbl_pk = TablePK
        field.fld_name = Name
        field.fld_rank = Rank
        SaveOrFail(field)
        Return field
    End Function

    ''' <summary>
    ''' Adds an unsaved relationship from the primary key field's table to the foreign key field's.
    ''' </summary>
    Sub AddRelationship(ByVal Relationships As DBERelationshipsBO, ByVal Name As String, ByVal PrimaryKeyField As DBEFieldsBO, ByVal ForeignKeyField As DBEFieldsBO)
        ' Only adds a row, so callers can save several relationships together. The owning table,
        ' rl_tbl_pk, is the table on the foreign key side.
        Relationships.NewRow()
        Relationships.rl_tbl_pk = ForeignKeyField.fld_tbl_pk
        Relationships.rl_name = Name
        Relationships.rl_PrimaryKeyTable = PrimaryKeyField.fld_tbl_pk
        Relationships.rl_PrimaryKeyField = PrimaryKeyField.fld_pk
        Relationships.rl_ForeignKeyTable = ForeignKeyField.fld_tbl_pk
        Relationships.rl_ForeignKeyField = ForeignKeyField.fld_pk
    End Sub

    Function NewProcedure(ByVal DatabasePK As Integer, ByVal Name As String, ByVal Category As String, Optional ByVal Priority As Integer = 10) As DBEProceduresBO
        Dim procedure As New DBEProceduresBO
        procedure.NewRow()
        procedure.sp_db_pk = DatabasePK
        procedure.sp_name = Name
        procedure.sp_Category = Category
        procedure.sp_priority = Priority
        ' Every procedure gets the same body, so searches match these only by name or category.
        procedure.sp_procedure = "SELECT 1"
        SaveOrFail(procedure)
        Return procedure
    End Function

End Module
