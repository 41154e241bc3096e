Imports VelmeNex.StrataFrame.Business

''' <summary>
''' J9 and J10: procedures, with the generated ones, and functions.
''' </summary>
Public Class ProcedureTests

    Private Shared Function NewProcedure(ByVal DatabasePK As Integer, ByVal Name As String, ByVal Category As String, Optional ByVal Priority As Integer = 10) As DBEProceduresBO
        Dim procedure As New DBEProceduresBO
        procedure.NewRow()
        procedure.sp_db_pk = DatabasePK
        procedure.sp_name = Name
        procedure.sp_Category = Category
        procedure.sp_priority = Priority
        procedure.sp_procedure = "SELECT 1"
        SaveOrFail(procedure)
        Return procedure
    End Function

    Private Shared Function NewAssembly(ByVal DatabasePK As Integer, ByVal AssemblyPath As String) As DBEAssembliesBO
        Dim assemblies As New DBEAssembliesBO
        assemblies.NewRow()
        assemblies.as_db_pk = DatabasePK
        assemblies.as_assemblypath = AssemblyPath
        assemblies.SkipRulesCheck = True
        SaveOrFail(assemblies)
        Return assemblies
    End Function

    <Fact>
    Public Sub ProceduresAreListedByPriorityCategoryAndName()
        Dim profile As DBEProfileBO = NewProfile()
        Dim database As DBEDatabasesBO = NewDatabase(profile.dbe_pk)
        Dim procedure As DBEProceduresBO = NewProcedure(database.db_pk, "GetOrders", "Orders")
        Assert.Equal("dbo", procedure.sp_schema)
        Assert.StartsWith("set ANSI_NULLS ON", procedure.sp_precreate)
        NewProcedure(database.db_pk, "AddOrder", "Orders")
        NewProcedure(database.db_pk, "Cleanup", "Admin", 5)

        Dim procedures As New DBEProceduresBO
        procedures.GetAll(database.db_pk)
        Assert.Equal({"Cleanup", "AddOrder", "GetOrders"}, procedures.GetEnumerable().Select(Function(p) CType(p, DBEProceduresBO).sp_name).ToArray())
        procedures.GetAllByCategory(database.db_pk, "Orders")
        Assert.Equal(2, procedures.Count)
        procedures.GetAllByProfilePK(profile.dbe_pk)
        Assert.Equal(3, procedures.Count)
        procedures.FillWithDistinctCategories(database.db_pk)
        Assert.Equal({"Admin", "Orders"}, procedures.CurrentDataTable.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("sp_Category"))).ToArray())
        procedures.FillWithDistinctCategories()
        Assert.Equal(1, procedures.CurrentDataTable.Select("sp_Category = 'Admin'").Length)
        procedures.FillByProcedureName(database.db_pk, "dbo", "AddOrder")
        Assert.Equal(1, procedures.Count)
        Assert.Equal(0, procedures.GetProcedureCount(database.db_pk, "AddOrder"))

        procedures.NewRow()
        procedures.sp_db_pk = database.db_pk
        procedures.sp_name = "getorders"
        procedures.sp_procedure = "SELECT 1"
        Assert.False(procedures.Save())
        Assert.Equal({"A stored procedure with this name already exists in the database."}, Messages(procedures))
    End Sub

    <Fact>
    Public Sub MergedListAddsTableAndAssemblyProceduresSorted()
        Dim database As DBEDatabasesBO = NewDatabase(NewProfile().dbe_pk)
        Dim table As New DBETablesBO
        table.NewRow()
        table.tbl_db_pk = database.db_pk
        table.tbl_name = "Orders"
        table.tbl_filegroup = New DBEFileGroupsBO().GetDefaultFileGroup(database.db_pk)
        table.tbl_insertsproc = True
        table.tbl_insertsprocname = "Orders_Insert"
        table.tbl_updatesproc = True
        table.tbl_updatesprocname = "Orders_Update"
        table.tbl_deletesproc = True
        table.tbl_deletesprocname = "Orders_Delete"
        SaveOrFail(table)
        Dim assemblyPath As String = GetType(OrderProcedures).Assembly.Location
        NewAssembly(database.db_pk, assemblyPath)
        NewProcedure(database.db_pk, "GetOrders", "Reports")

        Dim procedures As New DBEProceduresBO
        procedures.GetAll(database.db_pk, True)
        Dim sprocName As String = IO.Path.GetFileNameWithoutExtension(assemblyPath) & "_CloseOrder"
        Assert.Equal({"Orders_Delete", "Orders_Insert", "Orders_Update", sprocName, "GetOrders"}, procedures.GetEnumerable().Select(Function(p) CType(p, DBEProceduresBO).sp_name).ToArray())
        Assert.Equal({"Automatically-Generated", "Automatically-Generated", "Automatically-Generated", "Automatically-Generated", ""}, procedures.CurrentDataTable.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("sp_desc"))).ToArray())
        procedures.MoveAbsolute(3)
        Assert.Equal("CREATE PROCEDURE [dbo].[" & sprocName & "]" & vbCrLf & "    @OrderId int," & vbCrLf & "    @Reason nvarchar(4000)" & vbCrLf &
                     "AS EXTERNAL NAME [" & IO.Path.GetFileNameWithoutExtension(assemblyPath) & "].[" & GetType(OrderProcedures).FullName & "].[CloseOrder]", procedures.sp_procedure)

        ' Listing by category loads no table procedures, only the assembly's.
        procedures.GetAll(database.db_pk, True, True, "Reports")
        Assert.Equal({sprocName, "GetOrders"}, procedures.GetEnumerable().Select(Function(p) CType(p, DBEProceduresBO).sp_name).ToArray())
    End Sub

    <Fact>
    Public Sub MergedListKeepsStoredProceduresWhenAnAssemblyIsMissing()
        Dim database As DBEDatabasesBO = NewDatabase(NewProfile().dbe_pk)
        NewAssembly(database.db_pk, IO.Path.Combine(IO.Path.GetTempPath(), Unique("missing") & ".dll"))
        NewProcedure(database.db_pk, "GetOrders", "Reports")
        Dim procedures As New DBEProceduresBO
        procedures.GetAll(database.db_pk, True)
        Assert.Equal(1, procedures.Count)
        Assert.Equal("GetOrders", procedures.sp_name)
    End Sub

    <Fact>
    Public Sub FunctionsAreListedFoundAndNamedOncePerDatabase()
        Dim profile As DBEProfileBO = NewProfile()
        Dim database As DBEDatabasesBO = NewDatabase(profile.dbe_pk)
        Dim functions As New DBEFunctionsBO
        For Each name As String In {"fn_Total", "fn_Avg"}
            functions.NewRow()
            functions.udf_db_pk = database.db_pk
            functions.udf_Name = name
        Next
        Assert.Equal(10, functions.udf_Priority)
        Assert.Equal("dbo", functions.udf_Schema)
        SaveOrFail(functions)

        functions.FillAll(database.db_pk)
        Assert.Equal({"fn_Avg", "fn_Total"}, functions.GetEnumerable().Select(Function(f) CType(f, DBEFunctionsBO).udf_Name).ToArray())
        functions.GetAllByProfilePK(profile.dbe_pk)
        Assert.Equal(2, functions.Count)
        functions.FillByFunctionName(database.db_pk, "dbo", "fn_Total")
        Assert.Equal(1, functions.Count)
        Assert.Equal(0, functions.GetFunctionNameCount(database.db_pk, "fn_Total"))

        functions.NewRow()
        functions.udf_db_pk = database.db_pk
        functions.udf_Name = "fn_Avg"
        Assert.False(functions.Save())
        Assert.Equal({"A function with this name already exists within the database."}, Messages(functions))
        functions.udf_Name = "my func"
        Assert.False(functions.Save())
        Assert.Equal({"The function name cannot contain spaces or begin with a numeric value."}, Messages(functions))
    End Sub

End Class
