''' <summary>
''' History and the profile search.
''' </summary>
Public Class HistoryTests

    <Fact>
    Public Sub HistoryEntriesAreCreatedFilteredAndDeleted()
        Dim profilePK As Integer = NewProfile().dbe_pk
        Dim history As New DBEHistoryBO
        history.CreateHistoryEntry("Orders", DBEObjectType.Table, profilePK, 5, 2)
        history.CreateHistoryEntry("OrderId", DBEObjectType.Field, profilePK, 7, 5)
        ' With SaveRecord set to False the entry is added but not stored. It still counts here,
        ' giving 3, yet it is missing after the reload below.
        history.CreateHistoryEntry("Unsaved", DBEObjectType.Field, profilePK, 8, 5, SaveRecord:=False)
        Assert.Equal(3, history.Count)
        ' Entries default to the Change history type.
        Assert.Equal(DBEHistoryType.Change, history.dbh_historytype)
        ' The flag is Shared, so Finally resets it; if the call threw, the flag would otherwise
        ' stay on for later tests.
        DBEHistoryBO.IgnoreHistoryRecordCreation = True
        Try
            history.CreateHistoryEntry("Ignored", DBEObjectType.Table, profilePK, 9, 2)
        Finally
            DBEHistoryBO.IgnoreHistoryRecordCreation = False
        End Try
        Assert.Equal(3, history.Count)

        history.GetAllByProfilePK(profilePK)
        Assert.Equal({"Orders", "OrderId"}, history.GetEnumerable().Select(Function(h) CType(h, DBEHistoryBO).dbh_oldname).ToArray())
        history.GetAllFiltered(profilePK, DBEObjectType.Field)
        Assert.Equal("OrderId", history.dbh_oldname)
        ' An integer third argument of 5 still narrows the Table entries to Orders.
        history.GetAllFiltered(profilePK, DBEObjectType.Table, 5)
        Assert.Equal("Orders", history.dbh_oldname)
        history.GetAllFiltered(profilePK, DBEObjectType.Table, DBEHistoryType.Change)
        Assert.Equal(1, history.Count)
        ' Filtering by history type alone returns both saved entries.
        history.GetAllFiltered(profilePK, DBEHistoryType.Change)
        Assert.Equal(2, history.Count)
        ' A string argument is used as a filter expression over history columns, and an empty
        ' string leaves both rows.
        history.GetAllFiltered(profilePK, "dbh_typepk = 7")
        Assert.Equal("OrderId", history.dbh_oldname)
        history.GetAllFiltered(profilePK, "")
        Assert.Equal(2, history.Count)
        ' GetAllByTypePK finds the entry by its object key and type, with no profile argument.
        history.GetAllByTypePK(7, DBEObjectType.Field)
        Assert.Equal(1, history.Count)
        ' DeleteAll returns how many rows it removed: the two saved entries.
        Assert.Equal(2, history.DeleteAll(profilePK))
        history.GetAll(profilePK)
        Assert.Equal(0, history.Count)
    End Sub

    <Fact>
    Public Sub SearchFindsProceduresFunctionsViewsAndScriptsAsTheFlagsAsk()
        Dim profilePK As Integer = NewProfile().dbe_pk
        Dim database As DBEDatabasesBO = NewDatabase(profilePK, "Sales")
        ' Here the search word appears only in the procedure's name; its body is the fixed "SELECT
        ' 1".
        NewProcedure(database.db_pk, "GetInvoices", "")
        Dim functions As New DBEFunctionsBO
        functions.NewRow()
        functions.udf_db_pk = database.db_pk
        functions.udf_Name = "fn_Total"
        ' Here the word appears only in the function's body, not in its name.
        functions.udf_Procedure = "RETURN (SELECT SUM(Amount) FROM Invoices)"
        SaveOrFail(functions)
        Dim views As New DBEViewsBO
        views.NewRow()
        views.vw_db_pk = database.db_pk
        views.vw_name = "OpenOrders"
        ' The view matches through its description, since neither its name nor its SQL contains
        ' the word.
        views.vw_desc = "Orders without an invoice"
        views.vw_sqltext = "SELECT Id FROM dbo.Orders"
        SaveOrFail(views)
        Dim scripts As New DBEScriptsBO
        scripts.NewRow()
        scripts.sc_dbe_pk = profilePK
        scripts.sc_db_ToExecuteOn = database.db_pk
        scripts.sc_Description = "Seed"
        scripts.sc_Sql = "INSERT INTO Invoices VALUES (1)"
        SaveOrFail(scripts)

        Dim search As New DatabaseProfileSearchBO
        ' The matches are case-insensitive: "GetInvoices" and the body text "Invoices" both match
        ' "invoice". The last four flags choose procedures, functions, views and scripts.
        search.FillWithSearchResults(profilePK, "invoice", True, True, True, True, True, True)
        ' Results come in search_Type order from 1 to 4. The script has no schema, and its
        ' database comes from sc_db_ToExecuteOn.
        Assert.Equal({"1|dbo|Sales|GetInvoices", "2|dbo|Sales|fn_Total", "3|dbo|Sales|OpenOrders", "4||Sales|Seed"},
                     search.GetEnumerable().Select(Function(s) CInt(CType(s, DatabaseProfileSearchBO).search_Type) & "|" & CType(s, DatabaseProfileSearchBO).search_Schema & "|" & CType(s, DatabaseProfileSearchBO).search_Database & "|" & CType(s, DatabaseProfileSearchBO).search_Name).ToArray())
        Assert.Equal(ProfileSearchType.StoredProcedure, search.search_Type)

        ' With the second flag off, matches found only in a body or SQL text drop out, leaving the
        ' name and description hits.
        search.FillWithSearchResults(profilePK, "invoice", True, False, True, True, True, True)
        Assert.Equal({"GetInvoices", "OpenOrders"}, search.GetEnumerable().Select(Function(s) CType(s, DatabaseProfileSearchBO).search_Name).ToArray())
        ' With the first flag off, the name and description hits drop out instead, leaving
        ' fn_Total and Seed.
        search.FillWithSearchResults(profilePK, "invoice", False, True, True, True, True, True)
        Assert.Equal({"fn_Total", "Seed"}, search.GetEnumerable().Select(Function(s) CType(s, DatabaseProfileSearchBO).search_Name).ToArray())
        ' Each pass turns on one object kind, and exactly one object of that kind matches.
        For Each kind As Integer In {1, 2, 3, 4}
            search.FillWithSearchResults(profilePK, "invoice", True, True, kind = 1, kind = 2, kind = 3, kind = 4)
            Assert.Equal(kind, CInt(search.search_Type))
            Assert.Equal(1, search.Count)
        Next
    End Sub

End Class
