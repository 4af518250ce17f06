''' <summary>
''' These tests open copies of the RCM template, change its control marks and colour columns, then
''' save and reopen to check the changes persist. The colour setting "SpecialColor(n)[c,...]" holds
''' a parenthesised number, which GetSpecialColorChangeAdjust returns, and a column list. A
''' malformed setting can be saved, but reopening it with OpenRCMTemplate throws
''' clsRcmInvalidSettingException, and a bad number in parentheses is refused when it is read.
''' </summary>
Public Class RcmTemplateTest
    Public Sub New()
        SetUpAsMain()
    End Sub

    <Fact>
    Public Sub DefaultTemplateIsReadChangedAndSaved()
        Dim l_str_path As String = CopyOf("RCMTemplate.xlsx")
        Dim l_rcm As New clsRcmTemplate
        l_rcm.OpenRCMTemplate(l_str_path)
        Assert.Equal("1.0", l_rcm.GetVersion())
        Assert.Equal("(", l_rcm.GetConfig("frmRCMCustomize_beforeControlStartChar"))
        Assert.Equal({"RCM", "Cover", "Narratives", "RCMatrix"},
                     {l_rcm.GetRcmSheetName(), l_rcm.GetCoverSheetName(), l_rcm.GetNarrativesSheetName(), l_rcm.GetRCSheetName()})
        Assert.Equal({"◎", "○"}, {l_rcm.GetRCKeyControlExpression(), l_rcm.GetRCOtherControlExpression()})
        ' Columns 3 and 5 come from the template's "[3,5]" list.
        Assert.True(l_rcm.IsChangeColorColumn(3) And l_rcm.IsChangeColorColumn(5) And Not l_rcm.IsChangeColorColumn(4))
        l_rcm.SetRCControlExpression("K", "O")
        ' With "(1)", columns 2 and 4 are stored unchanged, and the saved text becomes
        ' "SpecialColor(1)[2,4]".
        l_rcm.SetSpecialColorChangeTargetColumn(New ArrayList({2, 4}))
        l_rcm.save()
        l_rcm.Close()

        l_rcm = New clsRcmTemplate
        l_rcm.OpenRCMTemplate(l_str_path)
        Assert.Equal({"K", "O"}, {l_rcm.GetRCKeyControlExpression(), l_rcm.GetRCOtherControlExpression()})
        Assert.Equal("SpecialColor(1)[2,4]", l_rcm.GetSpecialColorChangeData())
        Assert.True(l_rcm.IsChangeColorColumn(4) And Not l_rcm.IsChangeColorColumn(3))
        ' The control marks' sheet is protected again after the change.
        Assert.ThrowsAny(Of Exception)(Sub() l_rcm.SetCellStringValue("ConfigItem", 2, 2, "x"))
        l_rcm.Close()
    End Sub

    <Fact>
    Public Sub ColourSettingWithoutColumnsIsRefused()
        Dim l_str_path As String = CopyOf("RCMTemplate.xlsx")
        Dim l_rcm As New clsRcmTemplate
        l_rcm.OpenRCMTemplate(l_str_path)
        ' "[x]" is saved without complaint; the failure only shows when the file is reopened.
        l_rcm.SetSpecialColorChangeData("SpecialColor(1)[x]")
        l_rcm.save()
        l_rcm.Close()
        l_rcm = New clsRcmTemplate
        Try
            Assert.Throws(Of clsRcmInvalidSettingException)(Sub() l_rcm.OpenRCMTemplate(l_str_path))
        Finally
            l_rcm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ControlStartPositionMustBeDigits()
        Dim l_rcm As New clsRcmTemplate
        l_rcm.OpenRCMTemplate(CopyOf("RCMTemplate.xlsx"))
        Try
            ' "(1)" gives 1. "(x)" throws with the invalid control start position message, and
            ' text without parentheses also throws.
            Assert.Equal(1, l_rcm.GetSpecialColorChangeAdjust())
            l_rcm.SetSpecialColorChangeData("SpecialColor(x)[3]")
            Assert.Equal(GetMessage("clsRcmTemplate_invalidControlstartPosition"), Assert.Throws(Of clsRcmInvalidSettingException)(Sub() l_rcm.GetSpecialColorChangeAdjust()).Message)
            l_rcm.SetSpecialColorChangeData("SpecialColor[3]")
            Assert.Throws(Of clsRcmInvalidSettingException)(Sub() l_rcm.GetSpecialColorChangeAdjust())
        Finally
            l_rcm.Close()
        End Try
    End Sub
End Class
