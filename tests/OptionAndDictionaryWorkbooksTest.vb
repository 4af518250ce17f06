''' <summary>
''' The option control template, the maintenance option workbook and the risk dictionary.
''' </summary>
Public Class OptionAndDictionaryWorkbooksTest
    Public Sub New()
        SetUpAsMain()
    End Sub

    <Fact>
    Public Sub OptionControlTemplateIsRead()
        Dim l_optionControl As New clsOptionControlTemplate
        ' With no path, the template comes from its default location. Finally closes it even when
        ' an assert fails.
        l_optionControl.OpenOptionControlTemplate()
        Try
            Assert.True(l_optionControl.ExistVersionSheet())
            Assert.Equal("1.0", l_optionControl.GetVersion())
            Assert.True(l_optionControl.ExistSheet(l_optionControl.GetAssessmentReportSheetName()))
            Assert.True(l_optionControl.ExistSheet(l_optionControl.GetControlAssessmentSheetName()))
        Finally
            l_optionControl.Close()
        End Try
    End Sub

    <Fact>
    Public Sub MainWindowListsOptionControlWorkbookWithoutVersionSheet()
        ' Only a copy loses its Version sheet before the main window reads it.
        Dim l_str_path As String = CopyOf("SOxOptionControl.xlsm")
        Dim l_optionControl As New clsOptionControlTemplate
        l_optionControl.OpenOptionControlTemplate(l_str_path)
        l_optionControl.DeleteSheet("Version")
        l_optionControl.save()
        l_optionControl.Close()
        ' zReadOptionControlTemplate is private, so it is called by reflection on a new
        ' frmMainMenu. It returns one line per finding, separated by Environment.NewLine.
        Dim l_str_text As String = CStr(GetType(frmMainMenu).GetMethod("zReadOptionControlTemplate",
            Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(New frmMainMenu, {l_str_path}))
        ' A missing Version sheet is reported as False rather than stopping the read, and both
        ' sheet names are still listed.
        Assert.Equal({"Version sheet present: False", "Assessment report sheet: AssessmentReport",
                      "Control assessment sheet: ControlAssessment"}, l_str_text.Split({Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries))
    End Sub

    <Fact>
    Public Sub MainteOptionColourSettingIsReadAndChanged()
        Dim l_str_path As String = CopyOf("RCMTemplate.xlsx")
        ' The object takes the workbook path in its constructor and has to be closed before the
        ' file is opened again.
        Dim l_mainteOption As New clsMainteOptionExcelFormat(l_str_path)
        ' The setting text has a number in parentheses and a comma-separated column list in
        ' brackets. Setting it returns True, and the new text survives a save and reopen.
        Assert.Equal("SpecialColor(1)[3,5]", l_mainteOption.GetSpecialColorChangeData())
        Assert.True(l_mainteOption.SetSpecialColorChangeData("SpecialColor(2)[4]"))
        l_mainteOption.save()
        l_mainteOption.Close()
        l_mainteOption = New clsMainteOptionExcelFormat(l_str_path)
        Assert.Equal("SpecialColor(2)[4]", l_mainteOption.GetSpecialColorChangeData())
        l_mainteOption.Close()
    End Sub

    <Fact>
    Public Sub RiskDictionaryDefinitionsAreReadBothWays()
        Dim l_riskDictionary As New clsRiskDictionary
        ' The dictionary is read in place from the data folder beside the program, and this test
        ' never saves it.
        l_riskDictionary.openDictionary(IO.Path.Combine(Windows.Forms.Application.StartupPath, "data", "RiskDictionary.xlsx"))
        Try
            ' Both the start position and the column count are 3, read before any definitions are
            ' loaded.
            Assert.Equal({3, 3}, {l_riskDictionary.GetStartPosition(), l_riskDictionary.GetColumnCount()})
            ' Loading twice checks that a second load leaves the lookups below unchanged.
            l_riskDictionary.LoadColumnDefinition()
            l_riskDictionary.LoadColumnDefinition()
            ' "Control" is at column 3 and "Owner" at column 5. Column 4 has no name and gives
            ' Nothing, and "Owner2" is not found because names match whole.
            Assert.Equal(3, l_riskDictionary.getColNoByControlName("Control"))
            Assert.Equal("Owner", l_riskDictionary.GetControlNameByColNo(5))
            Assert.True(l_riskDictionary.existControl("Risk"))
            Assert.False(l_riskDictionary.existControl("Owner2"))
            Assert.Null(l_riskDictionary.GetControlNameByColNo(4))
        Finally
            l_riskDictionary.Close()
        End Try
    End Sub
End Class
