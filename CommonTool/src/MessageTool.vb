' Maps a message ID to its text in message.xml, choosing the section from the ID's first three
' letters. The file is loaded once, when the instance is constructed, into an XMLTool kept in a
' private property, and each text is read from MSGROOT/MESSAGE/<section>/<ID>.
Imports System.Xml

Public Class MessageTool

    Private Property clsXmlRead As XMLTool
        Get
            Return _clsXmlRead
        End Get
        Set(value As XMLTool)
            _clsXmlRead = value
        End Set
    End Property
    Private _clsXmlRead As XMLTool

    ' コンストラクタ
    Public Sub New()
        ' XML読込クラス宣言
        clsXmlRead = New XMLTool("./message.xml")
    End Sub

    Private Const ROOT_MSG            as string = "MSGROOT"            ' 各種メッセージ定義に関するルート情報
    Private Const NODE_MSG            as string = "MESSAGE"            ' メッセージ定義のノード情報（MESSAGE）

    Private Const SEC_INF             As String = "INFOMATION"         ' 情報メッセージに関する情報セクション
    Private Const SEC_WAR             As String = "WARNING"            ' 警告メッセージに関する情報セクション
    Private Const SEC_ERR             As String = "ERROR"              ' エラーメッセージに関する情報セクション


    ''' <summary>
    ''' The prefix match is case-sensitive: "ERR0001" is read from the ERROR section, while
    ''' "err0001" or "ABC001" return an empty string, as does an ID with no entry.
    ''' </summary>
    Public Function GetMsgText(ByVal strMsgId As String) As String
        Dim strResult As String    ' 出力メッセージ
        Dim strMsgLv  As String = "" ' メッセージID:出力レベル(INF,WAR,ERR)

        ' 初期化
        strResult = ""
        ' ログレベル取得
        If strMsgId.Length >= 3 Then
            strMsgLv = strMsgId.Substring(0, 3)

            '出力レベルに応じて分岐
            If strMsgLv.Equals("INF") = True Then ' 情報メッセージ
                strResult = clsXmlRead.GetProfileString(ROOT_MSG, NODE_MSG, SEC_INF, strMsgId, "")
            ElseIf strMsgLv.Equals("WAR") = True Then ' 警告メッセージ
                strResult = clsXmlRead.GetProfileString(ROOT_MSG, NODE_MSG, SEC_WAR, strMsgId, "")
            ElseIf strMsgLv.Equals("ERR") = True Then ' エラーメッセージ
                strResult = clsXmlRead.GetProfileString(ROOT_MSG, NODE_MSG, SEC_ERR, strMsgId, "")
            End If
        Else
            ' IDs shorter than three characters get the text stored for ERR9999 instead.
            strResult = clsXmlRead.GetProfileString(ROOT_MSG, NODE_MSG, SEC_ERR, "ERR9999", "")
        End If

        Return strResult
    End Function

End Class
