''' <summary>
''' These tests run the same read, change, save and reopen cycle as the RCM template, on the report
''' list template. Under the setting "SpecialColor(2)[2]", target column 3 is stored as 4, and
''' IsChangeColorColumn answers for 4, not 3. The reopened text is therefore "SpecialColor(2)[4]".
''' The control marks sheet refuses writes after saving, and a setting without a bracketed column
''' list is saved but makes reopening throw clsRcmInvalidSettingException.
''' </summary>
Public Class ReportListTemplateTest
    Public Sub New()
        SetUpAsMain()
    End Sub

    <Fact>
    Public Sub DefaultTemplateIsReadChangedAndSaved()
        Dim l_str_path As String = CopyOf("ReportListTemplate.xlsx")
        Dim l_reportList As New clsReportListTemplate
        l_reportList.OpenReportListTemplate(l_str_path)
        Assert.Equal("1.0", l_reportList.GetVersion())
        Assert.Equal({"ReportList", "ReportListCtrl", "Cover"},
                     {l_reportList.GetReportListSheetName(), l_reportList.GetReportListCtrlSheetName(), l_reportList.GetCoverSheetName()})
        Assert.Equal({"◎", "○"}, {l_reportList.GetRCKeyControlExpression(), l_reportList.GetRCOtherControlExpression()})
        Assert.True(l_reportList.IsChangeColorColumn(2) And Not l_reportList.IsChangeColorColumn(3))
        l_reportList.SetRCControlExpression("K", "O")
        l_reportList.SetSpecialColorChangeData("SpecialColor(2)[2]")
        l_reportList.SetSpecialColorChangeTargetColumn(New ArrayList({3}))
        ' The stored column is already 4 before saving, so the shift happens when the target
        ' columns are set.
        Assert.True(l_reportList.IsChangeColorColumn(4) And Not l_reportList.IsChangeColorColumn(3))
        l_reportList.save()
        l_reportList.Close()

        l_reportList = New clsReportListTemplate
        l_reportList.OpenReportListTemplate(l_str_path)
        Assert.Equal({"K", "O"}, {l_reportList.GetRCKeyControlExpression(), l_reportList.GetRCOtherControlExpression()})
        Assert.Equal("SpecialColor(2)[4]", l_reportList.GetSpecialColorChangeData())
        Assert.True(l_reportList.IsChangeColorColumn(4) And Not l_reportList.IsChangeColorColumn(3))
        ' ConfigItem is protected again after the marks change, so writing to it throws.
        Assert.ThrowsAny(Of Exception)(Sub() l_reportList.SetCellStringValue("ConfigItem", 2, 2, "x"))
        l_reportList.Close()
    End Sub

    <Fact>
    Public Sub ColourSettingWithoutColumnsIsRefused()
        Dim l_str_path As String = CopyOf("ReportListTemplate.xlsx")
        Dim l_reportList As New clsReportListTemplate
        l_reportList.OpenReportListTemplate(l_str_path)
        ' No bracket list is given at all; saving accepts this, and reopening refuses it.
        l_reportList.SetSpecialColorChangeData("SpecialColor(1)")
        l_reportList.save()
        l_reportList.Close()
        l_reportList = New clsReportListTemplate
        Try
            Assert.Throws(Of clsRcmInvalidSettingException)(Sub() l_reportList.OpenReportListTemplate(l_str_path))
        Finally
            l_reportList.Close()
        End Try
    End Sub
End Class
