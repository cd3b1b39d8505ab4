''' <summary>
''' Checks CommonTool.ComTool's value converters through one shared instance, each Fact a run of
''' input and expected-output pairs. The DBPara family turns form values into bind values:
''' DBNull.Value for missing or unparsable input, and its own mapping of the _NULL_ marker in each
''' variant. The MDBPara family renders SQL literal text, with quotes doubled and either NULL or an
''' empty string for missing values. The pfsObjTo family falls back to a default instead of
''' throwing, and the _Ora family reads a Value member from its argument.
''' </summary>
Public Class ComToolTests

    Private ReadOnly clsComTool As New CommonTool.ComTool

    <Fact>
    Public Sub DBParametersGiveDBNullForMissingValuesAndMapTheNullMarker()
        Assert.Equal("12", clsComTool.ChangeToStringForDBPara(12))
        Assert.Equal(DBNull.Value, clsComTool.ChangeToStringForDBPara(DBNull.Value))
        Assert.Equal(DBNull.Value, clsComTool.ChangeToStringForDBPara(Nothing))
        ' The True argument trims both ends, so " a b " becomes "a b" and the inner space stays.
        Assert.Equal("a b", clsComTool.ChangeToStringForDBPara(" a b ", True))
        ' The _NULL_ marker maps differently in each variant: an empty string for the string
        ' variant 2, an asterisk for variant 3, and DBNull for the integer variant 2.
        Assert.Equal(String.Empty, clsComTool.ChangeToStringForDBPara2("_NULL_"))
        Assert.Equal("*", clsComTool.ChangeToStringForDBPara3("_NULL_"))
        Assert.Equal(DBNull.Value, clsComTool.ChangeToIntegerForDBPara2("_NULL_"))
        Assert.Equal("x"c, clsComTool.ChangeToCharForDBPara("x"))
        ' Input longer than one character gives DBNull, not its first character.
        Assert.Equal(DBNull.Value, clsComTool.ChangeToCharForDBPara("xy"))
        Assert.Equal(7, clsComTool.ChangeToIntegerForDBPara("7"))
        Assert.Equal(DBNull.Value, clsComTool.ChangeToIntegerForDBPara("seven"))
        Assert.Equal(1.5D, clsComTool.ChangeToDecForDBPara("1.5"))
    End Sub

    <Fact>
    Public Sub TextThatIsNumericButNotAnIntegerThrowsToTheCaller()
        ' Unlike a word such as "seven", which gives DBNull, numeric text that is not an integer
        ' throws FormatException, and 3000000000 is past Integer's range, so it throws
        ' OverflowException.
        Assert.Throws(Of FormatException)(Function() clsComTool.ChangeToIntegerForDBPara("1.5"))
        Assert.Throws(Of OverflowException)(Function() clsComTool.ChangeToIntegerForMDBPara2("3000000000"))
    End Sub

    <Fact>
    Public Sub DesktopDatabaseLiteralsDoubleQuotesAndWriteNullOrEmpty()
        Assert.Equal("'O''Neil'", clsComTool.ChangeToStringForMDBPara("O'Neil"))
        Assert.Equal(String.Empty, clsComTool.ChangeToStringForMDBPara(DBNull.Value))
        Assert.Equal("NULL", clsComTool.ChangeToStringForMDBPara2(Nothing))
        Assert.Equal(String.Empty, clsComTool.ChangeToIntegerForMDBPara("x"))
        Assert.Equal("NULL", clsComTool.ChangeToDecForMDBPara2("x"))
        Assert.Equal("NULL", clsComTool.ChangeToDateTimeForMDBPara2("not a date"))
    End Sub

    <Fact>
    Public Sub ObjToConversionsFallBackInsteadOfThrowing()
        Assert.Equal(String.Empty, clsComTool.pfsObjToStr(DBNull.Value))
        ' The result depends on the argument's type: the string "2.5" gives 0, while the Double
        ' 2.5 gives 2.
        Assert.Equal(0, clsComTool.pfsObjToInt("2.5"))
        Assert.Equal(2, clsComTool.pfsObjToInt(2.5))
        Assert.Equal(0D, clsComTool.pfsObjToDec("abc"))
        Assert.False(clsComTool.pfsObjToBln(2))
        Assert.True(clsComTool.pfsObjToBln("1"))
        ' An unparsable date falls back to 1 January 1970.
        Assert.Equal(New DateTime(1970, 1, 1), clsComTool.pfsObjToDateTime("not a date"))
    End Sub

    <Fact>
    Public Sub OraVariantsReadTheValueMember()
        Assert.Equal("abc", clsComTool.pfsObjToStr_Ora(New With {.Value = "abc"}))
        ' An argument with no Value member gives an empty string instead of throwing.
        Assert.Equal(String.Empty, clsComTool.pfsObjToStr_Ora("no Value member"))
        Assert.Equal("42", clsComTool.pfsObjToInt_Ora(New With {.Value = "42"}))
        Assert.Equal(DBNull.Value, clsComTool.pfsObjToInt_Ora(New With {.Value = "x"}))
        Assert.Equal("12.50", clsComTool.pfsObjToDec_Ora(New With {.Value = "12.50"}))
        Assert.Equal(True, clsComTool.pfsObjToBln_Ora(New With {.Value = 1}))
        Assert.Equal(DBNull.Value, clsComTool.pfsObjToBln_Ora(New With {.Value = DBNull.Value}))
        Assert.Equal(String.Empty, clsComTool.pfsObjToDateTime_Ora(DBNull.Value))
    End Sub

End Class
