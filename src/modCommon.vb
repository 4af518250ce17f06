Imports System.Globalization
Imports System.Text.RegularExpressions

''' <summary>
''' Functions shared by the whole application: messages from message.xml, text checks, the
''' language layout and culture kept at start, and the default template paths.
''' </summary>
Module modCommon
    ''' <summary>
    ''' LCID of the user's UI culture, kept by SetDefaultLcid.
    ''' </summary>
    Private _DEFAULT_LCID As Integer

    ''' <summary>
    ''' The user's culture, kept by SetDefaultCultureInfo before Main applies the invariant culture.
    ''' </summary>
    Private _DEFAULT_CULTURE_INFO As CultureInfo = CultureInfo.CurrentCulture

    ''' <summary>
    ''' Texts of message.xml by key, loaded on the first GetMessage call.
    ''' </summary>
    Private _MESSAGES As Hashtable

    ''' <summary>
    ''' Returns the text of p_str_key in message.xml beside the executable, with {0}, {1}... filled
    ''' from p_obj_args. Nothing or no arguments leave the text as it is.
    ''' </summary>
    Friend Function GetMessage(ByVal p_str_key As String, ByVal ParamArray p_obj_args() As Object) As String
        If _MESSAGES Is Nothing Then
            Dim l_ht_messages As New Hashtable
            Dim l_doc_message As New Xml.XmlDocument
            l_doc_message.Load(IO.Path.Combine(Application.StartupPath, "message.xml"))
            For Each l_node As Xml.XmlNode In l_doc_message.GetElementsByTagName("message")
                l_ht_messages(l_node.Attributes("key").Value) = l_node.InnerText
            Next
            _MESSAGES = l_ht_messages
        End If
        Dim l_str_message As String = CStr(_MESSAGES(p_str_key))
        If p_obj_args IsNot Nothing AndAlso p_obj_args.Length > 0 Then
            l_str_message = String.Format(l_str_message, p_obj_args)
        End If
        Return l_str_message
    End Function

    Friend Function isNothingOrEmpty(ByVal p_str_value As String) As Boolean
        Return String.IsNullOrEmpty(p_str_value)
    End Function

    ''' <summary>
    ''' True for one or more characters that are all 0-9.
    ''' </summary>
    Friend Function IsOnlyNumber(ByVal p_str_value As String) As Boolean
        Return p_str_value IsNot Nothing AndAlso Regex.IsMatch(p_str_value, "\A[0-9]+\z")
    End Function

    ''' <summary>
    ''' The digits of a text, in order. For example "Ver 1.2" gives "12".
    ''' </summary>
    Friend Function ExtractNumber(ByVal p_str_value As String) As String
        Return Regex.Replace(If(p_str_value, String.Empty), "[^0-9]", String.Empty)
    End Function

    ''' <summary>
    ''' The text between the first p_str_start and the first p_str_end after it; "" when either is
    ''' missing. For example "a(3)b" with "(" and ")" gives "3".
    ''' </summary>
    Friend Function GetInnerString(ByVal p_str_value As String, ByVal p_str_start As String, ByVal p_str_end As String) As String
        Dim l_int_start As Integer = If(p_str_value, String.Empty).IndexOf(p_str_start)
        If l_int_start < 0 Then
            Return String.Empty
        End If
        l_int_start += p_str_start.Length
        Dim l_int_end As Integer = p_str_value.IndexOf(p_str_end, l_int_start)
        If l_int_end < 0 Then
            Return String.Empty
        End If
        Return p_str_value.Substring(l_int_start, l_int_end - l_int_start)
    End Function

    Friend Sub SetDefaultLcid()
        _DEFAULT_LCID = CultureInfo.CurrentUICulture.LCID
    End Sub

    ''' <summary>
    ''' The primary language of the kept LCID is Japanese (&amp;H11).
    ''' </summary>
    Friend Function IsJapaneseLayout() As Boolean
        Return (_DEFAULT_LCID And &H3FF) = &H11
    End Function

    ''' <summary>
    ''' The primary language of the kept LCID is any Chinese (&amp;H4).
    ''' </summary>
    Friend Function IsChineseLayout() As Boolean
        Return (_DEFAULT_LCID And &H3FF) = &H4
    End Function

    Friend Function IsJapaneseEdition() As Boolean
        Return IsJapaneseLayout()
    End Function

    Friend Function IsChineseEdition() As Boolean
        Return IsChineseLayout()
    End Function

    Friend Sub SetDefaultCultureInfo(ByVal p_ci_culture As CultureInfo)
        _DEFAULT_CULTURE_INFO = p_ci_culture
    End Sub

    Friend Function GetDefaultCultureInfo() As CultureInfo
        Return _DEFAULT_CULTURE_INFO
    End Function

    Friend Function GetRcmTemplatePath() As String
        Return IO.Path.Combine(Application.StartupPath, "RCMTemplate.xlsx")
    End Function

    Friend Function GetReportListTemplatePath() As String
        Return IO.Path.Combine(Application.StartupPath, "ReportListTemplate.xlsx")
    End Function

    Friend Function GetOptionControlTemplatePath() As String
        Return IO.Path.Combine(Application.StartupPath, CG_MAINTENANCE_OPTION_CONTROL_MATRIX)
    End Function
End Module
