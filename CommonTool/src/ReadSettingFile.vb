' Reads settings from setting.xml under the fixed root element SETTING, so callers such as LogTool
' pass only node, section and key.
Option Explicit On


Public Class ReadSettingFile

    '-----------------------------------------------------------------------
    ' 機能 :各種Setting.xmlファイルにアクセスし、設定ファイルの項目を返す。
    '
    ' 返り値: ini設定値
    '-----------------------------------------------------------------------
    ' INIファイル・アクセスクラス 

    ' プロパティー領域
    Private Property clsXmlRead As XMLTool

    ' コンストラクター
    Public Sub New()
        ' A relative path, resolved against the process's current directory; a missing file leaves
        ' an empty document, so every lookup returns the default.
        clsXmlRead = New XMLTool("./setting.xml") 
    End Sub

    Public Function GetIniData(
                        ByVal strNodeName As String,
                        ByVal strSectionName As String,
                        ByVal strKeyName As String, optional ByVal strDefaultString As String = "" ) As String
        Dim strValue As String

        strValue = ""
        ' Both branches return the same value; the default comes back when any element on the path
        ' is missing.
        If strDefaultString.Equals(String.Empty) = True Then
            strValue = _
                clsXmlRead.GetProfileString("SETTING", strNodeName, strSectionName, strKeyName,"")       '文字列
        Else
            strValue = _
                clsXmlRead.GetProfileString("SETTING", strNodeName, strSectionName, strKeyName, strDefaultString)
        End If

        Return (strValue)
    End Function

End Class
