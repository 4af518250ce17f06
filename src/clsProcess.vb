' Opens a file by handing its quoted path to Process.Start and returns True once that call
' succeeds. A Win32Exception is shown to the user as a message box and gives False, and any other
' exception propagates. The returned Process is closed and disposed at once, so the launched
' program is not awaited, and the end log entry is written on every path.
Imports System.Diagnostics
Imports System.ComponentModel 'Win32Exception形を使用するのに必要

''' <summary>
''' プロセスを実行するクラス.
''' </summary>
''' <remarks></remarks>
Public Class clsProcess
    ''' <summary>
    ''' ファイル名を指定してプロセスを起動します.
    ''' </summary>
    ''' <param name="p_str_fileName">プロセス起動対象のフルパス</param>
    ''' <returns>処理が,成功したか否か</returns>
    ''' <remarks></remarks>
    Friend Function StartByFileName(ByVal p_str_fileName As String) As Boolean
        Dim l_pc_activeProcess As System.Diagnostics.Process
        clsLogger.getInstance().WritLog(clsLogger.logMode._start)
        Dim l_bl_result As Boolean = False

        Try
            Try
                '漢字による文字化け解消のためにパスを""で括る
                l_pc_activeProcess = System.Diagnostics.Process.Start("""" + p_str_fileName + """")
                l_bl_result = True
            Catch e As System.ComponentModel.Win32Exception
                MsgBox(GetMessage("clsProcess_notInstallExcel", Nothing), MsgBoxStyle.OkOnly, CG_SOX_PLUS_WARNING_DAILOG_TITLE)
            Finally
                ' Process.Start can return Nothing when no new process is started, hence this
                ' check and the one below.
                If l_pc_activeProcess IsNot Nothing Then
                    l_pc_activeProcess.Close()
                End If
            End Try
        Finally
            If l_pc_activeProcess IsNot Nothing Then
                l_pc_activeProcess.Dispose()
            End If
            clsLogger.getInstance().WritLog(clsLogger.logMode._end)
        End Try
        Return l_bl_result
    End Function
End Class
