' Extends the Visual Basic FileLogTraceListener so that each conversion run logs to its own file
' in a folder the caller chooses. Every entry passes through the overridden WriteLine, which
' prefixes the local time and a tab. Record errors become tab-separated lines, with the record
' number right-aligned to five characters (12 becomes "   12"; longer numbers are not cut).
Imports Microsoft.VisualBasic.Logging

''' <summary>
''' ロガー
''' </summary>
Public Class ConvertFileLogTraceListener
    Inherits FileLogTraceListener

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Sub New(ByVal logDirPath As String, ByVal logBaseName As String)

        ' Each line is flushed as soon as it is written, so entries made before a crash stay
        ' in the file.
        Me.AutoFlush = True

        ' ログファイルの保存場所
        Me.Location = Global.Microsoft.VisualBasic.Logging.LogFileLocation.Custom
        ' CustomLocation is only used because Location was set to Custom just above.
        Me.CustomLocation = logDirPath
        Me.BaseFileName = logBaseName

        '過去のログに追記せず、新規ファイルへ書き込む
        Me.Append = False

    End Sub

    ''' <summary>
    ''' メッセージをログファイルに書き込む
    ''' </summary>
    Public Overrides Sub WriteLine(ByVal message As String)

        ' 時刻を付与して書き込む
        MyBase.WriteLine(String.Format _
            ("{0}{1}{2}", Date.Now.ToString("yyyy/MM/dd HH:mm:ss"), vbTab, message))

    End Sub

    ''' <summary>
    ''' レコード異常をログファイルに書き込む
    ''' </summary>
    ''' <param name="recordNo">レコードNo</param>
    ''' <param name="recordStr">レコード文字列</param>
    ''' <param name="message">エラー原因</param>
    Public Sub WriteRecordError(ByVal recordNo As Integer, _
                                ByVal recordStr As String, ByVal message As String)

        ' 書き込み
        Me.WriteLine _
            (String.Format("レコード異常{0}{1} 行目{2}{3}{4}{5}", _
                           vbTab, recordNo.ToString.PadLeft(5), vbTab, message, vbTab, recordStr))

    End Sub

    ''' <summary>
    ''' 例外情報をログファイルに書き込む
    ''' </summary>
    Public Sub WriteExceptionInfo(ByVal ex As Exception)

        ' 最も内側の例外に至るまで繰り返し
        While Not ex Is Nothing

            ' Message, Source and TargetSite are joined with spaces, and a Nothing TargetSite
            ' formats as empty text.
            With ex

                ' 例外情報書き込み
                Me.WriteLine _
                    (String.Format("{0} {1} {2}", _
                                   .Message, .Source, .TargetSite))

            End With

            ' The loop ends when InnerException is Nothing. An outer exception wrapping one
            ' inner exception gives two lines, outer first, and passing Nothing writes no
            ' lines.
            ex = ex.InnerException

        End While

    End Sub

End Class
