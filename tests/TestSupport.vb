<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What Main sets up before the classes run, and copies of workbooks that a test may change.
''' </summary>
Module TestSupport
    Sub SetUpAsMain()
        SetDefaultLcid()
        SetDefaultCultureInfo(Globalization.CultureInfo.CurrentCulture)
        clsLogger.getInstance.initialize()
    End Sub

    ''' <summary>
    ''' A copy, in a new temporary folder, of a file beside the program.
    ''' </summary>
    Function CopyOf(ByVal p_str_fileName As String) As String
        Dim l_str_folder As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        IO.Directory.CreateDirectory(l_str_folder)
        Dim l_str_copy As String = IO.Path.Combine(l_str_folder, IO.Path.GetFileName(p_str_fileName))
        IO.File.Copy(IO.Path.Combine(Windows.Forms.Application.StartupPath, p_str_fileName), l_str_copy)
        Return l_str_copy
    End Function
End Module
