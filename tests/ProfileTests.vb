Imports VelmeNex.StrataFrame.Business

''' <summary>
''' J1: profiles.
''' </summary>
Public Class ProfileTests

    <Fact>
    Public Sub NewProfileIsSavedAndReadBack()
        Dim profile As New DBEProfileBO
        profile.NewRow()
        Assert.Equal(1, profile.dbe_profileversion)
        Assert.True(profile.dbe_omitdeptypes)
        Assert.True(profile.dbe_allownulldefault)
        Assert.Equal(-1, CInt(profile.dbe_PackageCompression))
        Dim title As String = Unique("Profile")
        profile.dbe_title = title
        profile.dbe_desc = "Description"
        profile.dbe_packagelocation = IO.Path.GetTempPath()
        profile.dbe_packagename = "package"
        Assert.True(profile.Save(), String.Join("; ", profile.BrokenRules.Select(Function(r) r.Message)))
        Assert.True(profile.dbe_pk > 0)

        Dim all As New DBEProfileBO
        all.GetAll()
        Assert.Contains(all.CurrentDataTable.Rows.Cast(Of DataRow)(), Function(r) CStr(r("dbe_title")) = title)
    End Sub

    Private Shared Function Unique(ByVal Prefix As String) As String
        Return Prefix & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

End Class
