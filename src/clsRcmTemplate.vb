' Wraps an opened RCM template workbook and reads and writes the settings kept in its config,
' version and control-expression cells. OpenRCMTemplate must run first. It opens the book, builds
' the clsRcmConfig from the version cell and, when that config has entries, parses the
' color-change column list that IsChangeColorColumn checks later. Most sheet names, the
' color-change text and the key and other control marks are read from cells on first request and
' cached in fields, and an empty cached value is looked up again. The setters write back to the
' cells and refresh or clear the matching cache, so later reads agree with the sheet.
Partial Public Class clsRcmTemplate
    Inherits clsExcelBook
    Private _ConfigSheet As String = "ConfigSheet"
    Private _ConfigItem As String = "ConfigItem"
    Private _CONFIG_ITEM_RCM As String = "ConfigItemRC"
    Private _VersionSheetName As String = "Version"
    Private _Version As String
    Private _SpecialColorChangeCellPoint As New Drawing.Point
    ''' <summary>
    ''' Holds the color-change column numbers, already shifted by the start adjustment.
    ''' zSetChangeColorColumn fills it on open, SetSpecialColorChangeTargetColumn replaces it, and
    ''' IsChangeColorColumn searches it.
    ''' </summary>
    Private _CHANGE_COLOR_COLUMN_INDEXES As New ArrayList
    ''' <summary>
    ''' Cache of the config-sheet text read by GetSpecialColorChangeData. An empty string here means
    ''' not yet read, so the cell is read again.
    ''' </summary>
    Private _SPECIAL_COLOR_CHANGE As String = ""

    ''' <summary>
    ''' Built in OpenRCMTemplate. While it is Nothing, GetConfig(key) returns an empty string for
    ''' every key.
    ''' </summary>
    Private _RCM_CONFIG As clsRcmConfig
    Private _PATH As String
    Private Enum RC_CONTROL_EXPRESSION
        KEY_CONTROL
        OTHER_CONTROL
    End Enum
    ''' <summary>
    ''' Cache of the key and other marks parsed from the control expression cell. Both must be empty
    ''' for zGetRCControlExpression to parse the cell again.
    ''' </summary>
    Private _RC_KEY_CONTROL_EXPRESSION As String
    Private _RC_OTHER_CONTROL_EXPRESSION As String
    ''' <summary>
    ''' Placeholder marks that SetRCControlExpression replaces in the default expression with the
    ''' caller's marks.
    ''' </summary>
    Private _RC_KEY_CONTROL_EXP_DEFAULT As String = "◎"
    Private _RC_OTHER_CONTROL_EXP_DEFAULT As String = "○"
    Public Const _SHEET_PROTECT_PWD As String = "\\root"
    ''' <summary>
    ''' Sheet names looked up from the config sheet on first request and then cached.
    ''' </summary>
    Private _RCM_SHEET_NAME As String
    Private _ACTIVITY_SHEET_NAME As String
    Private _COVER_SHEET_NAME As String
    Private _CROSS_MATRIX_SHEET_NAME As String
    Public Function GetRcmSheetName() As String
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)

        ' The name is looked up once and then cached. If the lookup gives an empty name, the next
        ' call looks again.
        If isNothingOrEmpty(_RCM_SHEET_NAME) Then
            _RCM_SHEET_NAME = zGetSheetNameCommonProcess( _
                GetMessage("clsRcmTemplate_specialFlagRCM"))
        End If
        clsLogger.getInstance.WritLog(clsLogger.logMode._end)
        Return _RCM_SHEET_NAME
    End Function
    Public Function GetCoverSheetName() As String
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)

        If isNothingOrEmpty(_COVER_SHEET_NAME) Then
            _COVER_SHEET_NAME = zGetSheetNameCommonProcess( _
                GetMessage("clsRcmTemplate_specialFlagCover"))
        End If
        clsLogger.getInstance.WritLog(clsLogger.logMode._end)
        Return _COVER_SHEET_NAME
    End Function
    Public Function GetNarrativesSheetName() As String
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)

        If isNothingOrEmpty(_ACTIVITY_SHEET_NAME) Then
            _ACTIVITY_SHEET_NAME = zGetSheetNameCommonProcess( _
                GetMessage("clsRcmTemplate_specialFlagaActivity"))
        End If
        clsLogger.getInstance.WritLog(clsLogger.logMode._end)
        Return _ACTIVITY_SHEET_NAME
    End Function

    Public Function GetRCSheetName() As String
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)

        ' Same lazy lookup as GetRcmSheetName, keyed by the RC special flag message.
        If isNothingOrEmpty(_CROSS_MATRIX_SHEET_NAME) Then
            _CROSS_MATRIX_SHEET_NAME = zGetSheetNameCommonProcess( _
                GetMessage("clsRcmTemplate_specialFlagRC"))
        End If
        clsLogger.getInstance.WritLog(clsLogger.logMode._end)
        Return _CROSS_MATRIX_SHEET_NAME
    End Function
    Public Function GetConfigItemRCSheetName() As String
        Return _CONFIG_ITEM_RCM
    End Function

    Private Function zGetSheetNameCommonProcess(ByVal p_str_specialFlagName As String) As String
        ' Only the X of the header point and the Y of the flag point are used. The name is
        ' therefore read where the sheet-name column, found along row 1, crosses the row whose
        ' special-flag cell holds the given flag.
        Dim configSheetColumnNameStart As Drawing.Point = _
            HorizontalDirectionPointSearch(_ConfigSheet, 1, 1, GetMessage("clsRcmTemplate_sheetName"))
        Dim sheetStartRowNo As Drawing.Point = _
            SearchColumnDataPoint(_ConfigSheet, _
                           GetMessage("clsRcmTemplate_specialFlag"), p_str_specialFlagName, 1)
        Dim sheetname As String = GetCellStringValue(_ConfigSheet, sheetStartRowNo.Y, configSheetColumnNameStart.X)
        Return sheetname
    End Function
    Public Function GetVersionSheetName() As String
        Return _VersionSheetName
    End Function
    Public Function GetPath() As String
        Return _PATH
    End Function
    Public Function GetConfigSheetName() As String
        Return _ConfigSheet
    End Function
    Public Function GetConfigItemSheetName() As String
        Return _ConfigItem
    End Function
    ''' <summary>
    ''' open 対象RCMtemplate
    ''' </summary>
    ''' <param name="p_str_path">default empty</param>
    Public Sub OpenRCMTemplate(Optional ByVal p_str_path As String = "", _
               Optional ByVal p_bl_setLangSetting As Boolean = True)

        clsLogger.getInstance.WritLog(clsLogger.logMode._start)

        Dim template_path As String

        ' An empty path falls back to GetRcmTemplatePath.
        If p_str_path = "" Then
            template_path = GetRcmTemplatePath()
        Else
            template_path = p_str_path
        End If

        ' The book must be open before the config is built, because GetVersion reads a cell from
        ' the Version sheet.
        Open(template_path, False, False, p_bl_setLangSetting)

        _RCM_CONFIG = New clsRcmConfig(GetVersion)

        ' zSetChangeColorColumn reads its markers and key through GetConfig, so it runs only when
        ' the config has entries.
        If Not _RCM_CONFIG.GetCount = 0 Then
            zSetChangeColorColumn()
        End If

        ' Set only after Open and the config steps have succeeded, so an exception from any of
        ' them leaves the earlier path in place.
        _PATH = template_path

        clsLogger.getInstance.WritLog(clsLogger.logMode._end)
    End Sub

    ''' <summary>
    ''' Config情報を返す。
    ''' </summary>
    ''' <param name="p_str_key">key</param>
    ''' <returns>指定key対応の設定値</returns>
    ''' <remarks>key はconfigシートで定義されてます。</remarks>
    Public Function GetConfig(ByVal p_str_key As String) As String
        Dim settingInfo As String
        ' Before OpenRCMTemplate there is no config, and every key yields an empty string.
        If _RCM_CONFIG IsNot Nothing Then
            settingInfo = _RCM_CONFIG.GetSettingInfo(p_str_key)
        Else
            settingInfo = String.Empty
        End If
        Return settingInfo
    End Function
    ''' <summary>
    ''' Returns Nothing until OpenRCMTemplate has run.
    ''' </summary>
    Public Function GetConfig() As clsRcmConfig

        Return _RCM_CONFIG
    End Function
    ''' <summary>
    ''' VERSIONシートが存在するか判定する
    ''' </summary>
    ''' <returns>true or false</returns>
    Friend Function ExistVersionSheet() As Boolean
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)

        Dim ret As Boolean = ExistSheet(_VersionSheetName)

        clsLogger.getInstance.WritLog(clsLogger.logMode._end)
        Return ret
    End Function
    ''' <summary>
    ''' RCM template Version を返す。
    ''' </summary>
    ''' <returns>RCM template Version </returns>
    Friend Function GetVersion() As String
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)

        ' バージョン取り出し
        Dim versionPositionX As Integer = _
            CInt(GetMessage("clsRcmTemplate_versionPositionX"))
        Dim versionPositionY As Integer = _
            CInt(GetMessage("clsRcmTemplate_versionPositionY"))
        Dim version As String
        If _Version Is Nothing Then
            version = GetCellStringValue(_VersionSheetName, versionPositionY, versionPositionX)
        End If

        clsLogger.getInstance.WritLog(clsLogger.logMode._end)
        Return version
    End Function
    Public Function GetSpecialColorChangeData() As String
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)
        Dim point As Drawing.Point
        Dim val As String
        ' Nothing and empty both trigger a read of the cell, so an empty cell is read again on
        ' every call. Any other value is served from the cache.
        If _SPECIAL_COLOR_CHANGE Is Nothing Then
            point = zGetSpecialColorPoint()
            val = GetCellStringValue(_ConfigSheet, point.Y, point.X)
            _SPECIAL_COLOR_CHANGE = val
        ElseIf _SPECIAL_COLOR_CHANGE.Equals(String.Empty) Then
            point = zGetSpecialColorPoint()
            val = GetCellStringValue(_ConfigSheet, point.Y, point.X)
            _SPECIAL_COLOR_CHANGE = val
        Else
            val = _SPECIAL_COLOR_CHANGE
        End If

        clsLogger.getInstance.WritLog(clsLogger.logMode._end)
        Return val
    End Function
    ''' <summary>save記録内容の開始位置より、開始調整"A"
    ''' </summary>
    ''' <returns>開始調整"A"</returns>
    Public Function GetSpecialColorChangeAdjust() As Integer
        Dim AlphabetStart As Char
        Dim AlphabetEnd As Char
        Dim alphabetAdjust As Integer
        Dim errMsg As String = ""
        Dim startPositionString As String = ""
        Dim data As String = GetSpecialColorChangeData()
        ' The delimiters come from the loaded config, so this method depends on OpenRCMTemplate
        ' having run.
        Dim strStartChar As String = GetConfig("frmRCMCustomize_beforeControlStartChar")
        Dim strEndChar As String = GetConfig("frmRCMCustomize_afterControlStartChar")
        ' Both delimiters must be exactly one character. Otherwise control jumps straight to the
        ' throw at skip_sub.
        If (strStartChar.Length <> 1) Or (strEndChar.Length <> 1) Then
            errMsg = GetMessage("clsRcmTemplate_canNotGetControlstartPosition")
            GoTo skip_sub
        End If
        AlphabetStart = strStartChar
        AlphabetEnd = strEndChar
        ' getInnerString is given the stored text and the two characters. If it yields "3", the
        ' method returns 3. Text that isOnlyNumber rejects, or digits beyond the Integer range,
        ' ends in an error message instead.
        startPositionString = getInnerString(data, AlphabetStart, AlphabetEnd)
        If isOnlyNumber(startPositionString) Then
            Try
                alphabetAdjust = Integer.Parse(startPositionString)
            Catch ex As FormatException
                clsLogger.getInstance.WritLog(ex.ToString(), clsLogger.logMode._error)
                errMsg = GetMessage("clsRcmTemplate_invalidControlstartPosition")
            Catch ex As OverflowException
                clsLogger.getInstance.WritLog(ex.ToString(), clsLogger.logMode._error)
                errMsg = GetMessage("clsRcmTemplate_invalidControlstartPosition")
            End Try
        Else

            errMsg = GetMessage("clsRcmTemplate_invalidControlstartPosition")
        End If
