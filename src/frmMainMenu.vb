''' <summary>
''' Main window. Each workbook button asks for a workbook, opens it through its class, lists what
''' the class reads from it and closes it again. The last button opens a file with its associated
''' program.
''' </summary>
Public Class frmMainMenu
    Inherits Form

    ''' <summary>
    ''' Docked to fill, the result box takes whatever space the button panel on the left leaves, and
    ''' shows the text of the last successful read.
    ''' </summary>
    Private _txt_result As New TextBox With {.Multiline = True, .ReadOnly = True, .WordWrap = False,
                                             .ScrollBars = ScrollBars.Both, .Dock = DockStyle.Fill}

    Public Sub New()
        Dim l_pnl_buttons As New FlowLayoutPanel With {.Dock = DockStyle.Left, .Width = 230,
                                                       .FlowDirection = FlowDirection.TopDown}
        Text = GetMessage("frmMainMenu_title")
        Size = New Size(760, 440)
        ' Each button passes zShow a starting path and a reader. The template buttons start at
        ' their default file beside the executable, and the other three start in the executable's
        ' folder.
        zAddButton(l_pnl_buttons, "frmMainMenu_rcmTemplate", Sub() zShow(GetRcmTemplatePath(), AddressOf zReadRcmTemplate))
        zAddButton(l_pnl_buttons, "frmMainMenu_reportListTemplate", Sub() zShow(GetReportListTemplatePath(), AddressOf zReadReportListTemplate))
        zAddButton(l_pnl_buttons, "frmMainMenu_optionControlTemplate", Sub() zShow(GetOptionControlTemplatePath(), AddressOf zReadOptionControlTemplate))
        zAddButton(l_pnl_buttons, "frmMainMenu_mainteOption", Sub() zShow(Application.StartupPath, AddressOf zReadMainteOption))
        zAddButton(l_pnl_buttons, "frmMainMenu_riskDictionary", Sub() zShow(Application.StartupPath, AddressOf zReadRiskDictionary))
        zAddButton(l_pnl_buttons, "frmMainMenu_openFile", Sub() zShow(Application.StartupPath, AddressOf zOpenFile))
        ' The fill box is added before the left panel, so the panel claims its strip first and the
        ' box fills only the rest.
        Controls.Add(_txt_result)
        Controls.Add(l_pnl_buttons)
    End Sub

    Private Sub zAddButton(ByVal p_pnl_buttons As FlowLayoutPanel, ByVal p_str_key As String, ByVal p_act_click As Action)
        Dim l_btn As New Button With {.Text = GetMessage(p_str_key), .Width = 220, .Height = 34}
        ' The lambda drops the sender and event arguments, so any Action can serve as the click
        ' handler.
        AddHandler l_btn.Click, Sub() p_act_click()
        p_pnl_buttons.Controls.Add(l_btn)
    End Sub

    ''' <summary>
    ''' Asks for a file, starting at p_str_defaultPath (a file or a folder), and lists what
    ''' p_fnc_read returns for it. Errors are shown and logged as Main does.
    ''' </summary>
    Private Sub zShow(ByVal p_str_defaultPath As String, ByVal p_fnc_read As Func(Of String, String))
        ' The start and end log entries bracket every click, including one where the dialog is
        ' cancelled.
        clsLogger.getInstance.WritLog(clsLogger.logMode._start)
        Using l_dlg As New OpenFileDialog
            ' A folder opens as it is. A file path opens its folder and preselects the file: for
            ' example, the RCM template path opens the startup folder with RCMTemplate.xlsx
            ' selected.
            If IO.Directory.Exists(p_str_defaultPath) Then
                l_dlg.InitialDirectory = p_str_defaultPath
            Else
                l_dlg.InitialDirectory = IO.Path.GetDirectoryName(p_str_defaultPath)
                l_dlg.FileName = IO.Path.GetFileName(p_str_defaultPath)
            End If
            If l_dlg.ShowDialog(Me) = DialogResult.OK Then
                Try
                    ' The reader's text replaces the previous result only when the read succeeds.
                    ' After an error, the earlier text stays in the box.
                    _txt_result.Text = p_fnc_read(l_dlg.FileName)
                Catch ex As Exception
                    ' The full exception text, including the stack, goes to the log, while the
                    ' user sees only the message.
                    clsLogger.getInstance.WritLog(GetType(frmMainMenu).Name, "zShow", ex.ToString, clsLogger.logMode._error)
                    MsgBox(GetMessage("UnexpectedError") & vbNewLine & ex.Message, MsgBoxStyle.Critical, CG_SOX_PLUS_WARNING_DAILOG_TITLE)
                End Try
            End If
        End Using
        clsLogger.getInstance.WritLog(clsLogger.logMode._end)
    End Sub

    ''' <summary>
    ''' One line per pair of message key and value, the value filling {0} of the message.
    ''' </summary>
    Private Function zList(ByVal ParamArray p_obj_items() As Object) As String
        Dim l_sb_text As New Text.StringBuilder
        ' Step 2 walks the items in pairs, with index i as the message key and i + 1 as its value.
        ' An odd count would read past the end on its last key.
        For i As Integer = 0 To p_obj_items.Length - 1 Step 2
            ' With one argument, GetMessage fills {0}. For example, ("frmMainMenu_version", v)
            ' gives the version message with v in place of {0}.
            l_sb_text.AppendLine(GetMessage(CStr(p_obj_items(i)), p_obj_items(i + 1)))
        Next
        Return l_sb_text.ToString
    End Function

    Private Function zReadRcmTemplate(ByVal p_str_path As String) As String
        Dim l_rcm As New clsRcmTemplate
        Try
            l_rcm.OpenRCMTemplate(p_str_path)
            Return zList("frmMainMenu_version", l_rcm.GetVersion, "frmMainMenu_configCount", l_rcm.GetConfig.GetCount,
                         "frmMainMenu_rcmSheet", l_rcm.GetRcmSheetName, "frmMainMenu_coverSheet", l_rcm.GetCoverSheetName,
                         "frmMainMenu_narrativesSheet", l_rcm.GetNarrativesSheetName, "frmMainMenu_rcSheet", l_rcm.GetRCSheetName,
                         "frmMainMenu_keyControl", l_rcm.GetRCKeyControlExpression, "frmMainMenu_otherControl", l_rcm.GetRCOtherControlExpression,
                         "frmMainMenu_specialColor", l_rcm.GetSpecialColorChangeData)
        Finally
            ' Close sits in Finally, so the workbook is closed even when opening it or one of the
            ' getters throws. The exception then reaches zShow's handler.
            l_rcm.Close()
        End Try
    End Function

    Private Function zReadReportListTemplate(ByVal p_str_path As String) As String
        Dim l_reportList As New clsReportListTemplate
        Try
            l_reportList.OpenReportListTemplate(p_str_path)
            Return zList("frmMainMenu_version", l_reportList.GetVersion, "frmMainMenu_configCount", l_reportList.GetConfig.GetCount,
                         "frmMainMenu_reportListSheet", l_reportList.GetReportListSheetName,
                         "frmMainMenu_reportListCtrlSheet", l_reportList.GetReportListCtrlSheetName,
                         "frmMainMenu_coverSheet", l_reportList.GetCoverSheetName,
                         "frmMainMenu_keyControl", l_reportList.GetRCKeyControlExpression, "frmMainMenu_otherControl", l_reportList.GetRCOtherControlExpression,
                         "frmMainMenu_specialColor", l_reportList.GetSpecialColorChangeData)
        Finally
            l_reportList.Close()
        End Try
    End Function

    Private Function zReadOptionControlTemplate(ByVal p_str_path As String) As String
        Dim l_optionControl As New clsOptionControlTemplate
        Try
            l_optionControl.OpenOptionControlTemplate(p_str_path)
            Dim l_str_text As String = zList("frmMainMenu_versionSheet", l_optionControl.ExistVersionSheet)
            ' The version is read only when the version sheet exists, so GetVersion is not called
            ' on a workbook without one.
            If l_optionControl.ExistVersionSheet Then l_str_text &= zList("frmMainMenu_version", l_optionControl.GetVersion)
            Return l_str_text & zList("frmMainMenu_assessmentReportSheet", l_optionControl.GetAssessmentReportSheetName,
                                      "frmMainMenu_controlAssessmentSheet", l_optionControl.GetControlAssessmentSheetName)
        Finally
            l_optionControl.Close()
        End Try
    End Function

    Private Function zReadMainteOption(ByVal p_str_path As String) As String
        ' The constructor takes the path and no open call follows. If construction throws, there
        ' is no object yet, and Close is not reached.
        Dim l_mainteOption As New clsMainteOptionExcelFormat(p_str_path)
        Try
            Return zList("frmMainMenu_specialColor", l_mainteOption.GetSpecialColorChangeData)
        Finally
            l_mainteOption.Close()
        End Try
    End Function

    Private Function zReadRiskDictionary(ByVal p_str_path As String) As String
        Dim l_riskDictionary As New clsRiskDictionary
        Try
            l_riskDictionary.openDictionary(p_str_path)
            ' The column definition is loaded before the start row, the column count and the names
            ' are read.
            l_riskDictionary.LoadColumnDefinition()
            Dim l_str_text As String = zList("frmMainMenu_startRow", l_riskDictionary.GetStartPosition,
                                             "frmMainMenu_columnCount", l_riskDictionary.GetColumnCount)
            ' Columns 1 to 256 are probed one by one. A column with no control name gives Nothing
            ' and adds no line. Each named column adds a line with its name and the column number
            ' that is looked up back from that name.
            For l_int_column As Integer = 1 To 256
                Dim l_str_name As String = l_riskDictionary.GetControlNameByColNo(l_int_column)
                If l_str_name IsNot Nothing Then
                    l_str_text &= GetMessage("frmMainMenu_columnDefinition", l_str_name, l_riskDictionary.getColNoByControlName(l_str_name)) & vbNewLine
                End If
            Next
            Return l_str_text
        Finally
            l_riskDictionary.Close()
        End Try
    End Function

    Private Function zOpenFile(ByVal p_str_path As String) As String
        ' The value from StartByFileName fills {0} of the message. Nothing is held open here, so
        ' no Finally is needed.
        Return zList("frmMainMenu_fileOpened", New clsProcess().StartByFileName(p_str_path))
    End Function
End Class
