''' <summary>
''' Starts the application. It registers exception handlers, picks the data folders for the Chinese
''' or English layout, and checks that message.xml sits next to the executable. It then allows only
''' one running instance through a named mutex before showing the main menu. The logger is
''' initialised only in the instance that gets the mutex, and every exit path closes it. The mutex
''' is closed in the final block.
''' </summary>
Public Class clsStartApplication
    '-----------------------------------------------------------------------------
    '
    ' 機能：メイン処理
    ' 解説：多重起動を防止し、メインメニューを表示する
    '-----------------------------------------------------------------------------
    ''' <summary>
    ''' アプリケーションを起動し、メインメニューを表示する
    ''' </summary>
    <STAThread>
    Public Shared Sub Main()
        AddHandler Application.ThreadException, New Threading.ThreadExceptionEventHandler(AddressOf Application_ThreadException)
        AddHandler Threading.Thread.GetDomain().UnhandledException, AddressOf Application_UnhandledException
        SetDefaultLcid()
        ' Chinese and non-Japanese layouts move the four data paths under their own folders. The
        ' Japanese layout keeps the paths that are already set.
        If IsChineseLayout() Then
            CG_SOX_APP_PATH = CG_APP_PATH & "\garteDor\ChnSOX_Plus"
            CG_SOX_APP_CONF_PATH = CG_SOX_APP_PATH & "\ConfigData"
            CG_SOX_APP_HISTORY_PATH = CG_SOX_APP_PATH & "\History"
            CG_SOX_APP_WORK_PATH = CG_SOX_APP_PATH & "\work"
        Else
            If Not IsJapaneseLayout() Then
                CG_SOX_APP_PATH = CG_APP_PATH & "\garteDor\EngSOX_Plus"
                CG_SOX_APP_CONF_PATH = CG_SOX_APP_PATH & "\ConfigData"
                CG_SOX_APP_HISTORY_PATH = CG_SOX_APP_PATH & "\History"
                CG_SOX_APP_WORK_PATH = CG_SOX_APP_PATH & "\work"
            End If
        End If
        Dim strStartPath As String
        strStartPath = System.IO.Path.Combine(Application.StartupPath, "message.xml")
        ' Without message.xml the application stops before anything else runs. The notice text is
        ' written inline rather than fetched with GetMessage.
        If Not System.IO.File.Exists(strStartPath) Then
            MsgBox("message.xml loading error", MsgBoxStyle.OkOnly, modSoxConst.CG_SOX_PLUS_WARNING_DAILOG_TITLE)
            Exit Sub
        End If

        Dim appMutex As Threading.Mutex
        Try
            ' The mutex is named after the product name, so every instance of the same product
            ' shares it. WaitOne with a zero timeout returns False at once when another instance
            ' holds it.
            appMutex = New Threading.Mutex(False, Application.ProductName)

            If appMutex.WaitOne(0, False) Then
                ' SetDefaultCultureInfo receives the current culture before the thread switches to
                ' the invariant culture.
                SetDefaultCultureInfo(System.Windows.Forms.Application.CurrentCulture)
                System.Windows.Forms.Application.CurrentCulture = Globalization.CultureInfo.InvariantCulture

                clsLogger.getInstance.initialize()
                Try

                    clsLogger.getInstance.WritLog(GetType(clsStartApplication).Name, "Main", GetMessage("startApplication"), clsLogger.logMode._start)
                    ' Run blocks until the main menu closes; the Finally then closes the logger
                    ' whether the menu ended normally or threw.
                    System.Windows.Forms.Application.Run(New frmMainMenu)
                Catch ex As Exception
                    MsgBox(GetMessage("UnexpectedError"), MsgBoxStyle.Critical, modSoxConst.CG_SOX_PLUS_WARNING_DAILOG_TITLE)
                    clsLogger.getInstance.WritLog(GetType(clsStartApplication).Name, "Main", ex.ToString, clsLogger.logMode._error)
                Finally
                    If Not clsLogger.getInstance() Is Nothing Then
                        clsLogger.getInstance.close()
                    End If
                End Try
            Else
                'アプリケーション重複起動をチェック
                MsgBox(GetMessage("applicationAlreadyOpend") & vbNewLine, MsgBoxStyle.OkOnly, modSoxConst.CG_SOX_PLUS_WARNING_DAILOG_TITLE)
            End If
            ' Keeps the mutex reachable until this point, so it cannot be collected while the main
            ' menu runs.
            GC.KeepAlive(appMutex)
        Catch ex As UnauthorizedAccessException
            ' Access errors are shown together with the application data path.
            MsgBox(ex.Message + vbNewLine + GetMessage("pathDenied", CG_SOX_APP_PATH), MsgBoxStyle.OkOnly, CG_SOX_PLUS_WARNING_DAILOG_TITLE)
            If Not clsLogger.getInstance() Is Nothing Then
                clsLogger.getInstance.WritLog(GetType(clsStartApplication).Name, "Main", ex.ToString, clsLogger.logMode._error)
                clsLogger.getInstance.close()
            End If
        Catch ex As Exception
            MsgBox(GetMessage("UnexpectedError"), MsgBoxStyle.Critical, CG_SOX_PLUS_WARNING_DAILOG_TITLE)
            If Not clsLogger.getInstance() Is Nothing Then
                clsLogger.getInstance.WritLog(GetType(clsStartApplication).Name, "Main", ex.ToString, clsLogger.logMode._error)
                clsLogger.getInstance.close()
            End If
        Finally
            If appMutex IsNot Nothing Then
                appMutex.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Rethrows the exception carried by the event instead of handling it here; the domain handler
    ''' below does the same.
    ''' </summary>
    Public Shared Sub Application_ThreadException(ByVal sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)
        Throw e.Exception
    End Sub

    Public Shared Sub Application_UnhandledException(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)
        Dim ex As Exception = CType(e.ExceptionObject, Exception)
        If Not ex Is Nothing Then
            Throw ex
        End If
    End Sub

End Class
