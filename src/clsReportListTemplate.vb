' Wraps the report list template workbook. It opens the book, finds sheet names listed in its
' config sheet, and reads or writes the special colour-change settings and the key/other control
' marks. OpenReportListTemplate must run first, since it loads clsRcmConfig from the Version
' sheet, and GetConfig returns empty strings until then. Sheet names, the colour-change text and
' the control marks are read from cells on first use and kept in fields. The setters write the
' cell and then update or clear that cached copy, so the getters stay in step. Opening also parses
' the colour-change text into the column list that IsChangeColorColumn checks.
Imports System.Drawing

Partial Public Class clsReportListTemplate
    Inherits clsExcelBook
    ''' <summary>
    ''' Fixed sheet names inside the template, returned unchanged by the matching getters below.
    ''' </summary>
    Private _ConfigSheet As String = "ConfigSheet"
    Private _ConfigItem As String = "ConfigItem"
    Private _CONFIG_ITEM_RCM As String = "ConfigItemRC"
    Private _VersionSheetName As String = "Version"
    Private _Version As String
    Private _SpecialColorChangeCellPoint As Point = New Point()
    ''' <summary>
    ''' Column numbers whose cells get the special colour. It is filled from the colour-change text
    ''' when the template opens and replaced by SetSpecialColorChangeTargetColumn.
    ''' </summary>
    Private _CHANGE_COLOR_COLUMN_INDEXES As ArrayList = New ArrayList()
    ''' <summary>
    ''' Cached colour-change text from the config sheet. Nothing and empty both mean it has not been
    ''' read yet, so starting it empty forces the first read.
    ''' </summary>
    Private _SPECIAL_COLOR_CHANGE As String = ""
    Private _RCM_CONFIG As clsRcmConfig
    Private _PATH As String
    ''' <summary>
    ''' Cached key and other control marks parsed from the expression cell. Both must be empty for
    ''' zGetRCControlExpression to read the cell again.
    ''' </summary>
    Private _RC_KEY_CONTROL_EXPRESSION As String
    Private _RC_OTHER_CONTROL_EXPRESSION As String
    ''' <summary>
    ''' Placeholder marks in the default expression, which SetRCControlExpression replaces with the
    ''' chosen marks.
    ''' </summary>
    Private _RC_KEY_CONTROL_EXP_DEFAULT As String = "◎"
    Private _RC_OTHER_CONTROL_EXP_DEFAULT As String = "○"

    ''' <summary>
    ''' Password used to unprotect and then protect the expression sheet again around the write in
    ''' SetRCControlExpression.
    ''' </summary>
    Public Const _SHEET_PROTECT_PWD As String = "\\root"

    Private _REPORTLIST_SHEET_NAME As String
    Private _REPORTLISTCTRL_SHEET_NAME As String
    Private _COVER_SHEET_NAME As String
    ''' <summary>
    ''' Looks the name up once through zGetSheetNameCommonProcess using this sheet's flag text and
    ''' keeps it. An empty result is looked up again on the next call; the two getters below work
    ''' the same way.
    ''' </summary>
    Public Function GetReportListCtrlSheetName() As String
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)
        If isNothingOrEmpty(Me._REPORTLISTCTRL_SHEET_NAME) Then
            Me._REPORTLISTCTRL_SHEET_NAME = zGetSheetNameCommonProcess(GetMessage("clsReportListTemplate_specialFlagReportListCtrl"))
        End If
        clsLogger.getInstance.WritLog(clsLogger.logMode._end)
        Return _REPORTLISTCTRL_SHEET_NAME
    End Function
    Public Function GetCoverSheetName() As String
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)
        If isNothingOrEmpty(Me._COVER_SHEET_NAME) Then
            Me._COVER_SHEET_NAME = zGetSheetNameCommonProcess(GetMessage("clsReportListTemplate_specialFlagCover"))
        End If
        clsLogger.getInstance.WritLog(clsLogger.logMode._end)
        Return _COVER_SHEET_NAME
    End Function
    Public Function GetReportListSheetName() As String
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)
        If isNothingOrEmpty(Me._REPORTLIST_SHEET_NAME) Then
            Me._REPORTLIST_SHEET_NAME = zGetSheetNameCommonProcess(GetMessage("clsReportListTemplate_specialFlagReportList"))
        End If
        clsLogger.getInstance.WritLog(clsLogger.logMode._end)
        Return _REPORTLIST_SHEET_NAME
    End Function
    Public Function GetConfigItemRCSheetName() As String
        Return _CONFIG_ITEM_RCM
    End Function
    ''' <summary>
    ''' Finds a sheet name in the config sheet's table. The column comes from the sheet-name header,
    ''' searched from cell (1,1), and the row from the row whose flag column holds
    ''' p_str_specialFlagName. The name is the cell where that row and column cross.
    ''' </summary>
    Private Function zGetSheetNameCommonProcess(ByVal p_str_specialFlagName As String) As String
        Dim SHEETNAME_POSITION_CONFIG As Point = HorizontalDirectionPointSearch(_ConfigSheet, 1, 1, GetMessage("clsReportListTemplate_sheetName"))
        Dim SPECIALFLAG_POSITION_CONFIG As Point = SearchColumnDataPoint(_ConfigSheet, GetMessage("clsReportListTemplate_specialFlag"), p_str_specialFlagName, 1)
        Dim retSheetName As String = GetCellStringValue(_ConfigSheet, SPECIALFLAG_POSITION_CONFIG.Y, SHEETNAME_POSITION_CONFIG.X)
        Return retSheetName
    End Function
    Public Function GetVersionSheetName() As String
        Return _VersionSheetName
    End Function
    Public Function GetPath() As String
        Return Me._PATH
    End Function
    Public Function GetConfigSheetName() As String
        Return _ConfigSheet
    End Function

    Public Function GetConfigItemSheetName() As String
        Return _ConfigItem
    End Function
    ''' <summary>
    ''' An empty path means the default template path from GetReportListTemplatePath. The config
    ''' must be built after Open, because it reads the version from the opened book. It must also be
    ''' built before zSetChangeColorColumn, which reads its markers through GetConfig. _PATH is set
    ''' last, so if Open or the parse throws, GetPath still returns the earlier path.
    ''' </summary>
    Public Sub OpenReportListTemplate(Optional ByVal p_str_path As String = "", Optional ByVal p_bl_setLangSetting As Boolean = True)
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)

        Dim readPath As String
        If p_str_path = "" Then
            readPath = GetReportListTemplatePath()
        Else
            readPath = p_str_path
        End If
        Me.Open(readPath, False, False, p_bl_setLangSetting)
        _RCM_CONFIG = New clsRcmConfig(GetVersion)
        ' The colour columns are parsed only when the config holds at least one entry.
        If Not _RCM_CONFIG.GetCount = 0 Then
            zSetChangeColorColumn()
        End If
        _PATH = readPath
        clsLogger.getInstance.WritLog(clsLogger.logMode._end)
    End Sub
    ''' <summary>
    ''' Returns String.Empty instead of failing when no template has been opened. Length checks such
    ''' as the one in GetSpecialColorChangeAdjust then treat the setting as missing.
    ''' </summary>
    Public Function GetConfig(p_str_key As String) As String
        Dim retstr As String
        If Not Me._RCM_CONFIG Is Nothing Then
            retstr = Me._RCM_CONFIG.GetSettingInfo(p_str_key)
        Else
            retstr = String.Empty
        End If
        Return retstr
    End Function
    Public Function GetConfig() As clsRcmConfig
        Return Me._RCM_CONFIG
    End Function
    Friend Function ExistVersionSheet() As Boolean
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)
        Dim ret As Boolean = Me.ExistSheet(_VersionSheetName)
        clsLogger.getInstance.WritLog(clsLogger.logMode._end)
        Return ret
    End Function

    ''' <summary>
    ''' Reads the version text from the Version sheet at the row and column stored as numbers in the
    ''' message resources; CInt throws if those entries are not numeric.
    ''' </summary>
    Friend Function GetVersion() As String
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)
        Dim positionX As Integer = CInt(GetMessage("clsReportListTemplate_versionPositionX"))
        Dim positionY As Integer = CInt(GetMessage("clsReportListTemplate_versionPositionY"))
        Dim versionText As String
        If Me._Version Is Nothing Then
            versionText = Me.GetCellStringValue(Me._VersionSheetName, positionY, positionX)
        End If
        clsLogger.getInstance.WritLog(clsLogger.logMode._end)
        Return versionText
    End Function
    ''' <summary>
    ''' Returns the colour-change text, reading the cell found by zGetSpecialColorPoint only when
    ''' the cached copy is Nothing or empty. A blank cell is therefore read again on every call.
    ''' </summary>
    Public Function GetSpecialColorChangeData() As String
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)
        Dim retPoint As Point
        Dim retStr As String
        If Me._SPECIAL_COLOR_CHANGE Is Nothing Then 'フィールド変数項目が未設定の場合
            retPoint = zGetSpecialColorPoint()
            retStr = Me.GetCellStringValue(_ConfigSheet, retPoint.Y, retPoint.X)
            Me._SPECIAL_COLOR_CHANGE = retStr
        ElseIf Me._SPECIAL_COLOR_CHANGE.Equals(String.Empty) Then
            'フィールド変数項目が未設定の場合
            retPoint = zGetSpecialColorPoint()
            retStr = Me.GetCellStringValue(_ConfigSheet, retPoint.Y, retPoint.X)
            Me._SPECIAL_COLOR_CHANGE = retStr
        Else
            retStr = Me._SPECIAL_COLOR_CHANGE
        End If
        clsLogger.getInstance.WritLog(clsLogger.logMode._end)
        GetSpecialColorChangeData = retStr
    End Function

    ''' <summary>
    ''' Gets the control start offset. The text GetInnerString returns between the before and after
    ''' characters of the colour-change data must be all digits and fit an Integer. If it returns
    ''' "3", the result is 3. Every failure sets a message, which is thrown as
    ''' clsRcmInvalidSettingException at the end.
    ''' </summary>
    Public Function GetSpecialColorChangeAdjust() As Integer
        Dim controlStartNumber As Integer
        Dim afterControlStartCharValue As String
        Dim beforeControlStartCharValue As String
        Dim afterControlStartChar As Char
        Dim beforeControlStartChar As Char
        Dim result As String = ""
        Dim checkNumericString As String = ""
        Dim resultStr As String

        resultStr = GetSpecialColorChangeData()
        beforeControlStartCharValue = GetConfig("frmRCMCustomize_beforeControlStartChar")
        afterControlStartCharValue = GetConfig("frmRCMCustomize_afterControlStartChar")
        ' Each marker setting must be exactly one character, since it is turned into a Char. An
        ' empty value from a config that was never loaded fails here as well.
        If beforeControlStartCharValue.Length <> 1 Or afterControlStartCharValue.Length <> 1 Then
            result = GetMessage("clsReportListTemplate_canNotGetControlstartPosition")
        Else
            beforeControlStartChar = CChar(beforeControlStartCharValue)
            afterControlStartChar = CChar(afterControlStartCharValue)
            checkNumericString = GetInnerString(resultStr, beforeControlStartChar, afterControlStartChar)
            If IsOnlyNumber(checkNumericString) Then
                ' IsOnlyNumber accepts long runs of digits, so Parse can still overflow, for
                ' example on "99999999999". Both parse errors give the same message.
                Try
                    controlStartNumber = Int32.Parse(checkNumericString)
                Catch formatException As FormatException
                    clsLogger.getInstance.WritLog(formatException.ToString, clsLogger.logMode._error)
                    result = GetMessage("clsReportListTemplate_invalidControlstartPosition")
                Catch overFlowException As OverflowException
                    clsLogger.getInstance.WritLog(overFlowException.ToString, clsLogger.logMode._error)
                    result = GetMessage("clsReportListTemplate_invalidControlstartPosition")
                End Try
            Else
                result = GetMessage("clsReportListTemplate_invalidControlstartPosition")
            End If
        End If

        If Not result.Equals(String.Empty) Then
            Throw New clsRcmInvalidSettingException(result)
        End If
        clsLogger.getInstance.WritLog(clsLogger.logMode._end)
        Return controlStartNumber
    End Function

    ''' <summary>
    ''' Rewrites the column list inside the colour-change text. The given columns are shifted,
    ''' joined with commas and wrapped in the start and end markers. That replaces the markers and
    ''' old list in the text, which is then written back to the config sheet. With an empty list,
    ''' the markers end up with nothing between them.
    ''' </summary>
    Public Sub SetSpecialColorChangeTargetColumn(ByRef p_arr_changeColumns As ArrayList)
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)
        Dim controlStart As Char
        Dim controlEnd As Char
        Dim innerControl As String

        Dim replaceData As String
        Dim resultStr As String

        Dim controlNumberCol As ArrayList
        Dim adjustedColumns As New ArrayList
        Dim index As Integer

        controlNumberCol = p_arr_changeColumns

        resultStr = GetSpecialColorChangeData()
        replaceData = Nothing 'initialize
        innerControl = Nothing 'initialize
        For index = 0 To controlNumberCol.Count - 1 'Set numeric data through ','
            ' Each column number is shifted by the adjustment minus one before it is appended. For
            ' example, columns 2 and 5 with an adjustment of 3 give "4,7".
            adjustedColumns.Add(CInt(controlNumberCol(index)) + GetSpecialColorChangeAdjust() - 1)
            replaceData = replaceData & adjustedColumns(index)
            If Not index = controlNumberCol.Count - 1 Then
                replaceData = replaceData & ","
            End If
        Next

        controlStart = CChar(GetConfig("clsReportListTemplate_specialColorChangeColumnStart"))
        controlEnd = CChar(GetConfig("clsReportListTemplate_specialColorChangeColumnEnd"))
        ' The old list is taken from the current text and wrapped in the same markers, so Replace
        ' swaps the whole bracketed section and leaves the rest of the text as it was.
        innerControl = GetInnerString(resultStr, controlStart, controlEnd)
        replaceData = controlStart & replaceData & controlEnd
        innerControl = controlStart & innerControl & controlEnd
        resultStr = resultStr.Replace(innerControl, replaceData)

        ' The cache keeps the adjusted numbers, as written to the sheet and read back on opening.
        Me._CHANGE_COLOR_COLUMN_INDEXES = adjustedColumns

        SetSpecialColorChangeData(resultStr)
        clsLogger.getInstance.WritLog(clsLogger.logMode._end)
    End Sub

    ''' <summary>
    ''' Updates the cached copy before writing the cell, so GetSpecialColorChangeData returns the
    ''' new text without reading the sheet again.
    ''' </summary>
    Public Sub SetSpecialColorChangeData(ByVal p_str_value As String)
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)
        Dim retPoint As Drawing.Point
        retPoint = zGetSpecialColorPoint()
        Me._SPECIAL_COLOR_CHANGE = p_str_value
        Me.SetCellStringValue(_ConfigSheet, retPoint.Y, retPoint.X, p_str_value)
        clsLogger.getInstance.WritLog(clsLogger.logMode._end)
    End Sub

    ''' <summary>
    ''' Searches the cached column list item by item. An empty list returns False for every column.
    ''' </summary>
    Public Function IsChangeColorColumn(ByVal p_int_columnNo As Integer) As Boolean
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)
        Dim ret As Boolean = False
        Dim index As Integer
        Dim targetDataArr As ArrayList
        targetDataArr = Me._CHANGE_COLOR_COLUMN_INDEXES
        For index = 0 To targetDataArr.Count - 1
            If CInt(targetDataArr(index)) = p_int_columnNo Then
                ret = True
                Exit For
            End If
        Next
        clsLogger.getInstance.WritLog(clsLogger.logMode._end)
        Return ret
    End Function

    Public Function GetRCKeyControlExpression() As String
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)
        Dim ret As String = Me.zGetRCControlExpression(RC_CONTROL_EXPRESSION.KEY_CONTROL)
        clsLogger.getInstance.WritLog(clsLogger.logMode._end)
        Return ret
    End Function
    ''' <summary>
    ''' Parses both marks from one expression cell, whose sheet and position come from the config.
    ''' If the cell is blank, the configured default expression is used instead. The text must have
    ''' the form (Key=...,Other=...); for "(Key=◎,Other=○)" the key mark is "◎" and the other mark
    ''' "○". The marks stay cached until SetRCControlExpression clears them, and an empty mark comes
    ''' back as "".
    ''' </summary>
    Private Function zGetRCControlExpression(p_enum_CtrlExpress As RC_CONTROL_EXPRESSION) As String
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)

        Dim positionSheet As String
        Dim positionX As Integer
        Dim positionY As Integer
        Dim expression As String
        Dim keyCtrlExpression As String
        Dim otherCtrlExpression As String

        If (isNothingOrEmpty(Me._RC_KEY_CONTROL_EXPRESSION) And isNothingOrEmpty(Me._RC_OTHER_CONTROL_EXPRESSION)) Then

            positionSheet = Me.GetConfig("frmRCMCustomize_controlExpressionPositionSheet")
            positionX = CInt(Me.GetConfig("frmRCMCustomize_controlExpressionPositionX"))
            positionY = CInt(Me.GetConfig("frmRCMCustomize_controlExpressionPositionY"))
            expression = Me.GetCellStringValue(positionSheet, positionY, positionX)
            If (isNothingOrEmpty(expression)) Then
                expression = Me.GetConfig("frmRCMCustomize_controlDefaultExpression")
            End If

            ' The other mark runs from after the last "Other=" to the last ")". The key mark runs
            ' from after "(Key=" to ",Other=". Substring throws if either pair is missing or out
            ' of order.
            otherCtrlExpression = expression.Substring(expression.LastIndexOf("Other=") + Len("Other="), expression.LastIndexOf(")") - (expression.LastIndexOf("Other=") + Len("Other=")))
            keyCtrlExpression = expression.Substring(expression.IndexOf("(Key=") + Len("(Key="), expression.IndexOf(",Other=") - (expression.IndexOf("(Key=") + Len("(Key=")))

            Me._RC_KEY_CONTROL_EXPRESSION = keyCtrlExpression
            Me._RC_OTHER_CONTROL_EXPRESSION = otherCtrlExpression
        End If

        If p_enum_CtrlExpress = RC_CONTROL_EXPRESSION.KEY_CONTROL Then
            zGetRCControlExpression = Me._RC_KEY_CONTROL_EXPRESSION
        Else
            zGetRCControlExpression = Me._RC_OTHER_CONTROL_EXPRESSION
        End If

        If isNothingOrEmpty(zGetRCControlExpression) Then
            zGetRCControlExpression = ""
        End If
        clsLogger.getInstance.WritLog(clsLogger.logMode._end)
        Return zGetRCControlExpression
    End Function

    Public Function GetRCOtherControlExpression() As String
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)
        Dim ret As String = Me.zGetRCControlExpression(RC_CONTROL_EXPRESSION.OTHER_CONTROL)
        clsLogger.getInstance.WritLog(clsLogger.logMode._end)
        Return ret
    End Function
    ''' <summary>
    ''' Builds the new expression from the default expression, not from the current cell. The part
    ''' before the first comma has its default key mark replaced, and the rest has its default other
    ''' mark replaced. With default "(Key=◎,Other=○)" and marks "A" and "B", the cell gets
    ''' "(Key=A,Other=B)".
    ''' </summary>
    Public Sub SetRCControlExpression(ByVal p_str_keyCtlExpression As String, ByVal p_str_otherCtlExpression As String)
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)
        Dim positionSheet As String
        Dim positionX As Integer
        Dim positionY As Integer
        Dim defaultExpression As String
        Dim changedExpression As String
        Dim tmpExp As String

        positionSheet = Me.GetConfig("frmRCMCustomize_controlExpressionPositionSheet")
        positionX = CInt(Me.GetConfig("frmRCMCustomize_controlExpressionPositionX"))
        positionY = CInt(Me.GetConfig("frmRCMCustomize_controlExpressionPositionY"))
        defaultExpression = Me.GetConfig("frmRCMCustomize_controlDefaultExpression")

        ' Splitting at the comma keeps the key part's Replace from touching the other mark, and
        ' the other way round.
        tmpExp = defaultExpression.Substring(0, defaultExpression.IndexOf(","))
        changedExpression = tmpExp.Replace(Me._RC_KEY_CONTROL_EXP_DEFAULT, p_str_keyCtlExpression)
        tmpExp = defaultExpression.Substring(defaultExpression.IndexOf(","), defaultExpression.Length - defaultExpression.IndexOf(","))
        tmpExp = tmpExp.Replace(Me._RC_OTHER_CONTROL_EXP_DEFAULT, p_str_otherCtlExpression)
        changedExpression = changedExpression & tmpExp

        ' The sheet is unprotected only for this single write and protected again right after it.
        Me.SheetUnprotect(positionSheet, _SHEET_PROTECT_PWD)
        Me.SetCellStringValue(positionSheet, positionY, positionX, changedExpression)
        Me.SheetProtect(positionSheet, _SHEET_PROTECT_PWD)
        ' The cached marks are dropped, so the getters read the new expression.
        Me._RC_KEY_CONTROL_EXPRESSION = Nothing
        Me._RC_OTHER_CONTROL_EXPRESSION = Nothing

        clsLogger.getInstance.WritLog(clsLogger.logMode._end)
    End Sub

    ''' <summary>
    ''' Parses the colour-change text into _CHANGE_COLOR_COLUMN_INDEXES. Empty text is accepted.
    ''' Otherwise the text must contain the flag name and both markers, with at least one all-digit
    ''' entry between them, or clsRcmInvalidSettingException is thrown. For example, with markers
    ''' "(" and ")", delimiter "," and text holding "(2,5)", columns 2 and 5 are added.
    ''' </summary>
    Private Sub zSetChangeColorColumn()
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)
        Dim changeColorColumnNumberString As String
        Dim controlEnd As String
        Dim controlStart As String
        Dim changeControlDelimiter As String
        Dim targetData As String
        Dim changeFlagName As String

        Dim errorFlag As Boolean = True
        Dim controlEndIndex As Integer
        Dim controlStartIndex As Integer
        Dim changeFlagIndex As Integer
        Dim controlNumberArr As String()
        Dim iterator As System.Collections.IEnumerator
        Dim controlnumber As String

        controlStart = GetConfig("clsReportListTemplate_specialColorChangeColumnStart")
        controlEnd = GetConfig("clsReportListTemplate_specialColorChangeColumnEnd")
        changeControlDelimiter = GetConfig("clsReportListTemplate_specialColorChangeColumnDelimiter")
        changeFlagName = GetConfig("clsReportListTemplate_specialColorChange")
        targetData = GetSpecialColorChangeData()

        ' In VB, comparing a String with Nothing treats Nothing as empty, so empty text also takes
        ' the Else branch and counts as valid.
        If targetData <> Nothing Then
            changeFlagIndex = targetData.IndexOf(changeFlagName)
            If changeFlagIndex >= 0 Then
                controlStartIndex = targetData.IndexOf(controlStart)
                controlEndIndex = targetData.IndexOf(controlEnd)
                If Not controlStartIndex = -1 And Not controlEndIndex = -1 Then '条件：Array("○","○")　手動で壊した場合、取得ミスを防ぐ為
                    ' The list starts one character after the start marker, so the marker is taken
                    ' to be one character long. Entries that are not all digits are skipped.
                    changeColorColumnNumberString = targetData.Substring(controlStartIndex + 1, controlEndIndex - (controlStartIndex + 1))
                    controlNumberArr = changeColorColumnNumberString.Split(changeControlDelimiter.ToCharArray)
                    iterator = controlNumberArr.GetEnumerator
                    While iterator.MoveNext
                        controlnumber = iterator.Current
                        If IsOnlyNumber(controlnumber) Then
                            Me._CHANGE_COLOR_COLUMN_INDEXES.Add(CInt(controlnumber))
                            errorFlag = False
                        End If
                    End While
                End If
            End If
        Else
            errorFlag = False
        End If

        If errorFlag Then
            Throw New clsRcmInvalidSettingException(GetMessage("clsReportListTemplate_changeColorSettingInvalid"))
        End If
        clsLogger.getInstance.WritLog(clsLogger.logMode._end)
    End Sub
    ''' <summary>
    ''' Selects which of the two cached marks zGetRCControlExpression returns.
    ''' </summary>
    Private Enum RC_CONTROL_EXPRESSION
        KEY_CONTROL = 0
        OTHER_CONTROL = 1
    End Enum
End Class
