''' <summary>
''' These tests build one output description for the "RCM" sheet with four columns, then check its
''' lookups, duplicate detection and last output column. Each search matches only its own field:
''' sort number 1 finds Risk, column number 6 finds Owner, output number 3 finds Note, and numbers
''' no column has give Nothing. Control and Owner share output order 2 and sort priority 2, so each
''' duplicate list holds those two columns. Changing Owner to sort "x" and output "4" empties both
''' lists, so a non-numeric sort priority is not compared.
''' </summary>
Public Class RCMOutputInfoTest
    Public Sub New()
        SetUpAsMain()
    End Sub

    ''' <summary>
    ''' Columns: default order, name, column order, sort priority, output order.
    ''' </summary>
    Private Function zOutputInfo() As clsRCMOutputInfo
        ' Note's sort priority "-" is not a number, so only Control and Owner clash on sort
        ' priority.
        Dim l_info As New clsRCMOutputInfo("RCM")
        l_info.Add(New clsRCMOutputColumnInfo("3", "Risk", "3", "1", "1"))
        l_info.Add(New clsRCMOutputColumnInfo("4", "Control", "4", "2", "2"))
        l_info.Add(New clsRCMOutputColumnInfo("5", "Owner", "6", "2", "2"))
        l_info.Add(New clsRCMOutputColumnInfo("6", "Note", "5", "-", "3"))
        l_info.SetRCMConfig(New clsRcmConfig("1.0"))
        l_info.SetColumnCount(4)
        Return l_info
    End Function

    <Fact>
    Public Sub SearchesFindByTheirOwnNumber()
        Dim l_info As clsRCMOutputInfo = zOutputInfo()
        Assert.Equal("Risk", l_info.SearchBySortNumber(1).GetItemName())
        Assert.Equal("Owner", l_info.SearchByColumnNumber(6).GetItemName())
        Assert.Equal("Note", l_info.SearchByOutputNumber(3).GetItemName())
        Assert.Null(l_info.SearchBySortNumber(3))
        Assert.Null(l_info.SearchByColumnNumber(7))
        Assert.Equal({3, 6}, {l_info.GetStartColumn(), l_info.GetEndColumn()})
    End Sub

    <Fact>
    Public Sub DuplicateOutputAndSortOrdersAreListed()
        Dim l_info As clsRCMOutputInfo = zOutputInfo()
        Dim l_names As New List(Of String)
        For Each l_column As clsRCMOutputColumnInfo In l_info.GetColumnOrderDuplicateInfos()
            l_names.Add(l_column.GetItemName())
        Next
        l_names.Sort()
        Assert.Equal({"Control", "Owner"}, l_names)
        Assert.Equal(2, l_info.GetSortNumberDuplicateInfos().Count)
        l_info.Item("Owner").SetSortOrder("x")
        l_info.Item("Owner").SetOutputOrder("4")
        Assert.Empty(l_info.GetSortNumberDuplicateInfos())
        Assert.Empty(l_info.GetColumnOrderDuplicateInfos())
    End Sub

    <Fact>
    Public Sub LastOutputColumnFollowsTheSameDataHideRange()
        Dim l_info As clsRCMOutputInfo = zOutputInfo()
        ' The last output column is column count + start column - 1, so 4 + 3 - 1 = 6. The range
        ' "0:2" uses its upper bound 2 instead, giving 2 + 3 - 1 = 4. An empty bound falls back to
        ' the count, and "x" throws, but only when the count is read.
        Assert.Equal(4 + 3 - 1, l_info.GetMaxColumnCount())
        l_info.SetSameDataHideRange("0:2")
        Assert.Equal(2 + 3 - 1, l_info.GetMaxColumnCount())
        l_info.SetSameDataHideRange("0:")
        Assert.Equal(4 + 3 - 1, l_info.GetMaxColumnCount())
        l_info.SetSameDataHideRange("0:x")
        Assert.Throws(Of clsRcmInvalidSettingException)(Sub() l_info.GetMaxColumnCount())
    End Sub

    <Fact>
    Public Sub ColourSettingGroupComesFromConfig()
        ' The config is the same for both sheets, yet only "RCM" has a colour setting, so the
        ' answer depends on the sheet name.
        Assert.True(zOutputInfo().HasChangeColorSetting())
        Dim l_other As New clsRCMOutputInfo("Cover")
        l_other.SetRCMConfig(New clsRcmConfig("1.0"))
        Assert.False(l_other.HasChangeColorSetting())
    End Sub
End Class
