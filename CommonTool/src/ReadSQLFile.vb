' Reads values from a caller-chosen XML file of SQL definitions through an XMLTool loaded once at
' construction, using the same root, node, section and key lookup as
' ReadDataDefinition.GetSettingData but with no write method.
Option Explicit On


Public Class ReadSQLFile

    '-----------------------------------------------------------------------
    ' 機能 :各種SQLファイルにアクセスし、設定を返す。
    '
    ' 返り値: ini設定値
    '-----------------------------------------------------------------------

    ' プロパティー領域
    Private Property clsXmlRead As XMLTool

    ' コンストラクター
    Public Sub New(strReadFile As String)
        clsXmlRead = New XMLTool(strReadFile)
    End Sub

    Public Function GetIniData(
                        ByVal strRootName As String,
                        ByVal strNodeName As String,
                        ByVal strSectionName As String,
                        ByVal strKeyName As String, optional ByVal strDefaultString As String = "" ) As String
        Dim strValue As String

        strValue = ""
        ' Missing elements, or an empty node, section or key name, return the default, which is
        ' empty unless one is given.
        If strDefaultString.Equals(String.Empty) = True Then
            strValue = _
                clsXmlRead.GetProfileString(strRootName, strNodeName, strSectionName, strKeyName, "")       '文字列
        Else
            strValue = _
                clsXmlRead.GetProfileString(strRootName, strNodeName, strSectionName, strKeyName, strDefaultString)
        End If

        Return (strValue)
    End Function

End Class