skip_sub:
        ' Any message collected above, from the delimiter check or the parse, is raised as
        ' clsRcmInvalidSettingException instead of a return value.
        If Not errMsg.Equals(String.Empty) Then
            Throw New clsRcmInvalidSettingException(errMsg)
        End If
        clsLogger.getInstance.WritLog(clsLogger.logMode._end)
        Return alphabetAdjust
    End Function
    ''' <summary>
    ''' 色変更対象列を設定
    ''' </summary>
    ''' <param name="p_arr_changeColumns">色変更対象列集合</param>
    Public Sub SetSpecialColorChangeTargetColumn(ByRef p_arr_changeColumns As ArrayList)
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)
        Dim loopIndex As Integer
        With p_arr_changeColumns
            Dim addedChangeColorColumn As String
            Dim adjustedColumns As New ArrayList
            Dim startChar As Char
            Dim endChar As Char

            Dim before As String
            Dim after As String

            Dim data As String = GetSpecialColorChangeData()
            For loopIndex = 0 To .Count - 1
                ' Each given column is shifted by the adjustment minus one. With an adjustment of
                ' 3, columns 2 and 5 become 4 and 7, and the list text becomes "4,7".
                ' GetSpecialColorChangeAdjust is called again for every item.
                adjustedColumns.Add(CInt(.Item(loopIndex)) + GetSpecialColorChangeAdjust - 1)
                addedChangeColorColumn = addedChangeColorColumn + CStr(adjustedColumns(loopIndex))
                If Not loopIndex = .Count - 1 Then
                    addedChangeColorColumn = addedChangeColorColumn + ","
                End If
            Next
            ' The old column list is taken from between the configured start and end characters.
            ' Both the old and the new lists are then wrapped in those characters so Replace swaps
            ' the whole bracketed segment. For example, with "[" and "]", "[1,2]" inside the
            ' stored text becomes "[4,7]".
            startChar = GetConfig("clsRcmTemplate_specialColorChangeColumnStart")
            endChar = GetConfig("clsRcmTemplate_specialColorChangeColumnEnd")
            before = getInnerString(data, startChar, endChar)


            addedChangeColorColumn = startChar & addedChangeColorColumn & endChar
            before = startChar & before & endChar

            after = data.Replace(before, addedChangeColorColumn)
            ' This stores the shifted values, as written to the sheet and read back on opening.
            _CHANGE_COLOR_COLUMN_INDEXES = adjustedColumns
            ' Writing through SetSpecialColorChangeData also refreshes the cached text, so
            ' GetSpecialColorChangeData then returns the new value.
            SetSpecialColorChangeData(after)

        End With
        clsLogger.getInstance.WritLog(clsLogger.logMode._end)
    End Sub
    Public Sub SetSpecialColorChangeData(ByVal p_str_value As String)

        clsLogger.getInstance.WritLog(clsLogger.logMode._start)
        Dim point As Drawing.Point

        ' Updates the cache and the config-sheet cell together. Unlike SetRCControlExpression, it
        ' does not unprotect the sheet around the write.
        point = zGetSpecialColorPoint()
        _SPECIAL_COLOR_CHANGE = p_str_value
        SetCellStringValue(_ConfigSheet, point.Y, point.X, p_str_value)

        clsLogger.getInstance.WritLog(clsLogger.logMode._end)
    End Sub
    ''' <summary>
    ''' 色変更列かの判断する
    ''' </summary>
    ''' <param name="p_int_columnNo">列id</param>
    ''' <returns>true or false</returns>
    Public Function IsChangeColorColumn(ByVal p_int_columnNo As Integer) As Boolean
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)
        Dim i As Integer

        Dim isChangeColor As Boolean = False
        ' Compares against the stored, already shifted column numbers with a linear scan that
        ' stops at the first match. An empty list gives False.
        With _CHANGE_COLOR_COLUMN_INDEXES
            For i = 0 To .Count - 1
                If CInt(.Item(i)) = p_int_columnNo Then
                    isChangeColor = True
                    Exit For
                End If
            Next
        End With

        clsLogger.getInstance.WritLog(clsLogger.logMode._end)
        Return isChangeColor
    End Function
    Public Function GetRCKeyControlExpression() As String
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)
        ' Assigning to the function name sets the return value.
        GetRCKeyControlExpression = zGetRCControlExpression(RC_CONTROL_EXPRESSION.KEY_CONTROL)
        clsLogger.getInstance.WritLog(clsLogger.logMode._end)
    End Function
    Private Function zGetRCControlExpression(ByVal p_enum_CtrlExpress As RC_CONTROL_EXPRESSION) As String
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)
        '...Y軸、X軸　位置情報取得　start
        Dim sheetname As String
        Dim sheetPositionX As Integer
        Dim sheetPositionY As Integer
        Dim srcControlExpressionDefault As String

        Dim tmpKeyControlExpression As String
        Dim tmpOtherControlExpression As String

        Dim retCTRL_EXPRESS As String

        ' The cell is parsed only when both cached marks are empty, so one lazy read fills both.
        If (isNothingOrEmpty(_RC_KEY_CONTROL_EXPRESSION) And _
            isNothingOrEmpty(_RC_OTHER_CONTROL_EXPRESSION)) Then
            sheetname = GetConfig("frmRCMCustomize_controlExpressionPositionSheet")
            ' GetConfig returns strings. They are converted to Integer implicitly, which throws if
            ' a setting is not numeric.
            sheetPositionX = GetConfig("frmRCMCustomize_controlExpressionPositionX")
            sheetPositionY = GetConfig("frmRCMCustomize_controlExpressionPositionY")

            '...Contorl Expression
            srcControlExpressionDefault = GetCellStringValue(sheetname, sheetPositionY, sheetPositionX)

            ' An empty expression cell falls back to the default expression from config.
            If isNothingOrEmpty(srcControlExpressionDefault) Then
                srcControlExpressionDefault = GetConfig("frmRCMCustomize_controlDefaultExpression")
            End If
            ' Both marks are cut out of text shaped like "(Key=A,Other=B)". The other mark lies
            ' between the last "Other=" and the last ")", giving "B". The key mark lies between
            ' "(Key=" and ",Other=", giving "A".
            tmpOtherControlExpression = srcControlExpressionDefault.Substring(srcControlExpressionDefault.LastIndexOf("Other=") + Len("Other="), srcControlExpressionDefault.LastIndexOf(")") - (srcControlExpressionDefault.LastIndexOf("Other=") + Len("Other=")))
            tmpKeyControlExpression = srcControlExpressionDefault.Substring(srcControlExpressionDefault.IndexOf("(Key=") + Len("(Key="), srcControlExpressionDefault.IndexOf(",Other=") - (srcControlExpressionDefault.IndexOf("(Key=") + Len("(Key=")))
            _RC_KEY_CONTROL_EXPRESSION = tmpKeyControlExpression
            _RC_OTHER_CONTROL_EXPRESSION = tmpOtherControlExpression
        End If
        If (p_enum_CtrlExpress = RC_CONTROL_EXPRESSION.KEY_CONTROL) Then
            retCTRL_EXPRESS = _RC_KEY_CONTROL_EXPRESSION
        Else
            retCTRL_EXPRESS = _RC_OTHER_CONTROL_EXPRESSION
        End If
        ' A missing mark comes back as an empty string, never Nothing.
        If isNothingOrEmpty(retCTRL_EXPRESS) Then
            retCTRL_EXPRESS = ""
        End If
        clsLogger.getInstance.WritLog(clsLogger.logMode._end)
        zGetRCControlExpression = retCTRL_EXPRESS
    End Function
    Public Function GetRCOtherControlExpression() As String
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)
        GetRCOtherControlExpression = zGetRCControlExpression(RC_CONTROL_EXPRESSION.OTHER_CONTROL)
        clsLogger.getInstance.WritLog(clsLogger.logMode._end)
    End Function
    Public Sub SetRCControlExpression(ByVal p_str_keyCtlExpression As String, _
                                      ByVal p_str_otherCtlExpression As String)
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)

        Dim sheetname As String = GetConfig("frmRCMCustomize_controlExpressionPositionSheet")
        Dim sheetPositionX As Integer = GetConfig("frmRCMCustomize_controlExpressionPositionX")
        Dim sheetPositionY As Integer = GetConfig("frmRCMCustomize_controlExpressionPositionY")

        '...Contorl Expression
        Dim srcControlExpressionDefault As String = GetConfig("frmRCMCustomize_controlDefaultExpression")

        Dim tmpTargetResult As String
        Dim targetSetResult As String
        ' The default expression is split at its first comma. The key placeholder is replaced only
        ' in the part before the comma, and the other placeholder only in the part from the comma
        ' on. So "(Key=◎,Other=○)" with marks K and O becomes "(Key=K,Other=O)".
        tmpTargetResult = srcControlExpressionDefault.Substring(0, srcControlExpressionDefault.IndexOf(","))
        targetSetResult = tmpTargetResult.Replace(_RC_KEY_CONTROL_EXP_DEFAULT, p_str_keyCtlExpression)

        tmpTargetResult = srcControlExpressionDefault.Substring(srcControlExpressionDefault.IndexOf(","), srcControlExpressionDefault.Length - srcControlExpressionDefault.IndexOf(","))
        tmpTargetResult = tmpTargetResult.Replace(_RC_OTHER_CONTROL_EXP_DEFAULT, p_str_otherCtlExpression)

        targetSetResult = targetSetResult + tmpTargetResult
        ' The target sheet is unprotected only for the write and then protected again with the
        ' same password constant.
        SheetUnprotect(sheetname, _SHEET_PROTECT_PWD)
        SetCellStringValue(sheetname, sheetPositionY, sheetPositionX, targetSetResult)
        SheetProtect(sheetname, _SHEET_PROTECT_PWD)
        ' The cached marks are dropped, so the getters read the new expression.
        _RC_KEY_CONTROL_EXPRESSION = Nothing
        _RC_OTHER_CONTROL_EXPRESSION = Nothing

        clsLogger.getInstance.WritLog(clsLogger.logMode._end)
    End Sub
    Private Sub zSetChangeColorColumn()
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)

        Dim strCHANGE_COLOR_COLUMN_INDEX As String
        Dim errorFlag As Boolean = True


        Dim specialColorChangeColumnStart As String = GetConfig("clsRcmTemplate_specialColorChangeColumnStart")
        Dim specialColorChangeColumnEnd As String = GetConfig("clsRcmTemplate_specialColorChangeColumnEnd")
        Dim specialColorChangeColumnDelimiter As String = GetConfig("clsRcmTemplate_specialColorChangeColumnDelimiter")
        Dim key As String = GetConfig("clsRcmTemplate_specialColorChange")
        Dim data As String = GetSpecialColorChangeData()
        Dim changeColorColumnIndexes As String()

        ' In Visual Basic this comparison also holds for an empty string. An unset cell is
        ' therefore not an error and adds no columns.
        If data = Nothing Then
            errorFlag = False
            GoTo skip_sub
        End If
        ' When the key text is absent, there is no column list to parse and no error is raised.
        Dim tempValue As Integer = data.IndexOf(key)
        If tempValue >= 0 Then
            Dim changeColorStartColumnIndex As Integer = data.IndexOf(specialColorChangeColumnStart)
            Dim changeColorEndColumnIndex As Integer = data.IndexOf(specialColorChangeColumnEnd)

            ' Substring starts one character past the start marker, so a one-character marker is
            ' assumed. For example, "[3,x,5]" with delimiter "," splits into "3", "x" and "5", and
            ' 3 and 5 are appended to the list.
            If (changeColorStartColumnIndex <> -1) And (changeColorEndColumnIndex <> -1) Then
                strCHANGE_COLOR_COLUMN_INDEX = data.Substring(changeColorStartColumnIndex + 1, changeColorEndColumnIndex - (changeColorStartColumnIndex + 1))
                changeColorColumnIndexes = strCHANGE_COLOR_COLUMN_INDEX.Split(specialColorChangeColumnDelimiter.ToCharArray())

                For Each changeColorColumnStringIndex As String In changeColorColumnIndexes
                    If isOnlyNumber(changeColorColumnStringIndex) Then
                        _CHANGE_COLOR_COLUMN_INDEXES.Add(CInt(changeColorColumnStringIndex))
                        ' The error flag is cleared once any entry is numeric. Missing markers, or
                        ' a list with no numeric entry, make the method throw
                        ' clsRcmInvalidSettingException below.
                        errorFlag = False
                    End If
                Next
            End If
        Else
            errorFlag = False
        End If
skip_sub:
        If errorFlag Then
            Throw New clsRcmInvalidSettingException(GetMessage("clsRcmTemplate_changeColorSettingInvalid"))
        End If

        clsLogger.getInstance.WritLog(clsLogger.logMode._end)

    End Sub


End Class
