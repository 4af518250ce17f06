''' <summary>
''' Application-wide constants and the folders the application works in. Main redirects the four
''' CG_SOX paths for layouts other than Japanese, so they are variables.
''' </summary>
Module modSoxConst
    Friend Const CG_SOX_PLUS_WARNING_DAILOG_TITLE As String = "SoxPlusAdministratorKit"

    ''' <summary>
    ''' The user's application data folder.
    ''' </summary>
    Friend ReadOnly CG_APP_PATH As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
    Friend CG_SOX_APP_PATH As String = CG_APP_PATH & "\garteDor\SOX_Plus"
    Friend CG_SOX_APP_CONF_PATH As String = CG_SOX_APP_PATH & "\ConfigData"
    Friend CG_SOX_APP_HISTORY_PATH As String = CG_SOX_APP_PATH & "\History"
    Friend CG_SOX_APP_WORK_PATH As String = CG_SOX_APP_PATH & "\work"
End Module
