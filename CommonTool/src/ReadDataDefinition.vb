' Reads and writes values in an XML definition file chosen by the caller, addressed by root, node,
' section and key element names. The file is loaded once into an XMLTool at construction, so reads
' see that snapshot plus any writes made through this same instance.
Option Explicit On



Public Class ReadDataDefinition

    '-----------------------------------------------------------------------
    ' 機能 :各種定義ファイルにアクセスし、定義ファイルの項目を返す。
    '
    ' 返り値: ini設定値
    '-----------------------------------------------------------------------
    ' INIファイル・アクセスクラス 

    ' プロパティー領域
    Private Property clsXmlRead As XMLTool

    ' コンストラクター
    Public Sub New(strReadFile As String)
        clsXmlRead = New XMLTool(strReadFile)
    End Sub

    ''' <summary>
    ''' 定義ファイルから対象のKey情報を取得する
    ''' </summary>
    Public Function GetSettingData(
                                    strRootName As String,
                                    strNodeName As String,
                                    strSectionName As String,
                                    strKeyName As String, optional strDefaultString As String = "" ) As String
        Dim strValue As String

        strValue = ""
        ' Both branches give the same result, since an empty default is passed on as empty; a
        ' missing element on the path returns the default.
        If strDefaultString.Equals(String.Empty) = True Then
            strValue = _
                clsXmlRead.GetProfileString(strRootName, strNodeName, strSectionName, strKeyName, "")       '文字列
        Else
            strValue = _
                clsXmlRead.GetProfileString(strRootName, strNodeName, strSectionName, strKeyName, strDefaultString)
        End If

        Return (strValue)
    End Function
    ''' <summary>
    ''' 定義ファイルの対象のKeyに値を設定する
    ''' </summary>
    Public Function SetSettingData(
                                    strRootName As String,
                                    strNodeName As String,
                                    strSectionName As String,
                                    strKeyName As String,
                                    strSetValue As String                                   ) As Boolean

        Dim blnRet as Boolean

        Try
            ' On success the whole document is saved back to the path given at construction; an
            ' empty name or any failure gives False.
            blnRet = clsXmlRead.WriteProfileString(strRootName, strNodeName, strSectionName, strKeyName, strSetValue)
        Catch ex As Exception
			blnRet = False
			' Exit Function returns the Boolean function's implicit value, which is False.
			exit Function
        End Try

		Return blnRet
    End Function

End Class
