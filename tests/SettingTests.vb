''' <summary>
''' XMLTool and the three readers over it.
''' </summary>
Public Class SettingTests

    ''' <summary>
    ''' The initializer runs for each test instance, so files named without a path are written in a
    ''' new empty folder.
    ''' </summary>
    Private ReadOnly strDir As String = NewWorkFolder()

    <Fact>
    Public Sub AWrittenKeyReadsBackAndAMissingKeyGivesTheDefault()
        Dim clsXml As New CommonTool.XMLTool("setting.xml")
        Assert.True(clsXml.WriteProfileString("SETTING", "OutMstDataTool", "DBAccessOra", "UserID", "first"))
        ' The second write replaces the first value rather than adding a key, as the count of
        ' UserID elements confirms.
        Assert.True(clsXml.WriteProfileString("SETTING", "OutMstDataTool", "DBAccessOra", "UserID", "second"))
        Assert.True(clsXml.WriteProfileString("SETTING", "OutMstDataTool", "DBAccessOra", "Source", "host"))

        Dim clsSetting As New CommonTool.ReadSettingFile
        ' ReadSettingFile takes no path and reads setting.xml under the SETTING root written
        ' above.
        Assert.Equal("second", clsSetting.GetIniData("OutMstDataTool", "DBAccessOra", "UserID"))
        Assert.Equal("host", clsSetting.GetIniData("OutMstDataTool", "DBAccessOra", "Source", "default"))
        Assert.Equal("default", clsSetting.GetIniData("OutMstDataTool", "DBAccessOra", "Password", "default"))
        ' A missing section with no default given reads as an empty string.
        Assert.Equal(String.Empty, clsSetting.GetIniData("OutMstDataTool", "Missing", "UserID"))
        Assert.Equal(1, File.ReadAllText("setting.xml").Split({"<UserID>"}, StringSplitOptions.None).Length - 1)

        ' ReadSQLFile takes a full path, and the root name is given on each call, so the absent
        ' OTHER root falls back to "none".
        Dim clsSql As New CommonTool.ReadSQLFile(Path.Combine(strDir, "setting.xml"))
        Assert.Equal("host", clsSql.GetIniData("SETTING", "OutMstDataTool", "DBAccessOra", "Source"))
        Assert.Equal("none", clsSql.GetIniData("OTHER", "OutMstDataTool", "DBAccessOra", "Source", "none"))
    End Sub

    <Fact>
    Public Sub EmptyNamesWriteNothing()
        Dim clsXml As New CommonTool.XMLTool("empty.xml")
        Assert.False(clsXml.WriteProfileString("ROOT", "", "SEC", "KEY", "v"))
        ' A write rejected for an empty node name creates no file at all.
        Assert.False(File.Exists("empty.xml"))
        Assert.Equal("d", clsXml.GetProfileString("ROOT", "NODE", "", "KEY", "d"))
    End Sub

    <Fact>
    Public Sub ADefinitionFileIsWrittenAndReadByPath()
        Dim clsDef As New CommonTool.ReadDataDefinition("definition.xml")
        Assert.True(clsDef.SetSettingData("DEF", "NODE", "SEC", "KEY", "値"))
        ' A second instance on the same path reads the value back, so SetSettingData saved it to
        ' the file.
        Assert.Equal("値", New CommonTool.ReadDataDefinition("definition.xml").GetSettingData("DEF", "NODE", "SEC", "KEY"))
        Assert.Equal("d", clsDef.GetSettingData("DEF", "NODE", "SEC", "OTHER", "d"))
        Assert.False(clsDef.SetSettingData("DEF", "", "SEC", "KEY", "v"))
    End Sub

End Class
