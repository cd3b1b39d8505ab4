''' <summary>
''' MessageTool and LogTool on a message.xml and setting.xml of the test's own.
''' </summary>
Public Class MessageLogTests

    ''' <summary>
    ''' The stamp that starts each timed log line: yyyy/MM/dd HH:mm:ss followed directly by a colon.
    ''' </summary>
    Private Const STAMP As String = "^\d{4}/\d\d/\d\d \d\d:\d\d:\d\d:"
    Private ReadOnly clsLog As New CommonTool.LogTool

    ''' <summary>
    ''' Both XML files are written by relative path after NewWorkFolder, and InitLog runs last, once
    ''' setting.xml names the logs folder.
    ''' </summary>
    Public Sub New()
        NewWorkFolder()
        File.WriteAllText("message.xml",
            "<MSGROOT><MESSAGE>" &
            "<INFOMATION><INF0001>[1] を [2] に [1]</INF0001></INFOMATION>" &
            "<WARNING><WAR0101>注意 [3][4]</WAR0101></WARNING>" &
            "<ERROR><ERR9999>不明</ERR9999></ERROR>" &
            "</MESSAGE></MSGROOT>")
        File.WriteAllText("setting.xml", "<SETTING><CommonTool><LogTool><PathName>logs</PathName></LogTool></CommonTool></SETTING>")
        Directory.CreateDirectory("logs")
        clsLog.InitLog("Job")
    End Sub

    Private Shared Function LogLines() As String()
        ' One log per job name and day, Job_yyyyMMdd.log in logs, decoded as Shift_JIS.
        Return File.ReadAllLines("logs" & "\" & "Job_" & Now.ToString("yyyyMMdd") & ".log", Text.Encoding.GetEncoding("Shift_JIS"))
    End Function

    <Fact>
    Public Sub MessagesAreFoundByTheSectionOfTheirPrefix()
        Dim clsMsg As New CommonTool.MessageTool
        Assert.Equal("注意 [3][4]", clsMsg.GetMsgText("WAR0101"))
        ' Lookup is case-sensitive. E1 is no ID in message.xml, yet it gets 不明 from ERR9999, the
        ' only ERROR entry.
        Assert.Equal(String.Empty, clsMsg.GetMsgText("war0101"))
        Assert.Equal("不明", clsMsg.GetMsgText("E1"))
    End Sub

    <Fact>
    Public Sub LogLinesCarryTimeLevelAndFilledPlaceholders()
        ' INF0001 uses [1] twice, so A fills both places. WAR0101 with only strOpt3 set gives 注意
        ' x, because the unset [4] becomes empty.
        clsLog.psLogWright("INF0001", 0, "A", "B")
        clsLog.psLogWright("WAR0101", 1, strOpt3:="x")
        clsLog.psLogWright("ERR9999", 9)
        ' Level 5 still logs as WAR, so the label follows the ID's prefix.
        clsLog.psLogWright("WAR0101", 5)

        Dim lines As String() = LogLines()
        Assert.Matches(STAMP & " INF -A を B に A$", lines(0))
        Assert.Matches(STAMP & " WAR -注意 x$", lines(1))
        Assert.Matches(STAMP & " ERR -不明$", lines(2))
        Assert.Matches(STAMP & " WAR -注意 $", lines(3))
    End Sub

    <Fact>
    Public Sub FreeLinesAreWrittenWithOrWithoutTheTime()
        ' Without the flag the text is written bare; True puts the stamp right before the text,
        ' with no level label.
        clsLog.psLogWright_Free("そのまま")
        clsLog.psLogWright_Free("時刻付き", True)

        Dim lines As String() = LogLines()
        Assert.Equal("そのまま", lines(0))
        Assert.Matches(STAMP & "時刻付き$", lines(1))
    End Sub

End Class
