''' <summary>
''' Databases, file groups and data files.
''' </summary>
Public Class DatabaseTests

    <Fact>
    Public Sub SavedDatabaseGetsPrimaryFileGroupAndDataFile()
        Dim profile As DBEProfileBO = NewProfile()
        ' Saving a database alone is expected to create a PRIMARY file group holding one data file
        ' named "$DbName$". The test reads both back without adding either.
        Dim database As DBEDatabasesBO = NewDatabase(profile.dbe_pk, "Sales")

        Dim fileGroups As New DBEFileGroupsBO
        ' FillDefaultFileGroup loads only the default group, so Count is 1 here even though the
        ' database save made the group.
        fileGroups.FillDefaultFileGroup(database.db_pk)
        Assert.Equal(1, fileGroups.Count)
        Assert.Equal("PRIMARY", fileGroups.fg_name)
        Dim dataFiles As New DBEDataFilesBO
        ' GetAll is keyed by the file group's primary key, so the data file is reached through its
        ' group rather than through the database.
        dataFiles.GetAll(fileGroups.fg_pk)
        Assert.Equal("$DbName$", dataFiles.fil_name)

        Dim databases As New DBEDatabasesBO
        databases.GetAllByProfilePK(profile.dbe_pk)
        Assert.Equal("Sales", databases.db_name)
        Assert.Equal("Sales", databases.GetDatabaseName(database.db_pk))
        ' IsDatabaseNameInUse is expected to give -1 for a name already used in the profile and 0
        ' for a free one, which are the integer values VB gives True and False.
        Assert.Equal(-1, databases.IsDatabaseNameInUse(profile.dbe_pk, "Sales"))
        Assert.Equal(0, databases.IsDatabaseNameInUse(profile.dbe_pk, "Other"))
    End Sub

    <Fact>
    Public Sub DatabaseRulesRefuseDuplicateAndBadNamesUnlessSkipped()
        Dim profile As DBEProfileBO = NewProfile()
        NewDatabase(profile.dbe_pk, "Sales")
        Dim database As New DBEDatabasesBO
        database.NewRow()
        database.db_dbe_pk = profile.dbe_pk
        database.db_name = "Sales"
        ' Only the duplicate message is expected, so "Sales" passes the name-format rule and fails
        ' only the uniqueness check within the profile.
        Assert.False(database.Save())
        Assert.Equal({"A database with this name already exists within the current profile."}, Messages(database))
        database.db_name = "2 Sales"
        ' The duplicate message is gone because "2 Sales" is unique, and a leading digit is enough
        ' to break the format rule.
        Assert.False(database.Save())
        Assert.Equal({"The database name cannot contain spaces or begin with a numeric value."}, Messages(database))
        ' Another profile may use the same name.
        NewDatabase(NewProfile().dbe_pk, "Sales")

        ' SkipRulesCheck lets the badly named row save. SkipFileGroupVerification stops the save
        ' from creating a PRIMARY group, as the zero count below shows.
        database.SkipRulesCheck = True
        database.SkipFileGroupVerification = True
        SaveOrFail(database)
        ' The count is 1 and not 2, because the row just saved is named "2 Sales". The "Sales" in
        ' the other profile is not counted.
        Assert.Equal(1, database.GetDatabaseNameCount(profile.dbe_pk, "Sales"))
        Dim fileGroups As New DBEFileGroupsBO
        fileGroups.GetAll(database.db_pk)
        Assert.Equal(0, fileGroups.Count)
    End Sub

    <Fact>
    Public Sub FileGroupsListCountAndSwitchTheDefault()
        Dim profile As DBEProfileBO = NewProfile()
        Dim database As DBEDatabasesBO = NewDatabase(profile.dbe_pk)
        Dim fileGroups As New DBEFileGroupsBO
        ' This is the key of the PRIMARY group that the database save created, kept so the default
        ' switch can be checked against it later.
        Dim primaryPK As Integer = fileGroups.GetDefaultFileGroup(database.db_pk)
        fileGroups.NewRow()
        fileGroups.fg_db_pk = database.db_pk
        fileGroups.fg_name = "Archive"
        SaveOrFail(fileGroups)
        Dim archivePK As Integer = fileGroups.fg_pk
        ' The table is placed in the current default group, which is still PRIMARY, so PRIMARY
        ' ends with one dependent table and Archive with none.
        NewTable(database.db_pk, "Orders")

        fileGroups.GetAllWithFileCount(database.db_pk)
        Assert.Equal({"PRIMARY", "Archive"}, fileGroups.GetEnumerable().Select(Function(g) CType(g, DBEFileGroupsBO).fg_name).ToArray())
        ' GetAllWithFileCount adds an fg_filecount column read as Long. PRIMARY has its one
        ' auto-created data file and Archive has none, which gives {1, 0} in list order.
        Assert.Equal({1L, 0L}, fileGroups.CurrentDataTable.Rows.Cast(Of DataRow)().Select(Function(r) CLng(r("fg_filecount"))).ToArray())

        ' Switching the default moves the flag: the new group reports as default and PRIMARY no
        ' longer does.
        Assert.True(fileGroups.SetDefaultFileGroup(database.db_pk, archivePK))
        Assert.True(fileGroups.IsDefaultFileGroup(archivePK))
        Assert.False(fileGroups.IsDefaultFileGroup(primaryPK))
        Assert.Equal(archivePK, fileGroups.GetDefaultFileGroup(database.db_pk))
        fileGroups.FillDefaultFileGroup(database.db_pk)
        Assert.Equal("Archive", fileGroups.fg_name)

        Assert.Equal("PRIMARY", fileGroups.GetFileGroupName(primaryPK))
        Assert.Equal(profile.dbe_pk, fileGroups.GetProfilePrimaryKey(database.db_pk))
        ' Orders was placed in PRIMARY before the default moved, so it stays attached there.
        Assert.Equal({"Orders"}, fileGroups.GetAttachedTableNames(primaryPK))
        Assert.Equal(1, fileGroups.GetCountOfDependentTables(primaryPK))
        ' Both groups belong to the profile's one database, so the fill across the whole profile
        ' returns 2.
        fileGroups.GetAllByProfilePK(profile.dbe_pk)
        Assert.Equal(2, fileGroups.Count)
    End Sub

    <Fact>
    Public Sub FileGroupRulesRefuseDuplicateAndBadNames()
        Dim database As DBEDatabasesBO = NewDatabase(NewProfile().dbe_pk)
        Dim fileGroups As New DBEFileGroupsBO
        fileGroups.NewRow()
        fileGroups.fg_db_pk = database.db_pk
        ' The duplicate check ignores case: "primary" clashes with the auto-created "PRIMARY".
        fileGroups.fg_name = "primary"
        Assert.False(fileGroups.Save())
        Assert.Equal({"A file group with the same name already exists in the current database."}, Messages(fileGroups))
        ' The unsaved row is not counted, so only the saved PRIMARY group matches.
        Assert.Equal(1, fileGroups.GetFileGroupsCount("PRIMARY", database.db_pk))
        ' "fg-1" neither contains a space nor begins with a digit, yet it is expected to break the
        ' name-format rule.
        fileGroups.fg_name = "fg-1"
        Assert.False(fileGroups.Save())
        Assert.Equal({"The file group name cannot contain spaces or begin with a numeric value."}, Messages(fileGroups))
    End Sub

    <Fact>
    Public Sub DataFilesAreFoundThroughTheirFileGroup()
        Dim profile As DBEProfileBO = NewProfile()
        Dim database As DBEDatabasesBO = NewDatabase(profile.dbe_pk)
        Dim fileGroupPK As Integer = New DBEFileGroupsBO().GetDefaultFileGroup(database.db_pk)
        Dim dataFiles As New DBEDataFilesBO
        dataFiles.NewRow()
        ' A new data file row defaults fil_initialfilesize to 5.
        Assert.Equal(5D, dataFiles.fil_initialfilesize)
        dataFiles.fil_fg_pk = fileGroupPK
        dataFiles.fil_name = "Data_2"
        SaveOrFail(dataFiles)

        dataFiles.GetAllByProfilePK(profile.dbe_pk)
        ' The two files are the "$DbName$" file from the database save and Data_2.
        Assert.Equal(2, dataFiles.Count)
        ' Both lookups take a file group key and climb from the group to its database, and then to
        ' the profile.
        Assert.Equal(database.db_pk, dataFiles.GetDatabasePrimaryKey(fileGroupPK))
        Assert.Equal(profile.dbe_pk, dataFiles.GetProfilePrimaryKey(fileGroupPK))
    End Sub

    <Fact>
    Public Sub DataFileRulesRefuseNamesUsedInTheProfileUnlessSkipped()
        Dim profile As DBEProfileBO = NewProfile()
        Dim first As DBEDatabasesBO = NewDatabase(profile.dbe_pk)
        ' The second database's "$DbName$" file was saved beside the first one's.
        Dim second As DBEDatabasesBO = NewDatabase(profile.dbe_pk)
        Dim fileGroupPK As Integer = New DBEFileGroupsBO().GetDefaultFileGroup(first.db_pk)
        Dim dataFiles As New DBEDataFilesBO
        dataFiles.NewRow()
        dataFiles.fil_fg_pk = fileGroupPK
        ' "$DbName$" appears once in each database of the profile. GetDataFilesCountInSameDB takes
        ' no group argument, so it counts within the database of the current row's fil_fg_pk,
        ' which is set just above.
        Assert.Equal(2, dataFiles.GetDataFilesCount("$DbName$"))
        Assert.Equal(1, dataFiles.GetDataFilesCountInSameDB("$DbName$"))
        ' fil_name was never set, so the row keeps its default name. The refusal shows that this
        ' default clashes with the existing "$DbName$" file in the same database.
        Assert.False(dataFiles.Save())
        Assert.Equal({"A data file with the same wildcard structure already exists for this database."}, Messages(dataFiles))

        dataFiles.fil_name = "Shared"
        SaveOrFail(dataFiles)
        dataFiles.NewRow()
        dataFiles.fil_fg_pk = New DBEFileGroupsBO().GetDefaultFileGroup(second.db_pk)
        dataFiles.fil_name = "Shared"
        ' "Shared" now exists under the first database, so the same name under the second database
        ' breaks the rule for the whole profile rather than the rule for one database.
        Assert.False(dataFiles.Save())
        Assert.Equal({"A data file with this name already exists in the profile."}, Messages(dataFiles))
        dataFiles.fil_name = "1 file"
        Assert.False(dataFiles.Save())
        Assert.Equal({"The data file name cannot contain spaces or begin with a numeric value."}, Messages(dataFiles))

        ' Skipping the rules lets the "1 file" name save despite the format rule.
        dataFiles.SkipRulesCheck = True
        SaveOrFail(dataFiles)
    End Sub

End Class
