Imports System.Globalization

''' <summary>
''' The shared rules that the workbook classes rest on.
''' </summary>
Public Class CommonTest
    ''' <summary>
    ''' Every test instance first runs the same culture and logger setup as the program's Main,
    ''' because the helpers tested below read what that setup stores.
    ''' </summary>
    Public Sub New()
        SetUpAsMain()
    End Sub

    <Fact>
    Public Sub MessagesComeFromMessageXmlFilledWithArguments()
        ' GetMessage fills the message's placeholders with the trailing arguments. Passing Nothing
        ' gives the stored text ("2"), and passing no arguments leaves "{0}" as it is.
        Assert.Equal("Version: 1.0", GetMessage("frmMainMenu_version", "1.0"))
        Assert.Equal("2", GetMessage("clsRcmTemplate_versionPositionX", Nothing))
        Assert.Equal("Access to {0} is denied.", GetMessage("pathDenied"))
    End Sub

    <Fact>
    Public Sub TextChecks()
        ' Nothing and "" both count as empty, but a single space does not, so no trimming is done.
        Assert.True(isNothingOrEmpty(Nothing) And isNothingOrEmpty(""))
        Assert.False(isNothingOrEmpty(" "))
        ' Leading zeros are accepted. Nothing, empty text, letters, a minus sign, a decimal point
        ' and a trailing line feed are all refused, so only plain digit strings pass.
        Assert.True(IsOnlyNumber("0123"))
        For Each l_str_value As String In {Nothing, "", "12a", "-1", "1.5", "12" & vbLf}
            Assert.False(IsOnlyNumber(l_str_value), l_str_value)
        Next
        ' Every digit is kept in order and everything else is dropped: "Ver 1.0 (2)" gives 1, 0
        ' and 2, joined as "102". Text without digits gives "".
        Assert.Equal("102", ExtractNumber("Ver 1.0 (2)"))
        Assert.Equal("", ExtractNumber("none"))
        ' The result is the text between the first start mark and the first end mark after it, so
        ' "x(3)y)" gives "3". A missing start, a missing end, or an end only before the start
        ' gives "".
        Assert.Equal("3", GetInnerString("x(3)y)", "(", ")"))
        Assert.Equal("", GetInnerString("x3)y", "(", ")"))
        Assert.Equal("", GetInnerString("x(3y", "(", ")"))
        Assert.Equal("", GetInnerString(")x(3", "(", ")"))
    End Sub

    <Theory>
    <InlineData("ja-JP", True, False)>
    <InlineData("zh-TW", False, True)>
    <InlineData("en-US", False, False)>
    Public Sub LayoutFollowsTheUserInterfaceCulture(ByVal p_str_culture As String, ByVal p_bl_japanese As Boolean, ByVal p_bl_chinese As Boolean)
        ' The UI culture is put back before the asserts run. The layout flags must therefore have
        ' been fixed by SetDefaultLcid at the time of the call, not read from the current culture
        ' later.
        Dim l_ci_before As CultureInfo = Threading.Thread.CurrentThread.CurrentUICulture
        Try
            Threading.Thread.CurrentThread.CurrentUICulture = New CultureInfo(p_str_culture)
            SetDefaultLcid()
        Finally
            Threading.Thread.CurrentThread.CurrentUICulture = l_ci_before
        End Try
        ' Layout and edition queries agree: ja-JP is Japanese only, zh-TW is Chinese only, and
        ' en-US is neither.
        Assert.Equal({p_bl_japanese, p_bl_chinese}, {IsJapaneseLayout(), IsChineseLayout()})
        Assert.Equal({p_bl_japanese, p_bl_chinese}, {IsJapaneseEdition(), IsChineseEdition()})
        ' Running SetDefaultLcid again under the restored culture resets the stored flags for the
        ' tests that follow, which run one at a time.
        SetDefaultLcid()
    End Sub

    <Fact>
    Public Sub ConfigMatchesTheVersionByItsDigits()
        ' The version is matched by its digits, so "Ver.1.0" finds the same settings as "1.0". A
        ' version with no settings has a count of 0, and an unknown key gives String.Empty rather
        ' than an error.
        Assert.Equal(":", New clsRcmConfig("Ver.1.0").GetSettingInfo("frmRCMCustomize_samedataDisplayRangeDelimiter"))
        Assert.Equal(0, New clsRcmConfig("1.1").GetCount())
        Assert.Equal(String.Empty, New clsRcmConfig("1.0").GetSettingInfo("unknownKey"))
    End Sub
End Class
