''' <summary>
''' This test starts the built program as a separate mono process whose configuration home is a new
''' temporary folder. It then checks the day's log every half second, up to 120 times (one minute),
''' stopping early if the process exits. After two more seconds the process must still be running,
''' and its log must contain the Main START entry. The log is opened with ReadWrite sharing, so it
''' can be read while the process may still have it open, and Finally kills the process if it is
''' still alive.
''' </summary>
Public Class StartTest
    ''' <summary>
    ''' The program started as the README does writes its START entry to the day's info.log under
    ''' the application data folder, here a new one, and keeps running with its main window.
    ''' </summary>
    <Fact>
    Public Sub ProgramStartsLogsAndKeepsRunning()
        Dim l_str_appData As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        Dim l_psi As New Diagnostics.ProcessStartInfo("mono", """" & IO.Path.Combine(Windows.Forms.Application.StartupPath, "SoxPlusAdministratorKit.exe") & """")
        l_psi.UseShellExecute = False
        ' MONO_IOMAP "all" makes mono ignore file name case, and LANG fixes the locale so the run
        ' does not depend on the machine.
        l_psi.EnvironmentVariables("MONO_IOMAP") = "all"
        l_psi.EnvironmentVariables("XDG_CONFIG_HOME") = l_str_appData
        l_psi.EnvironmentVariables("LANG") = "C.UTF-8"
        Using l_process As Diagnostics.Process = Diagnostics.Process.Start(l_psi)
            Try
                Dim l_str_log As String = Nothing
                For i As Integer = 1 To 120
                    Threading.Thread.Sleep(500)
                    ' The path is rebuilt on every pass from today's date in yyyyMMdd form.
                    l_str_log = IO.Path.Combine(l_str_appData, "garteDor", "EngSOX_Plus", "log", DateTime.Today.ToString("yyyyMMdd"), "info.log")
                    If IO.File.Exists(l_str_log) OrElse l_process.HasExited Then
                        Exit For
                    End If
                Next
                Threading.Thread.Sleep(2000)
                Assert.False(l_process.HasExited)
                ' If the loop ended without the log appearing, this open fails, which fails the
                ' test.
                Using l_reader As New IO.StreamReader(New IO.FileStream(l_str_log, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite))
                    Assert.Contains("clsStartApplication Main START", l_reader.ReadToEnd())
                End Using
            Finally
                If Not l_process.HasExited Then
                    l_process.Kill()
                End If
            End Try
        End Using
    End Sub
End Class
