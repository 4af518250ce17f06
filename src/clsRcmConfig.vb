' Loads, once at construction, a table of setting names and texts from config.xml in the
' application's startup folder and answers lookups from it. Only RCMTemplate elements whose first
' attribute gives the same ExtractNumber result as the version argument contribute; each of their
' child elements adds its first attribute as the name and its first child node's text as the
' value. GetSettingInfo returns String.Empty for a name not in the table.
Imports System.IO
Imports System.Xml

Public Class clsRcmConfig

    Private _XML_DATA_RESTORE As New Hashtable
    Public Sub New(ByVal p_str_version As String)
        Dim i As Integer
        Dim j As Integer
        Dim l_cn_xmlData As XmlNodeList
        Dim l_cn_xmlTmp As XmlNodeList

        Dim l_doc_rcmConfig As XmlDocument
        Dim l_ht_xmlData As Hashtable
        Dim l_str_nodeData As String
        Dim l_str_nodeName As String
        Dim l_str_versionNumber As String

        l_doc_rcmConfig = New XmlDocument
        l_ht_xmlData = New Hashtable

        l_str_versionNumber = ExtractNumber(p_str_version)

        l_doc_rcmConfig.Load(Path.Combine(Application.StartupPath, "config.xml"))
        l_cn_xmlData = l_doc_rcmConfig.GetElementsByTagName("RCMTemplate")
        For i = 0 To l_cn_xmlData.Count - 1
            If ExtractNumber(l_cn_xmlData.Item(i).Attributes.Item(0).InnerText).Equals(l_str_versionNumber) Then
                l_cn_xmlTmp = l_cn_xmlData.Item(i).ChildNodes

                For j = 0 To l_cn_xmlTmp.Count - 1
                    l_str_nodeName = l_cn_xmlTmp.Item(j).Attributes.Item(0).InnerText 'GROUP_NAME属性を取得
                    l_str_nodeData = l_cn_xmlTmp.Item(j).ChildNodes.Item(0).InnerText 'ITEM_NAME要素を取得

                    ' Hashtable.Add throws ArgumentException on a repeated name, even across two
                    ' matching templates, which ends construction.
                    l_ht_xmlData.Add(l_str_nodeName, l_str_nodeData)
                Next
            End If
        Next


        _XML_DATA_RESTORE = l_ht_xmlData

    End Sub

    Public Function GetSettingInfo(ByVal p_str_key As String) As String
        Dim l_str_return As String
        clsLogger.getInstance().WritLog(clsLogger.logMode._start)
        If _XML_DATA_RESTORE.Contains(p_str_key) Then
            l_str_return = CStr(_XML_DATA_RESTORE.Item(p_str_key))
        Else
            l_str_return = String.Empty
        End If
        clsLogger.getInstance().WritLog(clsLogger.logMode._end)
        Return l_str_return
    End Function

    Public Function GetCount() As Integer
        GetCount = _XML_DATA_RESTORE.Count
    End Function
End Class
