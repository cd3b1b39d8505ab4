''' <summary>
''' Writes timestamped lines to a daily text log whose folder comes from setting.xml, either
''' resolving message IDs through MessageTool or writing free text. InitLog or InitLog_New must run
''' first: they fill the two Shared fields, and both writing methods build the file path from them,
''' so one initialisation serves every LogTool instance in the process. Each write reopens the file
''' in append mode with Shift_JIS encoding and closes it again, so no handle is kept between calls.
''' </summary>
Public Class LogTool

    Private Const NODE_LOG_TOOL       as string = "CommonTool"         ' 共通ツールに関する情報格納ノード（INFOMATION）
    Private Const SEC_LOG_TOOL        As String = "LogTool"            ' ログに関する情報セクション

    Private Const KEY_LOG_TOOL        As String = "PathName"           ' ログの出力先に関する情報キー

    ''' <summary>
    ''' Shared, so it is set by either init method and read by every instance; both fields stay
    ''' empty until an init method runs.
    ''' </summary>
    Shared strLogFilePath As String = ""
    Shared strLogFileName As String = ""

    '-----------------------------------------------------------------------
    ' 機能 : コンストラクタ
    '-----------------------------------------------------------------------
    Public Sub New()
    End Sub

    Public Sub InitLog( ByVal strFileName as string )
        Dim objSet As New ReadSettingFile

        strLogFilePath = objSet.GetIniData(NODE_LOG_TOOL, SEC_LOG_TOOL, KEY_LOG_TOOL, "")
        ' The date is fixed when InitLog runs, so a process that keeps running past midnight keeps
        ' appending to the earlier day's file; for strFileName "Batch" the name is "Batch_" plus
        ' eight digits of year, month and day plus ".log".
        strLogFileName = strFileName & "_" & Now.ToString("yyyyMMdd") & ".log"

    End Sub

    Public Sub InitLog_New( ByVal strFileName as string, ByVal strLogTimeName As String)
        Dim objSet As New ReadSettingFile

        strLogFilePath = objSet.GetIniData(NODE_LOG_TOOL, SEC_LOG_TOOL, KEY_LOG_TOOL, "")
        ' The caller supplies the suffix itself, so no date is added and calls with the same
        ' suffix share one file.
        strLogFileName = strFileName & "_" & strLogTimeName & ".log"

    End Sub

    '-----------------------------------------------------------------------
    ' 機能 : ログ出力
    '-----------------------------------------------------------------------
    '[IN]  strMsgId   : ログ出力するメッセージID
    '      intMsgLv   : ログレベル（0:情報, 1:警告, 9:エラー)
    '      strOpt1    : メッセージ出力時の可変パラメータ1
    '      strOpt2    : メッセージ出力時の可変パラメータ2
    '      strOpt3    : メッセージ出力時の可変パラメータ3
    '      strOpt4    : メッセージ出力時の可変パラメータ4
    '-----------------------------------------------------------------------
    Public Sub psLogWright(ByVal strMsgId As String, ByVal intMsgLv As Integer, Optional ByVal strOpt1 As String = "", Optional ByVal strOpt2 As String = "", Optional ByVal strOpt3 As String = "", Optional ByVal strOpt4 As String = "")
        Dim clsXml As New MessageTool
        Dim strWrightMsg As String = ""
        Dim strMsgLv As String = ""

        Dim newFile As New System.IO.FileInfo(strLogFilePath & "\" & strLogFileName)

        ' A new MessageTool reloads message.xml on every call; an unknown ID yields an empty
        ' string, so the written line then ends right after the level tag and dash.
        strWrightMsg = clsXml.GetMsgText(strMsgId)
        ' Placeholders [1] to [4] are replaced literally, and an omitted option replaces its
        ' placeholder with nothing.
        strWrightMsg = strWrightMsg.Replace("[1]", strOpt1)
        strWrightMsg = strWrightMsg.Replace("[2]", strOpt2)
        strWrightMsg = strWrightMsg.Replace("[3]", strOpt3)
        strWrightMsg = strWrightMsg.Replace("[4]", strOpt4)

        Dim enc As System.Text.Encoding = _
            System.Text.Encoding.GetEncoding("Shift_JIS")

        Using sw As New System.IO.StreamWriter(newFile.FullName, True, enc)
            '内容を書き込む

            Select Case intMsgLv
                ' Only 0 and 9 are matched exactly; any other level, such as 1 or 5, is tagged
                ' WAR.
                Case 0 ' 情報メッセージ
                    strMsgLv = " INF "
                Case 9 ' エラーメッセージ
                    strMsgLv = " ERR "
                Case Else ' その他（警告）
                    strMsgLv = " WAR "
            End Select
            ' Line layout is date and time, a colon, the padded level tag, a dash, then the text,
            ' e.g. "<date time>: ERR -text".
            sw.WriteLine(Now.ToString("yyyy/MM/dd HH:mm:ss") & ":" & strMsgLv & "-" & strWrightMsg)

            '閉じる
            sw.Close()
        End Using

    End Sub

    Public Sub psLogWright_Free(ByVal strMsg As String, Optional ByVal timeflg As Boolean = False)
        Dim newFile As New System.IO.FileInfo(strLogFilePath & "\" & strLogFileName)

        Dim enc As System.Text.Encoding = _
        System.Text.Encoding.GetEncoding("Shift_JIS")

        Using sw As New System.IO.StreamWriter(newFile.FullName, True, enc)
            ' With timeflg set the line gets the same timestamp prefix as psLogWright but no level
            ' tag.
            If timeflg Then
                '内容を書き込む
                sw.WriteLine(Now.ToString("yyyy/MM/dd HH:mm:ss") & ":" & strMsg)
            Else
                sw.WriteLine(strMsg)
            End If

            '閉じる
            sw.Close()
        End Using
    End Sub

End Class
