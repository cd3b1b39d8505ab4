' Wraps one XmlDocument loaded from a given path and treats it like an INI file with an extra
' level: values live in key elements nested as root/node/section/key. GetProfileString walks that
' chain with SelectSingleNode and falls back to a default at the first missing step;
' WriteProfileString creates any missing step and then saves the whole document back to the same
' path. Each instance keeps its own in-memory copy, so changes written through one instance are
' not seen by others that already loaded the file.
Option Explicit On

Public Class XMLTool

    ' プロパティー領域
    Private XmlDoc As Xml.XmlDocument               ' XML DOM オブジェクト
    Private XmlFileName As String                   ' XML ファイル名

    ''' <summary>
    ''' When the file does not exist, the document holds only an XML declaration naming Shift-JIS
    ''' and has no root element until the first write; a file that cannot be parsed makes the
    ''' constructor throw.
    ''' </summary>
    Public Sub New(strXmlFilePath As String)

        Try
            XmlFileName = strXmlFilePath
            ' プライベート XML DOMオブジェクトの生成
            XmlDoc = New Xml.XmlDocument
            ' ファイルが存在するか調べる
            If System.IO.File.Exists(strXmlFilePath) = False Then
                ' ない場合はルート要素を生成
                Dim xmldecl As Xml.XmlNode =
                    XmlDoc.CreateXmlDeclaration("1.0", "Shift-JIS", Nothing)        ' 文字コードの設定
                XmlDoc.AppendChild(xmldecl)
            Else
                ' ある場合は読み込み
                XmlDoc.Load(strXmlFilePath)
            End If
            Exit Sub
        Catch ex As Exception
            Throw ex
        End Try

    End Sub


    ''' <summary>
    ''' XMLファイルから値を読み込みます
    ''' </summary>
    ''' <param name="strKeyName">検索キーの項目名称</param>
    ''' <returns>戻り値(文字列)</returns>
    Public Function GetProfileString(
        strRootName As String,
        strNodeName As String,
        strSectionName As String,
        strKeyName As String, optional strDefault As String = "") As String
        ' 戻り値
        Dim strRes As String = strDefault
        Try
            ' The root name is not part of this check; an empty node, section or key name returns
            ' the default without touching the document.
            If strNodeName =                                        "" _
            OrElse strSectionName =                                 "" _
            OrElse strKeyName =                                     "" Then
                ' キーが指定がされていない場合
                Return strRes
            End If

            '項目コードの指定がある場合
            Dim xmlElementRoot As Xml.XmlElement = XmlDoc.SelectSingleNode(strRootName)
            ' Each name is evaluated as an XPath expression relative to the current element, so
            ' when several elements match, the first in document order is used.
            If xmlElementRoot IsNot Nothing Then
                Dim xmlElementNode As Xml.XmlElement = _
                    xmlElementRoot.SelectSingleNode(strNodeName)
                If xmlElementNode IsNot Nothing Then
                    Dim xmlElementSection As Xml.XmlElement = _
                        xmlElementNode.SelectSingleNode(strSectionName)
                    If xmlElementSection IsNot Nothing Then
                        Dim xmlElementKey As Xml.XmlElement = _
                            xmlElementSection.SelectSingleNode(strKeyName)
                        If xmlElementKey IsNot Nothing Then
                            ' InnerText joins all descendant text, so a key stored as an empty
                            ' element returns an empty string rather than the default.
                            strRes = xmlElementKey.InnerText
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try


        Return strRes
    End Function

    ' //----------------------------------------------------
    ' //  WriteProfileString
    ' //      指定されたキーに文字列を設定
    ' //
    ' // パラメータ
    ' //      strRootName  データ取得対象要素の親要素名
    ' //      strKeyName  参照キー
    ' //      strSet      書き込み内容<文字列>
    ' // 戻り
    ' //      True      正常終了 
    ' //      False     異常終了 
    ' //----------------------------------------------------
    Public Function WriteProfileString(
        strRootName As String,
        strNodeName As String,
        strSectionName As String,
        strKeyName As String,
        strSet As String) As Boolean
        ' 戻り値
        Dim blnRes As Boolean = False
        Try

            ' All four names must be non-empty; otherwise the function exits returning False and
            ' leaves the document untouched.
            If                   strRootName =                      "" _
            OrElse               strNodeName =                      "" _
            OrElse                strSectionName =                                 "" _
            OrElse                strKeyName =                 "" Then
                Exit Function
            Else
                Dim xmlElementRoot As Xml.XmlElement = XmlDoc.SelectSingleNode(strRootName)
                If xmlElementRoot Is Nothing Then
                    xmlElementRoot = XmlDoc.CreateElement(strRootName)
                    ' XML allows one root element, so if the document already has a root with
                    ' another name this append throws and the catch returns False.
                    XmlDoc.AppendChild(xmlElementRoot)
                End If
                Dim xmlElementNode As Xml.XmlElement = _
                    xmlElementRoot.SelectSingleNode(strNodeName)
                If xmlElementNode Is Nothing Then
                    xmlElementNode = XmlDoc.CreateElement(strNodeName)
                    xmlElementRoot.AppendChild(xmlElementNode)
                End If
                Dim xmlElementSection As Xml.XmlElement = _
                    xmlElementNode.SelectSingleNode(strSectionName)
                If xmlElementSection Is Nothing Then
                    xmlElementSection = XmlDoc.CreateElement(strSectionName)
                    xmlElementNode.AppendChild(xmlElementSection)
                End If
                ' Key の子ノード取得
                Dim xmlElementKey As Xml.XmlElement = _
                    xmlElementSection.SelectSingleNode(strKeyName)
                ' まだ無い場合
                If xmlElementKey Is Nothing Then
                    ' Key の子ノード生成
                    xmlElementKey  = XmlDoc.CreateElement(strKeyName)
                    Dim xmlTextKey As Xml.XmlText = XmlDoc.CreateTextNode(strSet)
                    xmlElementKey.AppendChild(xmlTextKey)
                    xmlElementSection.AppendChild(xmlElementKey)
                Else
                    ' Setting InnerText replaces any existing children of the key with a single
                    ' text node.
                    xmlElementKey.InnerText = strSet
                End If

                ' セーブ
                XmlDoc.Save(XmlFileName)
                ' Reached only after Save succeeds, so True means the file was rewritten.
                blnRes = True

            End If

        Catch ex As Exception
            ' Elements already added before a failing Save stay in the in-memory document, so a
            ' later successful write saves them too.
            blnRes = False
        End Try

        Return blnRes
    End Function

End Class
