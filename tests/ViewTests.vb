''' <summary>
''' Views, read from their SQL text, and view indexes.
''' </summary>
Public Class ViewTests

    ''' <summary>
    ''' Saves a view with its database, name and SQL text. Schema and priority take their defaults,
    ''' dbo and 10.
    ''' </summary>
    Private Shared Function NewView(ByVal DatabasePK As Integer, ByVal Name As String, ByVal SqlText As String) As DBEViewsBO
        Dim view As New DBEViewsBO
        view.NewRow()
        view.vw_db_pk = DatabasePK
        view.vw_name = Name
        view.vw_sqltext = SqlText
        SaveOrFail(view)
        Return view
    End Function

    ''' <summary>
    ''' Uses an unsaved row only to parse the text; no database is set on it.
    ''' </summary>
    Private Shared Function TablesOf(ByVal SqlText As String) As String()
        Dim view As New DBEViewsBO
        view.NewRow()
        view.vw_sqltext = SqlText
        Return view.GetTablesInView().Cast(Of String)().ToArray()
    End Function

    <Fact>
    Public Sub ViewIsSavedListedAndReadFromItsText()
        Dim profile As DBEProfileBO = NewProfile()
        Dim database As DBEDatabasesBO = NewDatabase(profile.dbe_pk)
        NewField(NewTable(database.db_pk, "Orders").tbl_pk, "Status")
        ' Mixes a qualified column, dbo.Orders.Id, with an unqualified one, Status, to show which
        ' table each is attributed to.
        Dim view As DBEViewsBO = NewView(database.db_pk, "OpenOrders", "SELECT dbo.Orders.Id, Status FROM dbo.Orders WHERE Status = 1")
        Assert.Equal("dbo", view.vw_schema)
        Assert.Equal(10, view.vw_priority)
        NewView(database.db_pk, "AllOrders", "SELECT * FROM dbo.Orders")

        Dim views As New DBEViewsBO
        views.GetAll(database.db_pk)
        ' Views are listed by name, so AllOrders comes before OpenOrders.
        Assert.Equal({"AllOrders", "OpenOrders"}, views.GetEnumerable().Select(Function(v) CType(v, DBEViewsBO).vw_name).ToArray())
        views.GetAllByProfilePK(profile.dbe_pk)
        Assert.Equal(2, views.Count)
        Assert.Equal("OpenOrders", views.GetViewName(view.vw_pk))
        Assert.Equal(database.db_pk, views.GetViewParentPK(view.vw_pk))
        Assert.Equal(1, New DBEViewsBO().GetViewNameCount(database.db_pk, "OpenOrders"))

        Assert.Equal({"dbo.Orders"}, view.GetTablesInView().Cast(Of String)().ToArray())
        ' The qualified column keeps its schema.table prefix, while the unqualified Status is
        ' reported against Orders without a schema.
        Assert.Equal({"dbo.Orders|Id", "Orders|Status"}, view.GetFieldsInView().Select(Function(f) f.TableName & "|" & f.FieldName).ToArray())
        ' This view passes the schema binding check, whereas a star column or an unqualified table
        ' fails it in the third test.
        Assert.True(view.IsValidForSchemaBinding())

        views.FillWithFieldsAndTables(view.vw_pk)
        ' The stored rows hold the same pairs, in the columns vw_tablename and vw_fieldname.
        Assert.Equal({"dbo.Orders|Id", "Orders|Status"}, views.CurrentDataTable.Rows.Cast(Of DataRow)().Select(Function(r) r("vw_tablename") & "|" & r("vw_fieldname")).ToArray())
        ' Saving new text replaces the stored fields. They come back as Id, Status even though the
        ' new SELECT lists Status first.
        view.vw_sqltext = "SELECT dbo.Orders.Status, dbo.Orders.Id FROM dbo.Orders"
        SaveOrFail(view)
        views.FillWithFieldsAndTables(view.vw_pk)
        Assert.Equal({"Id", "Status"}, views.CurrentDataTable.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("vw_fieldname"))).ToArray())
    End Sub

    <Fact>
    Public Sub TablesAreFoundAfterEveryJoinKindUnderscoreLineBreakAndKeyword()
        ' Each case checks one way tables are found: after LEFT JOIN, with an underscore in the
        ' name, across CRLF breaks, past WHERE, IS NULL and ORDER BY words, and after INNER JOIN
        ' on its own line.
        Assert.Equal({"dbo.Orders", "dbo.Customers"}, TablesOf("SELECT dbo.Orders.Id, dbo.Customers.Name FROM dbo.Orders LEFT JOIN dbo.Customers ON dbo.Orders.CustomerId = dbo.Customers.Id"))
        Assert.Equal({"dbo.Order_Items"}, TablesOf("SELECT Id FROM dbo.Order_Items WHERE Id = 1"))
        Assert.Equal({"dbo.Orders"}, TablesOf("SELECT Id" & vbCrLf & "FROM dbo.Orders" & vbCrLf & "WHERE Id = 1"))
        Assert.Equal({"dbo.Orders"}, TablesOf("SELECT Id FROM dbo.Orders WHERE Status IS NULL ORDER BY Id"))
        Assert.Equal({"dbo.Orders", "dbo.Customers"}, TablesOf("SELECT Id" & vbCrLf & "FROM dbo.Orders" & vbCrLf & "INNER JOIN dbo.Customers" & vbCrLf & "ON dbo.Orders.CustomerId = dbo.Customers.Id"))
    End Sub

    <Fact>
    Public Sub FieldsStartAfterDistinctOrTopAndStarOrUnqualifiedTablesFailSchemaBinding()
        Dim view As New DBEViewsBO
        view.NewRow()
        ' DISTINCT and TOP 10 are passed over, so field parsing starts at the first real column.
        view.vw_sqltext = "SELECT DISTINCT TOP 10 dbo.Orders.Id, dbo.Orders.Status FROM dbo.Orders"
        Assert.Equal({"dbo.Orders|Id", "dbo.Orders|Status"}, view.GetFieldsInView().Select(Function(f) f.TableName & "|" & f.FieldName).ToArray())
        view.vw_sqltext = "SELECT dbo.Orders.* FROM dbo.Orders"
        ' A table star gives a single entry named All Fields and fails schema binding.
        Assert.Equal("All Fields", view.GetFieldsInView().Single().FieldName)
        Assert.False(view.IsValidForSchemaBinding())
        view.vw_sqltext = "SELECT Orders.Id FROM Orders"
        ' An unqualified table name also fails schema binding.
        Assert.False(view.IsValidForSchemaBinding())
    End Sub

    <Fact>
    Public Sub ViewRulesRefuseDuplicateAndBadNamesAndAStaleCopy()
        Dim database As DBEDatabasesBO = NewDatabase(NewProfile().dbe_pk)
        Dim view As DBEViewsBO = NewView(database.db_pk, "OpenOrders", "SELECT Id FROM dbo.Orders")
        Dim copy As New DBEViewsBO
        copy.NewRow()
        copy.vw_db_pk = database.db_pk
        copy.vw_name = "OpenOrders"
        copy.vw_sqltext = "SELECT Id FROM dbo.Orders"
        ' The copy uses the stored view's name in the same database.
        Assert.False(copy.Save())
        Assert.Equal({"A view with this name already exists within the database."}, Messages(copy))
        copy.vw_name = "Open Orders"
        Assert.False(copy.Save())
        Assert.Equal({"The view name cannot contain spaces or begin with a numeric value."}, Messages(copy))

        ' Two independent loads of the stored view. Once the first one saves, the second holds an
        ' outdated version and its save throws.
        Dim first As New DBEViewsBO
        first.FillByPrimaryKey(view.vw_pk)
        Dim second As New DBEViewsBO
        second.FillByPrimaryKey(view.vw_pk)
        first.vw_desc = "First"
        SaveOrFail(first)
        second.vw_desc = "Second"
        Assert.Throws(Of BusinessLayerException)(Function() second.Save())
    End Sub

    <Fact>
    Public Sub ViewIndexesAreListedCountedAndDeleted()
        Dim profile As DBEProfileBO = NewProfile()
        Dim database As DBEDatabasesBO = NewDatabase(profile.dbe_pk)
        Dim view As DBEViewsBO = NewView(database.db_pk, "OpenOrders", "SELECT Id FROM dbo.Orders")
        Dim indexes As New DBEViewIndexesBO
        indexes.NewRow()
        indexes.vidx_vw_pk = view.vw_pk
        indexes.vidx_name = "IX_Open"
        indexes.vidx_desc = "Key"
        indexes.vidx_unique = True
        indexes.vidx_clustered = True
        SaveOrFail(indexes)
        Dim fields As New DBEViewIndexFieldsBO
        fields.NewRow()
        ' A new view index field starts with direction NotSpecified. The field name is its only
        ' broken rule here.
        Assert.Equal(VelmeNex.StrataFrame.DBEngine.SQL.IndexOrder.NotSpecified, fields.idf_direction)
        fields.idf_vidx_pk = indexes.vidx_pk
        Assert.False(fields.Save())
        Assert.Equal("idf_fieldname", fields.BrokenRules.Single().FieldName)
        fields.idf_fieldname = "Id"
        SaveOrFail(fields)
        fields.GetAllByProfilePK(profile.dbe_pk)
        Assert.Equal(1, fields.Count)

        indexes.GetAll(view.vw_pk)
        Assert.Equal(1, indexes.Count)
        indexes.GetAllByProfilePK(profile.dbe_pk)
        Assert.Equal(1, indexes.Count)
        ' GetClusteredCount skips the index key given as its first argument, and -1 skips none.
        ' GetIndexNameCount gives 0 for IX_Open while IX_Open is the current row.
        Assert.True(indexes.HasUniqueClustered(view.vw_pk))
        Assert.Equal(1, indexes.GetClusteredCount(-1, view.vw_pk))
        Assert.Equal(0, indexes.GetIndexNameCount("IX_Open", view.vw_pk))
        ' Returns the number of indexes removed for the view, which is 1 here. Afterwards no
        ' unique clustered index remains.
        Assert.Equal(1, indexes.DeleteByViewPrimaryKey(view.vw_pk))
        Assert.False(indexes.HasUniqueClustered(view.vw_pk))
    End Sub

    <Fact>
    Public Sub ViewIndexRulesRefuseDuplicateSecondClusteredAndNoUniqueClusteredYet()
        Dim database As DBEDatabasesBO = NewDatabase(NewProfile().dbe_pk)
        Dim openOrders As DBEViewsBO = NewView(database.db_pk, "OpenOrders", "SELECT Id FROM dbo.Orders")
        Dim closedOrders As DBEViewsBO = NewView(database.db_pk, "ClosedOrders", "SELECT Id FROM dbo.Orders")
        Dim indexes As New DBEViewIndexesBO
        indexes.NewRow()
        indexes.vidx_vw_pk = openOrders.vw_pk
        indexes.vidx_name = "IX_Plain"
        indexes.vidx_desc = "Plain"
        ' The first index on a view must be clustered, so a plain one gets the message twice.
        Assert.False(indexes.Save())
        Assert.Equal({"A unique clustered index does not yet exist for the current view.", "A unique clustered index does not yet exist for the current view."}, Messages(indexes))
        indexes.vidx_clustered = True
        ' Setting clustered alone is enough to save; vidx_unique was never set on this row.
        SaveOrFail(indexes)

        indexes.NewRow()
        indexes.vidx_vw_pk = openOrders.vw_pk
        indexes.vidx_name = "IX_Second"
        indexes.vidx_desc = "Second"
        indexes.vidx_clustered = True
        ' A second clustered index on the same view is refused.
        Assert.False(indexes.Save())
        Assert.Equal({"A clustered index already exists for the current view."}, Messages(indexes))

        ' Index names are unique across the views of one database.
        indexes.vidx_vw_pk = closedOrders.vw_pk
        ' ClosedOrders has no clustered index yet, so the clustered rule stays quiet and only the
        ' name clash with IX_Plain on OpenOrders fires.
        indexes.vidx_name = "IX_Plain"
        Assert.False(indexes.Save())
        Assert.Equal({"An index with this name already exists."}, Messages(indexes))
    End Sub

End Class
