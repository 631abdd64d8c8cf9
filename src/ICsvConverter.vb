' 変換モジュールインタフェース

Public Interface ICsvConverter

    ''' <summary>
    ''' 変換処理ID
    ''' </summary>
    ReadOnly Property ID As String

    ''' <summary>
    ''' ソースファイル形式名
    ''' </summary>
    ReadOnly Property SourceFormatName As String

    ''' <summary>
    ''' 出力ファイル形式名
    ''' </summary>
    ReadOnly Property OutputFormatName As String

    ''' <summary>
    ''' 指定されたファイルが変換対象かどうか
    ''' </summary>
    Function IsTargetFile(ByVal path As String) As Boolean

    ''' <summary>
    ''' ファイル変換
    ''' </summary>
    ''' <param name="srcPath">ソースファイルパス</param>
    ''' <param name="outputPath">出力ファイルパス</param>
    ''' <param name="logDirPath">ログ出力先ディレクレクトリパス</param>
    ''' <param name="logBaseName">ログファイル名</param>
    ''' <returns>0:成功, 1:失敗, 2:スキップ</returns>
    Function Convert _
        (ByVal srcPath As String, ByVal outputPath As String, _
         ByVal logDirPath As String, ByVal logBaseName As String) As Integer

End Interface
