''' <summary>
''' Scripts and deployment data.
''' </summary>
Public Class DeploymentTests

    ''' <summary>
    ''' Saves a script whose SQL is always "PRINT 1". Only Type and Priority vary, because the
    ''' listing order is what the tests check.
    ''' </summary>
    Private Shared Function NewScript(ByVal ProfilePK As Integer, ByVal Description As String, ByVal Type As ScriptType, ByVal Priority As Integer) As DBEScriptsBO
        Dim script As New DBEScriptsBO
        script.NewRow()
        script.sc_dbe_pk = ProfilePK
        script.sc_Description = Description
        script.sc_Sql = "PRINT 1"
        script.sc_Type = Type
        script.sc_Priority = Priority
        SaveOrFail(script)
        Return script
    End Function

    <Fact>
    Public Sub ScriptsAreListedByTypeThenPriorityAndRefuseAStaleCopy()
        Dim profile As DBEProfileBO = NewProfile()
        Dim script As New DBEScriptsBO
        script.NewRow()
        ' A new row defaults to a pre-profile script with priority 1.
        Assert.Equal(ScriptType.PreProfileScript, script.sc_Type)
        Assert.Equal(1, script.sc_Priority)
        ' The scripts are saved out of order, post script first, so the listing below must be
        ' sorted rather than kept in insertion order.
        NewScript(profile.dbe_pk, "Post", ScriptType.PostProfileScript, 1)
        NewScript(profile.dbe_pk, "Pre 2", ScriptType.PreProfileScript, 2)
        Dim first As DBEScriptsBO = NewScript(profile.dbe_pk, "Pre 1", ScriptType.PreProfileScript, 1)
        ' sc_Version is 1 after the first save and rises with each later save, reaching 2 below.
        Assert.Equal(1, first.sc_Version)

        Dim scripts As New DBEScriptsBO
        ' The listing puts pre scripts before post scripts, and within the pre scripts it puts
        ' priority 1 before priority 2.
        scripts.GetAllByProfilePK(profile.dbe_pk)
        Assert.Equal({"Pre 1", "Pre 2", "Post"}, scripts.GetEnumerable().Select(Function(s) CType(s, DBEScriptsBO).sc_Description).ToArray())

        Dim stale As New DBEScriptsBO
        ' stale loads Pre 1 while it is still at version 1, before scripts saves a change to the
        ' same row.
        stale.FillAllByProfile(profile.dbe_pk)
        scripts.sc_Sql = "PRINT 2"
        SaveOrFail(scripts)
        Assert.Equal(2, scripts.sc_Version)
        stale.sc_Sql = "PRINT 3"
        ' The out-of-date copy throws BusinessLayerException instead of returning False. The
        ' reread below shows that "PRINT 3" never reached the row.
        Assert.Throws(Of BusinessLayerException)(Function() stale.Save())
        scripts.FillAllByProfile(profile.dbe_pk)
        Assert.Equal("PRINT 2", scripts.sc_Sql)
        ' After the fill, the current row is Pre 1, so deleting it and saving leaves Pre 2 and
        ' Post.
        scripts.CurrentRow.Delete()
        SaveOrFail(scripts)
        scripts.FillAllByProfile(profile.dbe_pk)
        Assert.Equal({"Pre 2", "Post"}, scripts.GetEnumerable().Select(Function(s) CType(s, DBEScriptsBO).sc_Description).ToArray())
    End Sub

    ''' <summary>
    ''' Tables dbo.Orders, dbo.OrderLines and dbo.LineNotes, each related to the next, and a
    ''' package on dbo.Orders with the given criteria and child levels.
    ''' </summary>
    Private Shared Function NewOrdersPackage(ByVal Criteria As String, ByVal ChildLevels As Integer, ByRef OrdersPK As Integer) As DBEDeploymentDataBO
        ' Each call makes its own profile and database, so the fixed table names can repeat from
        ' test to test.
        Dim profile As DBEProfileBO = NewProfile()
        Dim database As DBEDatabasesBO = NewDatabase(profile.dbe_pk)
        Dim orders As DBETablesBO = NewTable(database.db_pk, "Orders")
        Dim lines As DBETablesBO = NewTable(database.db_pk, "OrderLines")
        Dim notes As DBETablesBO = NewTable(database.db_pk, "LineNotes")
        ' The ranks give the column order that the generated SELECT lists follow.
        Dim orderId As DBEFieldsBO = NewField(orders.tbl_pk, "OrderId", 1)
        NewField(orders.tbl_pk, "Status", 2)
        Dim lineId As DBEFieldsBO = NewField(lines.tbl_pk, "LineId", 1)
        Dim lineOrderId As DBEFieldsBO = NewField(lines.tbl_pk, "OrderId", 2)
        NewField(lines.tbl_pk, "Qty", 3)
        NewField(notes.tbl_pk, "NoteId", 1)
        Dim noteLineId As DBEFieldsBO = NewField(notes.tbl_pk, "LineId", 2)
        NewField(notes.tbl_pk, "Text", 3)
        Dim relationships As New DBERelationshipsBO
        ' Both relationships stay unsaved until the single Save, and they chain Orders to
        ' OrderLines to LineNotes.
        AddRelationship(relationships, "FK_Lines_Orders", orderId, lineOrderId)
        AddRelationship(relationships, "FK_Notes_Lines", lineId, noteLineId)
        SaveOrFail(relationships)

        Dim package As New DBEDeploymentDataBO
        package.NewRow()
        package.dd_dbe_pk = profile.dbe_pk
        package.dd_name = "Open orders"
        package.dd_desc = "Orders still open"
        package.dd_serverorfilename = "localhost"
        package.dd_sourcedatabase = "Sales"
        package.dd_database = database.db_pk
        package.dd_table = orders.tbl_pk
        package.dd_selectioncriteria = Criteria
        ' ChildLevels arrives as a plain level count, so 1 or 2 is cast straight into the enum.
        package.dd_childlevels = CType(ChildLevels, DBEDeploymentChildrenLevels)
        SaveOrFail(package)
        OrdersPK = orders.tbl_pk
        Return package
    End Function

    <Fact>
    Public Sub PackageGivesTheSelectQueriesOfItsTableAndChildren()
        Dim ordersPK As Integer
        Dim package As DBEDeploymentDataBO = NewOrdersPackage("Status = 1", 2, ordersPK)
        ' Each child query filters its foreign key with IN over a subquery of the parent's key.
        ' With two levels, "Status = 1" ends up nested inside both child queries.
        Assert.Equal({
            "SELECT [OrderId], [Status] FROM dbo.Orders WHERE Status = 1",
            "SELECT [LineId], [OrderId], [Qty] FROM dbo.OrderLines WHERE OrderId IN (SELECT OrderId FROM dbo.Orders WHERE Status = 1)",
            "SELECT [NoteId], [LineId], [Text] FROM dbo.LineNotes WHERE LineId IN (SELECT LineId FROM dbo.OrderLines WHERE OrderId IN (SELECT OrderId FROM dbo.Orders WHERE Status = 1))"},
            package.GetItemSelectQueries(package.dd_pk))

        ' After its first column, each row holds the table, its foreign key field, the parent
        ' table and the parent field. The root row leaves the last three blank.
        Dim tree As DataTable = package.GetAllChildTables(package.dd_pk)
        Assert.Equal({"Orders|||", "OrderLines|OrderId|Orders|OrderId", "LineNotes|LineId|OrderLines|LineId"},
                     tree.Rows.Cast(Of DataRow)().Select(Function(r) String.Join("|", r.ItemArray.Skip(1))).ToArray())
        ' Given a table key and one level, the call returns the root table and its direct child,
        ' Orders and OrderLines.
        Assert.Equal(2, package.GetAllChildTables(ordersPK, 1).Rows.Count)
    End Sub

    <Fact>
    Public Sub BlankCriteriaAndOneChildLevelGiveUnfilteredQueriesOfOneLevel()
        Dim ordersPK As Integer
        ' Criteria of only whitespace drops the WHERE from the root query and from its subquery,
        ' and one level stops at OrderLines.
        Dim package As DBEDeploymentDataBO = NewOrdersPackage("  ", 1, ordersPK)
        Assert.Equal({
            "SELECT [OrderId], [Status] FROM dbo.Orders",
            "SELECT [LineId], [OrderId], [Qty] FROM dbo.OrderLines WHERE OrderId IN (SELECT OrderId FROM dbo.Orders)"},
            package.GetItemSelectQueries(package.dd_pk))
    End Sub

    <Fact>
    Public Sub PackagesAreListedAndTheirRulesRefuseBadInput()
        Dim ordersPK As Integer
        Dim package As DBEDeploymentDataBO = NewOrdersPackage("", 1, ordersPK)
        Dim profilePK As Integer = package.dd_dbe_pk
        package.GetAll(profilePK)
        Assert.Equal(1, package.Count)
        ' The test expects 0 for the name of the package that is the current row.
        Assert.Equal(0, package.GetDeploymentDataCount(profilePK, "Open orders"))

        package.NewRow()
        ' A new row defaults to all child levels and to Windows authentication.
        Assert.Equal(DBEDeploymentChildrenLevels.All, package.dd_childlevels)
        Assert.True(package.dd_windowsauth)
        Assert.False(package.Save())
        ' With nothing filled in, the six required-field rules break in this field order.
        Assert.Equal({"dd_name", "dd_desc", "dd_serverorfilename", "dd_sourcedatabase", "dd_database", "dd_table"}, package.BrokenRules.Select(Function(r) r.FieldName).ToArray())

        package.dd_dbe_pk = profilePK
        package.dd_name = "Open orders"
        package.dd_desc = "Copy"
        package.dd_serverorfilename = IO.Path.Combine(IO.Path.GetTempPath(), Unique("missing") & ".xml")
        package.dd_type = DBEDeploymentDataImportType.XMLFile
        package.dd_sourcedatabase = "Sales"
        package.dd_database = 1
        package.dd_table = ordersPK
        ' With Windows authentication off, a user and a password are required. The XMLFile type
        ' also checks that the path exists, so the reused name and these rules give four messages
        ' in this order.
        package.dd_windowsauth = False
        Assert.False(package.Save())
        Assert.Equal({"A deployment package with this name already exists.", "A user must be specified when using SQL security.", "A password must be specified for the user name.", "The specified file could not be located.  Make sure the file exists and try again."}, Messages(package))

        package.dd_name = "Orders file"
        package.dd_username = "sa"
        package.dd_password = "secret"
        ' GetTempFileName creates the file, so the existence check passes.
        package.dd_serverorfilename = IO.Path.GetTempFileName()
        SaveOrFail(package)
        package.GetAllByProfilePK(profilePK)
        Assert.Equal(2, package.Count)
    End Sub

End Class
