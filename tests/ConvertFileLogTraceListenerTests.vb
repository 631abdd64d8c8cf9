''' <summary>
''' Checks what the logging listener writes to disk by having each test log through a fresh listener
''' in its own temporary folder, close it, then read run.log back as lines. LogLines fixes that
''' create, write, close, read order for every test. TimePrefix is shared by the pattern assertions
''' so that each expected line must start with a timestamp and a tab. The tests cover reopening an
''' existing log, plain lines, padding of record numbers, and logging of nested exceptions.
''' </summary>
Public Class ConvertFileLogTraceListenerTests

    ''' <summary>
    ''' Matches a four-digit year, slash-separated month and day, a space, a colon-separated time,
    ''' then a tab, anchored at the line start.
    ''' </summary>
    Private Const TimePrefix As String = "^\d{4}/\d\d/\d\d \d\d:\d\d:\d\d\t"

    Private Shared Function NewFolder() As String
        ' A random folder per test keeps the tests' run.log files apart.
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    End Function

    ' Runs one conversion's logging into the folder and reads back <base>.log.
    Private Shared Function LogLines(ByVal folder As String, ByVal write As Action(Of ConvertFileLogTraceListener)) As String()
        Dim log As New ConvertFileLogTraceListener(folder, "run")
        write(log)
        ' Closing before reading makes sure the lines have reached the file.
        log.Close()
        Return File.ReadAllLines(Path.Combine(folder, "run.log"))
    End Function

    <Fact>
    Public Sub SecondListenerStartsTheLogFileAnew()
        Dim folder = NewFolder()
        LogLines(folder, Sub(log) log.WriteLine("first"))
        ' Same folder and base name as before, so a single line shows the earlier file was
        ' replaced rather than appended to.
        Dim lines = LogLines(folder, Sub(log) log.WriteLine("second"))
        Assert.Single(lines)
        Assert.EndsWith(vbTab & "second", lines(0))
    End Sub

    <Fact>
    Public Sub WriteLinePrefixesTimeAndTab()
        Assert.Matches(TimePrefix & "x$", LogLines(NewFolder(), Sub(log) log.WriteLine("x")).Single())
    End Sub

    <Fact>
    Public Sub WriteRecordErrorPadsRecordNumberToFive()
        Dim lines = LogLines(NewFolder(), Sub(log)
                                              log.WriteRecordError(12, "a,b", "bad")
                                              ' The number 12 is right-aligned to width five;
                                              ' 1234567 is longer than five digits and appears
                                              ' whole, not cut.
                                              log.WriteRecordError(1234567, "c", "long")
                                          End Sub)
        Assert.Matches(TimePrefix & "レコード異常\t   12 行目\tbad\ta,b$", lines(0))
        Assert.Matches(TimePrefix & "レコード異常\t1234567 行目\tlong\tc$", lines(1))
    End Sub

    <Fact>
    Public Sub WriteExceptionInfoWritesEachExceptionOutermostFirst()
        Dim lines = LogLines(NewFolder(), Sub(log)
                                              log.WriteExceptionInfo(New Exception("outer", New Exception("inner")))
                                              ' Passing Nothing adds no line, so exactly two lines
                                              ' remain: the outer exception, then the inner one.
                                              log.WriteExceptionInfo(Nothing)
                                          End Sub)
        Assert.Equal(2, lines.Length)
        Assert.Matches(TimePrefix & "outer ", lines(0))
        Assert.Matches(TimePrefix & "inner ", lines(1))
    End Sub

End Class
