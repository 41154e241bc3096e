''' <summary>
''' Triggers and CLR assemblies.
''' </summary>
Public Class TriggerTests

    ''' <summary>
    ''' Saves a trigger with only the table and name set. The first test shows the procedure text
    ''' and version this leaves.
    ''' </summary>
    Private Shared Function NewTrigger(ByVal TablePK As Integer, ByVal Name As String) As DBETriggersBO
        Dim trigger As New DBETriggersBO
        trigger.NewRow()
        trigger.tr_tbl_pk = TablePK
        trigger.tr_Name = Name
        SaveOrFail(trigger)
        Return trigger
    End Function

    <Fact>
    Public Sub TriggersSaveThroughProceduresWithTheirRowVersion()
        Dim profile As DBEProfileBO = NewProfile()
        Dim orders As DBETablesBO = NewTable(NewDatabase(profile.dbe_pk).db_pk, "Orders")
        Dim trigger As DBETriggersBO = NewTrigger(orders.tbl_pk, "trg_Orders_B")
        ' A new trigger's procedure code starts with the AFTER INSERT,DELETE,UPDATE clause, and
        ' the first save sets the row version to 1.
        Assert.StartsWith("AFTER INSERT,DELETE,UPDATE", trigger.tr_ProcedureCode)
        Assert.Equal(1, trigger.tr_Version)
        NewTrigger(orders.tbl_pk, "trg_Orders_A")

        Dim triggers As New DBETriggersBO
        triggers.FillAll(orders.tbl_pk)
        ' Triggers are listed by name, so trg_Orders_A comes first although it was saved second.
        Assert.Equal({"trg_Orders_A", "trg_Orders_B"}, triggers.GetEnumerable().Select(Function(t) CType(t, DBETriggersBO).tr_Name).ToArray())
        triggers.GetAllByProfilePK(profile.dbe_pk)
        Assert.Equal(2, triggers.Count)

        ' Both objects load the same list and edit the same current row. Saving one raises the
        ' version to 2, while the other still holds version 1.
        Dim stale As New DBETriggersBO
        stale.FillAll(orders.tbl_pk)
        triggers.FillAll(orders.tbl_pk)
        triggers.tr_Description = "First"
        SaveOrFail(triggers)
        Assert.Equal(2, triggers.tr_Version)
        stale.tr_Description = "Second"
        ' Saving with the outdated version throws instead of returning False, and the reload shows
        ' the first edit was kept.
        Assert.Throws(Of BusinessLayerException)(Function() stale.Save())
        triggers.FillAll(orders.tbl_pk)
        Assert.Equal("First", triggers.tr_Description)
    End Sub

    <Fact>
    Public Sub TriggerNameIsUniqueAcrossTheTablesOfOneDatabase()
        Dim database As DBEDatabasesBO = NewDatabase(NewProfile().dbe_pk)
        NewTrigger(NewTable(database.db_pk, "Orders").tbl_pk, "trg_Audit")
        Dim customers As DBETablesBO = NewTable(database.db_pk, "Customers")
        Dim trigger As New DBETriggersBO
        trigger.NewRow()
        trigger.tr_tbl_pk = customers.tbl_pk
        trigger.tr_Name = "trg_Audit"
        ' The same name on a different table of the same database is refused.
        Assert.False(trigger.Save())
        Assert.Equal({"The trigger name is already in use within this database."}, Messages(trigger))
        ' Another database may use the name.
        NewTrigger(NewTable(NewDatabase(NewProfile().dbe_pk).db_pk, "Orders").tbl_pk, "trg_Audit")
    End Sub

    <Fact>
    Public Sub AssembliesAreListedAndGetTheirDefaults()
        Dim profile As DBEProfileBO = NewProfile()
        Dim database As DBEDatabasesBO = NewDatabase(profile.dbe_pk)
        Dim assemblies As New DBEAssembliesBO
        assemblies.NewRow()
        ' The defaults are Safe security level, stored procedure creation on, and schema dbo.
        Assert.Equal(Global.Microsoft.SqlServer.Management.Smo.AssemblySecurityLevel.Safe, assemblies.as_securitylevel)
        Assert.True(assemblies.as_createsps)
        Assert.Equal("dbo", assemblies.as_autosprocschema)
        assemblies.as_db_pk = database.db_pk
        Dim assemblyPath As String = IO.Path.Combine(IO.Path.GetTempPath(), Unique("copy") & ".dll")
        ' Copies this test assembly to a fresh path, so the saved file is a real CLR assembly at a
        ' unique location; the copy is deleted at the end.
        IO.File.Copy(GetType(TriggerTests).Assembly.Location, assemblyPath)
        assemblies.as_assemblypath = assemblyPath
        SaveOrFail(assemblies)
        ' Checking the file leaves it unloaded.
        Assert.DoesNotContain(AppDomain.CurrentDomain.GetAssemblies(), Function(a) a.Location = assemblyPath)

        assemblies.GetAll(database.db_pk)
        Assert.Equal(1, assemblies.Count)
        assemblies.GetAllByProfilePK(profile.dbe_pk)
        ' The profile-wide list holds this database's only assembly, so its path is the current
        ' value.
        Assert.Equal(assemblyPath, assemblies.as_assemblypath)
        IO.File.Delete(assemblyPath)
    End Sub

    <Fact>
    Public Sub AssemblyRulesRefuseMissingAndInvalidFilesUnlessSkipped()
        Dim database As DBEDatabasesBO = NewDatabase(NewProfile().dbe_pk)
        Dim assemblies As New DBEAssembliesBO
        assemblies.NewRow()
        assemblies.as_db_pk = database.db_pk
        assemblies.as_assemblypath = IO.Path.Combine(IO.Path.GetTempPath(), Unique("missing") & ".dll")
        Assert.False(assemblies.Save())
        Assert.Equal({"Assembly file not found at specified location."}, Messages(assemblies))
        ' GetTempFileName creates an empty file, which exists but is not an assembly, so the
        ' second message appears.
        Dim textFile As String = IO.Path.GetTempFileName()
        assemblies.as_assemblypath = textFile
        Assert.False(assemblies.Save())
        Assert.Equal({"Specified file is not a valid CLR assembly."}, Messages(assemblies))
        IO.File.Delete(textFile)
        ' The path now points at the deleted file, and skipping rules lets the row save anyway.
        assemblies.SkipRulesCheck = True
        SaveOrFail(assemblies)
    End Sub

End Class
