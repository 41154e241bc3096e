''' <summary>
''' Profiles.
''' </summary>
Public Class ProfileTests

    <Fact>
    Public Sub NewProfileGetsDefaultsAndIsSavedAndReadBack()
        Dim profile As New DBEProfileBO
        profile.NewRow()
        ' A new profile row starts at version 1, with both flags on and PackageCompression at -1.
        Assert.Equal(1, profile.dbe_profileversion)
        Assert.True(profile.dbe_omitdeptypes)
        Assert.True(profile.dbe_allownulldefault)
        Assert.Equal(-1, CInt(profile.dbe_PackageCompression))
        ' The title is unique because a repeated title is refused, as the next test shows. The
        ' temp folder exists, which keeps the package folder rule satisfied.
        Dim title As String = Unique("Profile")
        profile.dbe_title = title
        profile.dbe_desc = "Description"
        profile.dbe_packagelocation = IO.Path.GetTempPath()
        profile.dbe_packagename = "package"
        SaveOrFail(profile)

        Dim all As New DBEProfileBO
        all.GetAll()
        Assert.Contains(all.GetEnumerable(), Function(p) CType(p, DBEProfileBO).dbe_title = title)
    End Sub

    <Fact>
    Public Sub SaveRefusesMissingFieldsDuplicateTitleLowVersionAndMissingFolder()
        Dim blank As New DBEProfileBO
        blank.NewRow()
        Assert.False(blank.Save())
        ' Only the first four broken rules are pinned: the four required text fields, in this
        ' order.
        Assert.Equal({"dbe_title", "dbe_desc", "dbe_packagelocation", "dbe_packagename"}, blank.BrokenRules.Select(Function(r) r.FieldName).Take(4).ToArray())

        Dim existing As DBEProfileBO = NewProfile()
        Dim copy As New DBEProfileBO
        copy.NewRow()
        copy.dbe_title = existing.dbe_title
        copy.dbe_desc = "Description"
        copy.dbe_packagename = "package"
        copy.dbe_packagelocation = IO.Path.Combine(IO.Path.GetTempPath(), Unique("missing"))
        ' Version 0, the copied title and a folder that was never created give three messages, in
        ' the order title, version, folder.
        copy.dbe_profileversion = 0
        Assert.False(copy.Save())
        Assert.Equal({"A profile with this name already exists.", "The profile version must be greater than zero.", "The specified package output folder is invalid."}, Messages(copy))

        ' Saving the stored row again does not count its own title.
        existing.dbe_desc = "Changed"
        SaveOrFail(existing)
        Assert.Equal(0, existing.GetTitleCount())
    End Sub

    <Fact>
    Public Sub CategoriesAreListedDistinctAndProfilesByCategoryThenTitle()
        Dim category As String = Unique("Cat")
        Dim second As DBEProfileBO = NewProfile(category)
        Dim first As DBEProfileBO = NewProfile(category)
        ' Orders the pair by ordinal title comparison, so the expected list does not depend on
        ' which profile was created first.
        If String.CompareOrdinal(first.dbe_title, second.dbe_title) > 0 Then
            Dim swap As DBEProfileBO = first : first = second : second = swap
        End If

        Dim profiles As New DBEProfileBO
        profiles.FillAllByCategory()
        ' Filtering on the unique category keeps profiles made by other tests out of the list.
        Dim titles As List(Of String) = profiles.GetEnumerable().Cast(Of DBEProfileBO)().Where(Function(p) p.dbe_Category = category).Select(Function(p) p.dbe_title).ToList()
        Assert.Equal({first.dbe_title, second.dbe_title}, titles)

        profiles.FillWithDistinctCategories()
        ' Two profiles share the category, yet the distinct list holds a single row for it.
        Assert.Single(profiles.CurrentDataTable.Select("dbe_Category = '" & category & "'"))
    End Sub

End Class
