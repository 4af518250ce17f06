' Writes the application's log entries to two daily text files through one shared instance
' returned by getInstance. initialize must run first: it builds the log\yyyyMMdd folder under
' CG_SOX_APP_PATH, creating each missing level, and opens info.log and err.log there for
' appending. Every WritLog entry goes to info.log, and warning or error entries also go to
' err.log, each followed by a flush; while the writers are Nothing, WritLog writes nothing. The
' two overloads without name arguments take the class and method names from the caller's stack
' frame, and close releases both files.
Imports System.IO

''' <summary>
''' ログ出力をするクラス.
''' </summary>
''' <remarks></remarks>
Public Class clsLogger
    Private _stream_writer As StreamWriter
    Private _stream_errWriter As StreamWriter

    ''' <summary>
    ''' Created on first use of the type; with the constructor private, this is the only instance
    ''' and all callers share its writers.
    ''' </summary>
    Private Shared _cls_logger As New clsLogger()
    Private _str_logPath As String = "log"

    Private _str_logName As String = "info.log"
    Private _str_errLogName As String = "err.log"

    Public Shared Function getInstance() As clsLogger
        Return _cls_logger
    End Function

    Private Sub New()
    End Sub


    Friend Sub initialize()
        ' Becomes False once the first \\-prefixed level has been skipped, so only the server part
        ' of a \\server\share path is left uncreated.
        Dim l_path_isNetworkDrive As Boolean = True
        Dim str_setPath As String
        Dim str_errorSetPath As String
        Dim str_exceptErrSetPath As String

        str_setPath = System.IO.Path.Combine(CG_SOX_APP_PATH, _str_logPath)
        ' Today is read once here, so a session running past midnight keeps writing to the folder
        ' of the day initialize ran.
        str_setPath = System.IO.Path.Combine(str_setPath, DateTime.Today.ToString("yyyyMMdd"))
        str_errorSetPath = System.IO.Path.Combine(str_setPath, _str_errLogName)
        str_setPath = System.IO.Path.Combine(str_setPath, _str_logName)
        str_exceptErrSetPath = str_setPath

        Dim str_CreateFolderPath As String
        Do
            ' Each pass appends the next segment with its separator; for
            ' C:\app\log\yyyyMMdd\info.log the passes yield C:\, C:\app\, C:\app\log\ and
            ' C:\app\log\yyyyMMdd\, and for a UNC path the first two yield \ and \\, which the
            ' test below excludes from creation.
            str_CreateFolderPath += str_setPath.Substring(0, str_setPath.IndexOf(System.IO.Path.DirectorySeparatorChar) + 1)
            If Not IO.Directory.Exists(str_CreateFolderPath) And _
                Not str_CreateFolderPath = "\\" And _
                Not str_CreateFolderPath = "\" _
                Then
                Try
                    If str_CreateFolderPath.Length > 2 Then
                        If Left(str_CreateFolderPath, 2).Equals("\\") And l_path_isNetworkDrive Then
                            'フォルダを作成しない.
                            l_path_isNetworkDrive = False
                        Else
                            IO.Directory.CreateDirectory(str_CreateFolderPath)
                        End If
                    Else
                        IO.Directory.CreateDirectory(str_CreateFolderPath)
                    End If
                Catch ex As Exception
                    ' A failed level is reported in two message boxes and the walk goes on to the
                    ' next one.
                    MsgBox(str_CreateFolderPath)
                    MsgBox("Log create Error!" & vbCrLf & ex.ToString, MsgBoxStyle.Critical, CG_SOX_PLUS_WARNING_DAILOG_TITLE)
                End Try
            End If
            ' Cutting the saved full path at the accumulated length gives the part still to walk;
            ' the loop ends when that part holds no separator, that is, only the file name.
            str_setPath = str_exceptErrSetPath.Substring(str_CreateFolderPath.Length)
            If str_setPath.IndexOf(System.IO.Path.DirectorySeparatorChar) < 0 Then
                Exit Do
            End If
        Loop

        'ログレイヤ初期化
        If _stream_writer Is Nothing Then
            ' Append mode with the system default encoding makes a later run on the same day add
            ' to the existing files; the Nothing check leaves writers from an earlier initialize
            ' in place.
            _stream_writer = New StreamWriter(str_exceptErrSetPath, True, System.Text.Encoding.Default)

            _stream_errWriter = New StreamWriter(str_errorSetPath, True, System.Text.Encoding.Default)

        End If

    End Sub


    ''' <summary>
    ''' ログファイルに書き込む.
    ''' </summary>
    ''' <param name="p_str_frmName">書込み関数が記入されているフォーム名</param>
    ''' <param name="p_str_funcName">書込み関数名</param>
    ''' <param name="p_str_message">書き込むメッセージ</param>
    ''' <param name="p_log_mode">書き込むモード</param>
    ''' <remarks></remarks>
    Friend Sub WritLog(ByVal p_str_frmName As String,
                      ByVal p_str_funcName As String,
                      ByVal p_str_message As String,
                      ByVal p_log_mode As logMode)
        Dim str_now As String = Now.ToString()

        ' A non-empty message goes on its own line under the header; in Visual Basic Nothing
        ' compares equal to String.Empty here, so Nothing and empty messages leave only the
        ' header.
        If p_str_message <> String.Empty Then
            p_str_message = vbCrLf & p_str_message
        End If

        If _stream_writer IsNot Nothing Then
            ' For form frmMain, function Load, mode _info and message done, the entry is the time,
            ' frmMain Load INFO user= and the login name, then a line break and done.
            _stream_writer.WriteLine(str_now & _
                                     " " & _
                                     p_str_frmName & " " & _
                                     p_str_funcName & " " & _
                                     zLogTypeToString(p_log_mode) & _
                                     " user=" & Environment.UserName & _
                                     " " & p_str_message)
            _stream_writer.Flush()
        End If
        If _stream_errWriter IsNot Nothing Then
            If (p_log_mode = logMode._error) Or _
                (p_log_mode = logMode._warning) Then
                _stream_errWriter.WriteLine(str_now & _
                             " " & _
                             p_str_frmName & " " & _
                             p_str_funcName & " " & _
                             zLogTypeToString(p_log_mode) & _
                             " user=" & Environment.UserName & _
                             " " & p_str_message)
            End If
            _stream_errWriter.Flush()
        End If
    End Sub
    ''' <summary>
    ''' ログファイルに書き込む.
    ''' </summary>
    ''' <param name="p_str_funcName">書込み関数名</param>
    ''' <param name="p_str_message">書き込むメッセージ</param>
    ''' <param name="p_log_mode">書き込むモード</param>
    ''' <remarks></remarks>
    Friend Sub WritLog(ByVal p_str_funcName As String,
                      ByVal p_str_message As String,
                      ByVal p_log_mode As logMode)
        ' Nothing as the form name concatenates as an empty string, so the entry shows two spaces
        ' between the time and the function name.
        WritLog(Nothing,
                p_str_funcName,
                p_str_message,
                p_log_mode)
    End Sub

    ''' <summary>
    ''' ログモードを文字列に変換します.
    ''' </summary>
    ''' <param name="p_log_mode">ログモード値</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function zLogTypeToString(ByVal p_log_mode As logMode) As String
        Dim l_str_result As String

        ' A value outside the five members leaves the result Nothing, which appears as an empty
        ' type field.
        Select Case p_log_mode
            Case logMode._start
                l_str_result = "START"
            Case logMode._end
                l_str_result = "END"
            Case logMode._warning
                l_str_result = "WARNING"
            Case logMode._error
                l_str_result = "ERROR"
            Case logMode._info
                l_str_result = "INFO"
        End Select
        Return l_str_result

    End Function

    ''' <summary>
    ''' ファイルを閉じます.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub close()
        Try
            If _stream_writer IsNot Nothing Then
                _stream_writer.Close()

            End If
        Finally
            If _stream_writer IsNot Nothing Then

                _stream_writer.Dispose()

            End If
        End Try

        Try
            If _stream_errWriter IsNot Nothing Then
                _stream_errWriter.Close()

            End If
        Finally
            If _stream_errWriter IsNot Nothing Then

                _stream_errWriter.Dispose()

            End If
        End Try

    End Sub
    Friend Sub WritLog(p_str_message As String, p_log_mode As logMode)

        ' Frame 1 is the method that called this overload; its declaring type and name stand in
        ' for the form and function names.
        Dim l_sf_stackFrame As New System.Diagnostics.StackFrame(1)
        Dim l_str_frmName As String = l_sf_stackFrame.GetMethod().DeclaringType.Name
        Dim l_str_funcName As String = l_sf_stackFrame.GetMethod().Name

        WritLog(l_str_frmName, l_str_funcName, p_str_message, p_log_mode)
    End Sub
    Friend Sub WritLog(p_log_mode As logMode)

        Dim l_sf_stackFrame As New System.Diagnostics.StackFrame(1)
        Dim l_str_frmName As String = l_sf_stackFrame.GetMethod().DeclaringType.Name
        Dim l_str_funcName As String = l_sf_stackFrame.GetMethod().Name

        WritLog(l_str_frmName, l_str_funcName, Nothing, p_log_mode)
    End Sub
    ''' <summary>
    ''' ログモードを表す列挙型
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum logMode
        ''' <summary>
        ''' 処理開始時
        ''' </summary>
        ''' <remarks></remarks>
        _start
        ''' <summary>
        ''' 処理終了時
        ''' </summary>
        ''' <remarks></remarks>
        _end
        ''' <summary>
        ''' 情報ログ.
        ''' </summary>
        ''' <remarks></remarks>
        _info
        ''' <summary>
        ''' 警告.
        ''' </summary>
        ''' <remarks></remarks>
        _warning
        ''' <summary>
        ''' エラー発生時
        ''' </summary>
        ''' <remarks></remarks>
        _error
    End Enum
End Class
