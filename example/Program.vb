' Example converter module: CSV in, tab-separated text out, logging through ConvertFileLogTraceListener.
Public Class CsvToTsvConverter
    Implements ICsvConverter

    Public ReadOnly Property ID As String = "CsvToTsv" Implements ICsvConverter.ID
    Public ReadOnly Property SourceFormatName As String = "CSV" Implements ICsvConverter.SourceFormatName
    Public ReadOnly Property OutputFormatName As String = "TSV" Implements ICsvConverter.OutputFormatName

    Public Function IsTargetFile(ByVal path As String) As Boolean Implements ICsvConverter.IsTargetFile
        Return path.EndsWith(".csv", StringComparison.OrdinalIgnoreCase)
    End Function

    Public Function Convert(ByVal srcPath As String, ByVal outputPath As String, _
                            ByVal logDirPath As String, ByVal logBaseName As String) As Integer _
                            Implements ICsvConverter.Convert
        ' Non-CSV paths return 2 before any log file is opened. Otherwise the result is 0 for a
        ' clean run, or 1 if any record was flagged or an exception was caught.
        If Not IsTargetFile(srcPath) Then Return 2
        Dim log As New ConvertFileLogTraceListener(logDirPath, logBaseName)
        Try
            Dim records = File.ReadAllLines(srcPath)
            ' The header's field count is the yardstick for every record. An empty file makes
            ' records(0) throw, which is caught below, logged and returned as 1.
            Dim headerFieldCount = records(0).Split(","c).Length
            Dim result = 0
            Using output As New StreamWriter(outputPath)
                ' The header itself passes through the same check and is written out too.
                For i = 0 To records.Length - 1
                    Dim fields = records(i).Split(","c)
                    ' With a header "a,b,c" (3 fields), the line "1,2" at index 4 is logged as
                    ' record 5. It is still written out, and result stays 1 from then on.
                    If fields.Length <> headerFieldCount Then
                        log.WriteRecordError(i + 1, records(i), "field count differs from the header's")
                        result = 1
                    End If
                    output.WriteLine(String.Join(vbTab, fields))
                Next
            End Using
            Return result
        Catch ex As Exception
            log.WriteExceptionInfo(ex)
            Return 1
        Finally
            ' Runs on every exit path, including both returns, so the log is always closed.
            log.Close()
        End Try
    End Function

End Class

Module Program

    ' Arguments: source path, output path, log folder. The folder is made here, as the listener
    ' does not create it, and handed on as a full path, which Mono's listener needs.
    Sub Main(ByVal args As String())
        Dim logDirPath = Directory.CreateDirectory(args(2)).FullName
        Dim converter As ICsvConverter = New CsvToTsvConverter()
        Console.WriteLine("{0}: {1} -> {2}", converter.ID, converter.SourceFormatName, converter.OutputFormatName)
        ' The log base name is the converter's ID, and the printed number is Convert's result
        ' code.
        Console.WriteLine(converter.Convert(args(0), args(1), logDirPath, converter.ID))
    End Sub

End Module
