''' <summary>
''' 配送情報に関する情報を保持するクラス
''' </summary>
Public Class clsDistributionInfo

    ''' <summary>配送ファイルの作成日</summary>
    Private createDate As String

    ''' <summary>配送ファイル作成者</summary>
    Private creator As String

    ''' <summary>コメント</summary>
    Private comment As String

    ''' <summary>配送先ディレクトリ</summary>
    Private distributionFolder As String

    ''' <summary>ギャラリーリスト</summary>
    Private gallery As String

    ''' <summary>テンプレートリスト</summary>
    Private template As String

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="p_str_create">作成日</param>
    ''' <param name="p_str_creator">配送ファイル作成者</param>
    ''' <param name="p_str_comment">コメント</param>
    ''' <remarks>コンストラクタ</remarks>
    Public Sub New(p_str_create As String, p_str_creator As String, p_str_comment As String)
        ' All setters are private and only the constructors call them, so the values cannot change
        ' after construction.
        zSetCreateDate(p_str_create)
        zSetCreator(p_str_creator)
        zSetComment(p_str_comment)
        ' Fields this constructor does not take are set to String.Empty, so their getters return
        ' an empty string rather than Nothing.
        zSetDistributionFolder(String.Empty)
        zSetGallery(String.Empty)
        zSetTemplate(String.Empty)
    End Sub

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="p_str_create">作成日</param>
    ''' <param name="p_str_creator">配送者</param>
    ''' <param name="p_str_comment">コメント</param>
    ''' <param name="p_str_distributionFolder">配送先ディレクトリ</param>
    ''' <param name="p_str_gallery">ギャラリーリスト</param>
    ''' <param name="p_str_template">テンプレートリスト</param>
    Public Sub New(p_str_create As String, p_str_creator As String, p_str_comment As String, _
                   p_str_distributionFolder As String, _
                   p_str_gallery As String, p_str_template As String)
        ' The creation date is kept as a string and is never parsed or validated in this class.
        zSetCreateDate(p_str_create)
        zSetCreator(p_str_creator)
        zSetComment(p_str_comment)
        ' Values are stored as given, with no check for Nothing or empty strings. A Nothing
        ' argument makes the matching getter return Nothing.
        zSetDistributionFolder(p_str_distributionFolder)
        zSetGallery(p_str_gallery)
        zSetTemplate(p_str_template)
    End Sub

    ''' <summary>
    ''' 作成日を取得します
    ''' </summary>
    ''' <returns>作成日</returns>
    Friend Function GetCreateDate() As String
        Return createDate
    End Function
    ''' <summary>
    ''' 配送ファイル作成者を取得します
    ''' </summary>
    ''' <returns>配送ファイル作成者</returns>
    Friend Function GetCreator() As String
        Return creator
    End Function

    ''' <summary>
    ''' コメントを取得します
    ''' </summary>
    ''' <returns>コメント</returns>
    Friend Function GetComment() As String
        Return comment
    End Function

    ''' <summary>
    ''' 配送先ディレクトリを取得します
    ''' </summary>
    ''' <returns>配送先ディレクトリ</returns>
    Friend Function GetDistributionFolder() As String
        Return distributionFolder
    End Function

    ''' <summary>
    ''' ギャラリーリストを取得します
    ''' </summary>
    ''' <returns>ギャラリーリスト</returns>
    Friend Function GetGallery() As String
        Return gallery
    End Function

    ''' <summary>
    ''' テンプレートリストを取得します
    ''' </summary>
    ''' <returns>テンプレートリスト</returns>
    Friend Function GetTemplate() As String
        Return template
    End Function

    ''' <summary>
    ''' 作成日を設定します
    ''' </summary>
    ''' <param name="p_str_create">設定する作成日</param>
    Private Sub zSetCreateDate(p_str_create As String)
        ' Only the constructors call this setter. It does not run again once the object is built.
        createDate = p_str_create
    End Sub

    ''' <summary>
    ''' 配送ファイル作成者を設定します
    ''' </summary>
    ''' <param name="p_str_creator">設定する配送ファイル作成者</param>
    Private Sub zSetCreator(p_str_creator As String)
        creator = p_str_creator
    End Sub

    ''' <summary>
    ''' コメントを設定します
    ''' </summary>
    ''' <param name="p_str_comment">設定するコメント</param>
    Private Sub zSetComment(p_str_comment As String)
        comment = p_str_comment
    End Sub

    ''' <summary>
    ''' 配送先ディレクトリを設定します
    ''' </summary>
    ''' <param name="p_str_distributionFolder">設定する配送先ディレクトリ</param>
    Private Sub zSetDistributionFolder(p_str_distributionFolder As String)
        distributionFolder = p_str_distributionFolder
    End Sub

    ''' <summary>
    ''' ギャラリーリストを設定します
    ''' </summary>
    ''' <param name="p_str_gallery">設定するギャラリーリスト</param>
    Private Sub zSetGallery(p_str_gallery As String)
        gallery = p_str_gallery
    End Sub

    ''' <summary>
    ''' テンプレートリストを設定します
    ''' </summary>
    ''' <param name="p_str_template">設定するテンプレートリスト</param>
    Private Sub zSetTemplate(p_str_template As String)
        template = p_str_template
    End Sub
End Class
