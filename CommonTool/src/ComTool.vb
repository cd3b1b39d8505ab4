''' <summary>
''' Converts loosely typed values read from, or bound for, a database into plain .NET values,
''' parameter objects or SQL literal text. Every method first folds DBNull and Nothing into a fixed
''' fallback. The pfsObjTo* methods return a String, Integer, Decimal, Boolean or DateTime and turn
''' conversion errors into a default, while their _Ora twins read the argument's Value member by
''' late binding and fall back to DBNull or an empty string. The ChangeTo*ForDBPara methods return
''' parameter values with DBNull.Value as fallback, and the ChangeTo*ForMDBPara methods build pieces
''' to splice into SQL text, the unsuffixed forms falling back to an empty string and the 2 forms to
''' the keyword NULL. The class holds no state, so its methods can be called in any order.
''' </summary>
Public Class ComTool
    ''' <summary>
    ''' Nothing is initialised here; every converter works only on its arguments.
    ''' </summary>
    Public Sub New()

    End Sub


    ''' <summary>
    ''' データベース関連の関数(pfsObjToStr)
    ''' </summary>
    ''' <param name="InObj">項目名</param>
    ''' <returns>処理結果</returns>
    Public Function pfsObjToStr(InObj As Object) As String
        ' Starts empty so the value returned after a caught exception matches the DBNull and
        ' Nothing cases.
        Dim strRet As String = ""

        Try
            ' DBNull is tested with Is because DBNull.Value is a single shared instance; it and
            ' Nothing both map to an empty string.
            If InObj Is DBNull.Value Then
                Return String.Empty
            ElseIf IsNothing(InObj) Then
                Return String.Empty
            End If
            ' Convert.ToString formats numbers and dates with the current culture, so 1.5 can come
            ' back as "1,5" on some machines.
            strRet = Convert.ToString(InObj)
        Catch ex As Exception
            strRet = String.Empty
        End Try
        Return strRet
    End Function

    ''' <summary>
    ''' Expects a wrapper exposing a Value member, read through late binding; an argument without
    ''' one makes that call throw, and the Catch yields an empty string.
    ''' </summary>
    Public Function pfsObjToStr_Ora(InObj As Object) As String
        Dim strRet As String = ""

        Try
            If InObj Is DBNull.Value Then
                Return String.Empty
            ElseIf IsNothing(InObj) Then
                Return String.Empty
            ElseIf InObj.ToString.Equals("null") Then
                Return String.Empty
            End If
            ' Value is resolved at run time, which compiles only with Option Strict Off.
            strRet = InObj.value.ToString
        Catch ex As Exception
            strRet = String.Empty
        End Try
        Return strRet
    End Function

    ''' <summary>
    ''' データベース関連の関数(pfsObjToInt)
    ''' </summary>
    ''' <param name="InObj">項目名</param>
    ''' <returns>処理結果</returns>
    Public Function pfsObjToInt(InObj As Object) As Integer
        ' Zero is the one fallback for DBNull, Nothing, non-numeric input and failed conversion,
        ' so callers cannot tell a stored 0 from a missing value.
        Dim strRet As Integer = 0

        Try
            If InObj Is DBNull.Value Then
                Return 0
            ElseIf IsNothing(InObj) Then
                Return 0
            End If
            ' A Double 2.5 rounds to the even 2, while the string "2.5" passes IsNumeric but fails
            ' Int32 parsing; that exception, like an overflow from "3000000000", ends in the Catch
            ' as 0.
            If IsNumeric(InObj) Then
                strRet = Convert.ToInt32(InObj)
            Else
                strRet = 0
            End If
        Catch ex As Exception
            strRet = 0
        End Try
        Return strRet
    End Function

    ''' <summary>
    ''' Returns DBNull.Value for any missing or unusable input and otherwise the parsed integer as
    ''' its text, so the Object holds either DBNull or a String.
    ''' </summary>
    Public Function pfsObjToInt_Ora(InObj As Object) As Object
        ' The Integer 0 is implicitly converted to the String "0"; the variable carries real
        ' content only after the parse below.
        Dim strRet As String = 0

        Try
            If InObj Is DBNull.Value Then
                Return DBNull.Value
            ElseIf IsNothing(InObj) Then
                Return DBNull.Value
            End If
            ' The wrapper's Value is turned into text first, so an Int32 value 42 becomes "42",
            ' passes IsNumeric and is returned as "42".
            If IsNumeric(InObj.value.ToString) Then
                strRet = Convert.ToInt32(InObj.value.ToString)
            Else
                Return DBNull.Value
            End If
        Catch ex As Exception
            Return DBNull.Value
        End Try
        Return strRet.ToString
    End Function

    ''' <summary>
    ''' データベース関連の関数(pfsObjToDec)
    ''' </summary>
    ''' <param name="InObj">項目名</param>
    ''' <returns>処理結果</returns>
    Public Function pfsObjToDec(InObj As Object) As Decimal
        ' As with the Integer version, zero covers DBNull, Nothing, non-numeric input and any
        ' failed conversion.
        Dim strRet As Decimal = 0

        Try
            If InObj Is DBNull.Value Then
                Return 0
            ElseIf IsNothing(InObj) Then
                Return 0
            End If
            ' Unlike the Integer version, fractional text such as "12.5" converts here, read with
            ' the current culture.
            If IsNumeric(InObj) Then
                strRet = Convert.ToDecimal(InObj)
            Else
                strRet = 0
            End If
        Catch ex As Exception
            strRet = 0
        End Try
        Return strRet
    End Function

    ''' <summary>
    ''' データベース関連の関数(pfsObjToDec_Ora)
    ''' </summary>
    ''' <param name="InObj">項目名</param>
    ''' <returns>処理結果</returns>
    Public Function pfsObjToDec_Ora(InObj As Object) As Object
        ' Holds the parsed Decimal, but the method returns its ToString text, so callers receive a
        ' String or DBNull.Value, never a Decimal.
        Dim strRet As Decimal = 0

        Try
            If InObj Is DBNull.Value Then
                Return DBNull.Value
            ElseIf IsNothing(InObj) Then
                Return DBNull.Value
            End If
            If IsNumeric(InObj.value.ToString) Then
                strRet = Convert.ToDecimal(InObj.value.ToString)
            Else
                Return DBNull.Value
            End If
        Catch ex As Exception
            Return DBNull.Value
        End Try
        ' Formatting uses the current culture, so the decimal separator in the returned text
        ' follows the machine setting.
        Return strRet.ToString
    End Function

    ''' <summary>
    ''' データベース関連の関数(pfsObjToBln)
    ''' </summary>
    ''' <param name="InObj">項目名</param>
    ''' <returns>処理結果</returns>
    Public Function pfsObjToBln(InObj As Object) As Boolean
        ' False covers DBNull, Nothing and every failed conversion.
        Dim strRet As Boolean = False

        Try
            If InObj Is DBNull.Value Then
                Return False
            ElseIf IsNothing(InObj) Then
                Return False
            End If
            ' Numeric input is True only when it converts to exactly 1: 2 or -1 give False, and a
            ' Double 1.4 rounds to 1 and gives True.
            If IsNumeric(InObj) Then
                If Convert.ToInt32(InObj) = 1 Then
                    strRet = True
                Else
                    strRet = False
                End If
            Else
                ' Non-numeric input such as the text "yes" makes Convert.ToInt32 throw, and the
                ' Catch returns False.
                strRet = Not Convert.ToInt32(InObj) = 0
            End If
        Catch ex As Exception
            strRet = False
        End Try
        Return strRet
    End Function

    ''' <summary>
    ''' Applies the pfsObjToBln rule to the wrapper's Value, but DBNull.Value replaces False for
    ''' missing input or a failed conversion, so the Object result is a Boolean or DBNull.
    ''' </summary>
    Public Function pfsObjToBln_Ora(InObj As Object) As Object
        Dim strRet As Boolean = False

        Try
            If InObj Is DBNull.Value Then
                Return DBNull.Value
            ElseIf IsNothing(InObj) Then
                Return DBNull.Value
            End If
            If IsNumeric(InObj.Value) Then
                If Convert.ToInt32(InObj.Value) = 1 Then
                    strRet = True
                Else
                    strRet = False
                End If
            Else
                strRet = Not Convert.ToInt32(InObj.Value) = 0
            End If
        Catch ex As Exception
            Return DBNull.Value
        End Try
        Return strRet
    End Function

    ''' <summary>
    ''' データベース関連の関数(pfsObjToDateTime)
    ''' </summary>
    ''' <param name="InObj">項目名</param>
    ''' <param name="strDefoltTime">String</param>
    ''' <returns>処理結果</returns>
    Public Function pfsObjToDateTime(InObj As Object, Optional strDefoltTime As String = "") As DateTime
        ' The fallback is built before the Try, so a strDefoltTime that is not date text throws to
        ' the caller instead of being caught.
        Dim strRet As DateTime = Convert.ToDateTime("1970/01/01")

        ' strDefoltTime must not be Nothing, since Equals is called on it; an empty default keeps
        ' 1970/01/01 and any other text becomes the fallback.
        If strDefoltTime.Equals(String.Empty) = True Then
            strRet = Convert.ToDateTime("1970/01/01")
        Else
            strRet = Convert.ToDateTime(strDefoltTime)
        End If

        Try
            If InObj Is DBNull.Value Then
                Return strRet
            ElseIf IsNothing(InObj) Then
                Return strRet
            End If
            ' Input that IsDate rejects leaves the fallback in place rather than failing.
            If IsDate(InObj) Then
                strRet = Convert.ToDateTime(InObj)
            End If
        Catch ex As Exception
            Return strRet
        End Try
        Return strRet
    End Function

    ''' <summary>
    ''' Returns text: empty for missing, unreadable or failing input, the fallback's text when Value
    ''' is not a date, and otherwise the parsed date formatted with the current culture.
    ''' </summary>
    Public Function pfsObjToDateTime_Ora(InObj As Object, Optional strDefoltTime As String = "") As String
        Dim strRet As DateTime = Convert.ToDateTime("1970/01/01")

        ' The default is parsed outside the Try here too, so bad default text throws to the
        ' caller.
        If strDefoltTime.Equals(String.Empty) = True Then
            strRet = Convert.ToDateTime("1970/01/01")
        Else
            strRet = Convert.ToDateTime(strDefoltTime)
        End If

        Try
            If InObj Is DBNull.Value Then
                Return String.Empty
            ElseIf IsNothing(InObj) Then
                Return String.Empty
            End If
            If IsDate(InObj.value.ToString) Then
                strRet = Convert.ToDateTime(InObj.value.ToString)
            End If
        Catch ex As Exception
            Return String.Empty
        End Try
        Return strRet.ToString
    End Function

    ''' <summary>
    ''' データベース変換関連メソッド(ChangeToStringForDBPara)
    ''' <para>文字列に変換するメソッド</para>
    ''' </summary>
    ''' <param name="objInObj">項目名</param>
    ''' <returns>処理結果</returns>
    Public Function ChangeToStringForDBPara(ByVal objInObj As Object) As Object

        ' DBNull and Nothing both become DBNull.Value so the result can be assigned directly as a
        ' parameter value.
        If objInObj Is DBNull.Value Then
            Return DBNull.Value
        End If

        If IsNothing(objInObj) Then
            Return DBNull.Value
        End If

        ' Anything else is passed as its ToString text, with no trimming or length check.
        Return objInObj.ToString

    End Function

    ''' <summary>
    ''' Same as ChangeToStringForDBPara, except that the exact marker "_NULL_" becomes an empty
    ''' string, kept distinct from DBNull.Value.
    ''' </summary>
    Public Function ChangeToStringForDBPara2(ByVal objInObj As Object) As Object

        If objInObj Is DBNull.Value Then
            Return DBNull.Value
        End If

        If IsNothing(objInObj) Then
            Return DBNull.Value
        End If

        If objInObj.ToString.Equals("_NULL_") Then
            Return String.Empty
        End If

        Return objInObj.ToString

    End Function

    ''' <summary>
    ''' Here the "_NULL_" marker becomes the single character "*" instead of an empty string.
    ''' </summary>
    Public Function ChangeToStringForDBPara3(ByVal objInObj As Object) As Object

        If objInObj Is DBNull.Value Then
            Return DBNull.Value
        End If

        If IsNothing(objInObj) Then
            Return DBNull.Value
        End If

        If objInObj.ToString.Equals("_NULL_") Then
            Return "*"
        End If

        Return objInObj.ToString

    End Function

    ''' <summary>
    ''' データベース変換関連メソッド(ChangeToStringForDBPara)
    ''' <para>文字列に変換するメソッド</para>
    ''' </summary>
    ''' <param name="objInObj">項目名</param>
    ''' <param name="flgTrim">項目名</param>
    ''' <returns>処理結果</returns>
    Public Function ChangeToStringForDBPara(ByVal objInObj As Object, flgTrim As Boolean) As Object

        If objInObj Is DBNull.Value Then
            Return DBNull.Value
        End If

        If IsNothing(objInObj) Then
            Return DBNull.Value
        End If

        ' Trim is the Visual Basic function and removes leading and trailing spaces only; with
        ' flgTrim False this overload behaves like the one-argument version.
        If flgTrim = True Then
            Return Trim(objInObj.ToString)
        End If

        Return objInObj.ToString

    End Function

    ''' <summary>
    ''' データベース変換関連メソッド(ChangeToCharForDBPara)
    ''' <para>Charに変換するメソッド</para>
    ''' </summary>
    ''' <param name="objInObj">項目名</param>
    ''' <returns>処理結果</returns>
    Public Function ChangeToCharForDBPara(ByVal objInObj As Object) As Object

        If objInObj Is DBNull.Value Then
            Return DBNull.Value
        End If

        If IsNothing(objInObj) Then
            Return DBNull.Value
        End If

        ' Only one-character text becomes a Char; an empty string and "AB" both yield
        ' DBNull.Value, so longer input is never truncated.
        If objInObj.ToString.Length = 1 Then
            Return Convert.ToChar(objInObj.ToString)
        End If

        Return DBNull.Value

    End Function

    ''' <summary>
    ''' データベース変換関連メソッド(ChangeToDateTimeForDBPara)
    ''' <para>日付に変換するメソッド</para>
    ''' </summary>
    ''' <param name="objInObj">項目名</param>
    ''' <param name="strDefoltTime">String</param>
    ''' <returns>処理結果</returns>
    Public Function ChangeToDateTimeForDBPara(ByVal objInObj As Object, ByVal strDefoltTime As String) As DateTime
        ' Every fallback path converts strDefoltTime, so callers must pass text Convert.ToDateTime
        ' accepts; unlike pfsObjToDateTime, nothing here is caught.
        If objInObj Is DBNull.Value Then
            Return Convert.ToDateTime(strDefoltTime)
        End If

        If IsNothing(objInObj) Then
            Return Convert.ToDateTime(strDefoltTime)
        End If

        ' IsDate and DateTime.Parse both read the text with the current culture, so text that
        ' passes the check parses the same way.
        If IsDate(objInObj.ToString) Then
            Return DateTime.Parse(objInObj.ToString)
        End If

        Return Convert.ToDateTime(strDefoltTime)

    End Function

    ''' <summary>
    ''' データベース変換関連メソッド(ChangeToIntegerForDBPara)
    ''' <para>数字に変換するメソッド(Integer)</para>
    ''' </summary>
    ''' <param name="objInObj">項目名</param>
    ''' <returns>処理結果</returns>
    Public Function ChangeToIntegerForDBPara(ByVal objInObj As Object) As Object
        ' Returns a boxed Integer or DBNull.Value for use as a parameter value.
        If objInObj Is DBNull.Value Then
            Return DBNull.Value
        End If

        If IsNothing(objInObj) Then
            Return DBNull.Value
        End If

        ' Only whole-number text within Int32 range parses; text IsNumeric accepts but
        ' Integer.Parse rejects, such as "2.5", raises an exception to the caller, since nothing
        ' here is caught.
        If IsNumeric(objInObj.ToString) Then
            Return Integer.Parse(objInObj.ToString)
        End If

        Return DBNull.Value
    End Function

    ''' <summary>
    ''' Adds the "_NULL_" marker check ahead of the numeric test and maps it to DBNull.Value like
    ''' any missing value.
    ''' </summary>
    Public Function ChangeToIntegerForDBPara2(ByVal objInObj As Object) As Object
        If objInObj Is DBNull.Value Then
            Return DBNull.Value
        End If

        If IsNothing(objInObj) Then
            Return DBNull.Value
        End If

        If objInObj.ToString.Equals("_NULL_") Then
            Return DBNull.Value
        End If

        If IsNumeric(objInObj.ToString) Then
            Return Integer.Parse(objInObj.ToString)
        End If

        Return DBNull.Value
    End Function

    ''' <summary>
    ''' データベース変換関連メソッド(ChangeToDecForDBPara)
    ''' <para>数字に変換するメソッド(Decimal)</para>
    ''' </summary>
    ''' <param name="objInObj">項目名</param>
    ''' <returns>処理結果</returns>
    Public Function ChangeToDecForDBPara(ByVal objInObj As Object) As Object
        ' Decimal.Parse accepts fractional text, so "3.25" becomes 3.25; anything IsNumeric
        ' rejects becomes DBNull.Value.
        If objInObj Is DBNull.Value Then
            Return DBNull.Value
        End If

        If IsNothing(objInObj) Then
            Return DBNull.Value
        End If

        If IsNumeric(objInObj.ToString) Then
            Return Decimal.Parse(objInObj.ToString)
        End If

        Return DBNull.Value
    End Function

    ''' <summary>
    ''' Decimal counterpart of ChangeToIntegerForDBPara2, with "_NULL_" treated as missing.
    ''' </summary>
    Public Function ChangeToDecForDBPara2(ByVal objInObj As Object) As Object
        If objInObj Is DBNull.Value Then
            Return DBNull.Value
        End If

        If IsNothing(objInObj) Then
            Return DBNull.Value
        End If

        If objInObj.ToString.Equals("_NULL_") Then
            Return DBNull.Value
        End If

        If IsNumeric(objInObj.ToString) Then
            Return Decimal.Parse(objInObj.ToString)
        End If

        Return DBNull.Value
    End Function

    ''' <summary>
    ''' データベース変換関連メソッド(ChangeToSingleForDBPara)
    ''' <para>数字に変換するメソッド(Single)</para>
    ''' </summary>
    ''' <param name="objInObj">項目名</param>
    ''' <returns>処理結果</returns>
    Public Function ChangeToSingleForDBPara(ByVal objInObj As Object) As Object
        ' Single keeps about seven significant digits, so "1.23456789" comes back rounded to
        ' roughly 1.234568.
        If objInObj Is DBNull.Value Then
            Return DBNull.Value
        End If

        If IsNothing(objInObj) Then
            Return DBNull.Value
        End If

        If IsNumeric(objInObj.ToString) Then
            Return Single.Parse(objInObj.ToString)
        End If

        Return DBNull.Value
    End Function

    ''' <summary>
    ''' データベース変換関連メソッド(ChangeToStringForMDBPara)
    ''' <para>文字列に変換するメソッド</para>
    ''' </summary>
    ''' <param name="objInObj">項目名</param>
    ''' <returns>処理結果</returns>
    Public Function ChangeToStringForMDBPara(ByVal objInObj As Object) As Object

        ' Builds a quoted SQL string literal for statements assembled as text; missing input
        ' becomes an empty string, so nothing is written where the value would go.
        If objInObj Is DBNull.Value Then
            Return String.Empty
        End If

        If IsNothing(objInObj) Then
            Return String.Empty
        End If

        ' Each single quote is doubled so the text stays one literal: it's becomes 'it''s'.
        Return "'" + objInObj.ToString().Replace("'", "''") + "'"

    End Function

    ''' <summary>
    ''' Uses the same quoting, but missing input becomes the unquoted keyword NULL so the statement
    ''' stays complete.
    ''' </summary>
    Public Function ChangeToStringForMDBPara2(ByVal objInObj As Object) As Object

        If objInObj Is DBNull.Value Then
            Return "NULL"
        End If

        If IsNothing(objInObj) Then
            Return "NULL"
        End If

        Return "'" + objInObj.ToString().Replace("'", "''") + "'"

    End Function

    ''' <summary>
    ''' データベース変換関連メソッド(ChangeToIntegerForMDBPara)
    ''' <para>数字に変換するメソッド(Integer)</para>
    ''' </summary>
    ''' <param name="objInObj">項目名</param>
    ''' <returns>処理結果</returns>
    Public Function ChangeToIntegerForMDBPara(ByVal objInObj As Object) As Object
        ' Numbers go into SQL unquoted, so the result is a boxed Integer for valid input and an
        ' empty string otherwise, for callers to concatenate into text.
        If objInObj Is DBNull.Value Then
            Return String.Empty
        End If

        If IsNothing(objInObj) Then
            Return String.Empty
        End If

        If IsNumeric(objInObj.ToString) Then
            Return Integer.Parse(objInObj.ToString)
        End If

        Return String.Empty
    End Function

    ''' <summary>
    ''' Missing or non-numeric input yields the keyword NULL, while "42" yields the Integer 42,
    ''' which concatenates as 42.
    ''' </summary>
    Public Function ChangeToIntegerForMDBPara2(ByVal objInObj As Object) As Object
        If objInObj Is DBNull.Value Then
            Return "NULL"
        End If

        If IsNothing(objInObj) Then
            Return "NULL"
        End If

        If IsNumeric(objInObj.ToString) Then
            Return Integer.Parse(objInObj.ToString)
        End If

        Return "NULL"
    End Function

    ''' <summary>
    ''' データベース変換関連メソッド(ChangeToDecForMDBPara)
    ''' <para>数字に変換するメソッド(Decimal)</para>
    ''' </summary>
    ''' <param name="objInObj">項目名</param>
    ''' <returns>処理結果</returns>
    Public Function ChangeToDecForMDBPara(ByVal objInObj As Object) As Object
        ' When the returned Decimal is concatenated, it formats with the current culture, so its
        ' decimal separator depends on the machine.
        If objInObj Is DBNull.Value Then
            Return String.Empty
        End If

        If IsNothing(objInObj) Then
            Return String.Empty
        End If

        If IsNumeric(objInObj.ToString) Then
            Return Decimal.Parse(objInObj.ToString)
        End If

        Return String.Empty
    End Function

    ''' <summary>
    ''' Decimal form of ChangeToIntegerForMDBPara2, with the keyword NULL for missing or non-numeric
    ''' input.
    ''' </summary>
    Public Function ChangeToDecForMDBPara2(ByVal objInObj As Object) As Object
        If objInObj Is DBNull.Value Then
            Return "NULL"
        End If

        If IsNothing(objInObj) Then
            Return "NULL"
        End If

        If IsNumeric(objInObj.ToString) Then
            Return Decimal.Parse(objInObj.ToString)
        End If

        Return "NULL"
    End Function

    ''' <summary>
    ''' データベース変換関連メソッド(ChangeToDateTimeForMDBPara)
    ''' <para>Accessの日付型に変換するメソッド</para>
    ''' </summary>
    ''' <param name="objInObj">項目名</param>
    ''' <returns>処理結果</returns>
    Public Function ChangeToDateTimeForMDBPara(ByVal objInObj As Object) As String
        ' The date is written in quotes in a fixed year-month-day, 24-hour pattern; the slash in
        ' the format stands for the culture's date separator, so the output follows the machine
        ' setting.
        If objInObj Is DBNull.Value Then
            Return String.Empty
        End If

        If IsNothing(objInObj) Then
            Return String.Empty
        End If

        If IsDate(objInObj.ToString) Then
            Return "'" + DateTime.Parse(objInObj.ToString).ToString("yyyy/MM/dd HH:mm:ss") + "'"
        End If

        Return String.Empty
    End Function

    ''' <summary>
    ''' Uses the same formatting, but missing or non-date input becomes the unquoted keyword NULL.
    ''' </summary>
    Public Function ChangeToDateTimeForMDBPara2(ByVal objInObj As Object) As String
        If objInObj Is DBNull.Value Then
            Return "NULL"
        End If

        If IsNothing(objInObj) Then
            Return "NULL"
        End If

        If IsDate(objInObj.ToString) Then
            Return "'" + DateTime.Parse(objInObj.ToString).ToString("yyyy/MM/dd HH:mm:ss") + "'"
        End If

        Return "NULL"
    End Function

End Class
