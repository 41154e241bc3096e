''' <summary>
''' Builds a small profile in the metadata database and prints what the business objects read
''' back: the PRIMARY file group and data file of a new database, a table's columns, a view's
''' tables and fields, and the rule that refuses a second database of the same name.
''' </summary>
Module Program

    Sub Main()
        Dim profile As New DBEProfileBO
        profile.NewRow()
        ' A title built from the current time to the second gives each run its own profile, as
        ' long as two runs start at least a second apart.
        profile.dbe_title = "Example " & DateTime.Now.ToString("yyyyMMddHHmmss")
        profile.dbe_desc = "Example profile"
        profile.dbe_packagelocation = IO.Path.GetTempPath()
        profile.dbe_packagename = "example"
        ' Save has to come before dbe_pk is read. Until the insert, the row holds the temporary
        ' negative key that NewRow gave it. The insert then writes the generated key back into the
        ' row.
        profile.Save()
        Console.WriteLine("Profile: " & profile.dbe_title)

        Dim database As New DBEDatabasesBO
        database.NewRow()
        database.db_dbe_pk = profile.dbe_pk
        database.db_name = "Sales"
        database.Save()
        Dim fileGroups As New DBEFileGroupsBO
        ' fg_pk and fg_name below are read from the current row of the file groups found for the
        ' database saved just above.
        fileGroups.FillDefaultFileGroup(database.db_pk)
        Dim dataFiles As New DBEDataFilesBO
        dataFiles.GetAll(fileGroups.fg_pk)
        Console.WriteLine("Database " & database.db_name & ": file group " & fileGroups.fg_name & ", data file " & dataFiles.fil_name)

        Dim table As New DBETablesBO
        table.NewRow()
        table.tbl_db_pk = database.db_pk
        table.tbl_name = "Orders"
        table.tbl_filegroup = fileGroups.fg_pk
        table.Save()
        Dim fields As New DBEFieldsBO
        fields.ParentProfile = profile
        ' Each NewRow adds another row to the same fields object. Both rows are only saved
        ' together by the single Save after the loop.
        For Each name As String In {"OrderId", "Status"}
            fields.NewRow()
            fields.fld_tbl_pk = table.tbl_pk
            fields.fld_name = name
            fields.fld_type = SqlDbType.Int
            ' Count already includes the row NewRow just added, so OrderId gets rank 1 and Status
            ' rank 2.
            fields.fld_rank = fields.Count
        Next
        fields.Save()
        Console.WriteLine("Columns of dbo.Orders: " & String.Join(", ", table.GetColumnsInRankOrder(table.tbl_pk).Cast(Of String)()))

        Dim view As New DBEViewsBO
        view.NewRow()
        view.vw_db_pk = database.db_pk
        view.vw_name = "OpenOrders"
        ' The select list names one column with its table prefix and one without it.
        view.vw_sqltext = "SELECT dbo.Orders.OrderId, Status FROM dbo.Orders WHERE Status = 1"
        view.Save()
        Console.WriteLine("View " & view.vw_name & " reads tables: " & String.Join(", ", view.GetTablesInView().Cast(Of String)()))
        For Each field As ViewFieldDefinition In view.GetFieldsInView()
            Console.WriteLine("  field " & field.FieldName & " of table " & field.TableName)
        Next
        Console.WriteLine("Valid for schema binding: " & view.IsValidForSchemaBinding())

        ' This uses the same profile key and name as the first database. Save returns False, with
        ' the reasons in BrokenRules, instead of throwing an exception.
        Dim duplicate As New DBEDatabasesBO
        duplicate.NewRow()
        duplicate.db_dbe_pk = profile.dbe_pk
        duplicate.db_name = "Sales"
        If Not duplicate.Save() Then
            For Each rule As BrokenRule In duplicate.BrokenRules
                Console.WriteLine("Second database refused: " & rule.FieldName & ": " & rule.Message)
            Next
        End If
    End Sub

End Module
