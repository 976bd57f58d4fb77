Imports Ionic.Zip
Public Class clsZipper

    ''' <summary>
    ''' ファイルパスに設定されているファイルをzipにする
    ''' </summary>
    ''' <param name="filePath">zipにしたいファイルのあるパス</param>
    ''' <param name="fileName">zipにしたいファイル名</param>
    ''' <returns>作成したzipファイル名</returns>
    Public Shared Function setzip(ByVal filePath As String, ByVal fileName As String, Optional ByVal password As String = "") As String
        ' Entry names are encoded as UTF-8, and Using disposes the archive once it has been saved.
        Using zc As New ZipFile(System.Text.Encoding.GetEncoding("utf-8"))
            '圧縮率を上げる
            zc.CompressionLevel = Ionic.Zlib.CompressionLevel.BestCompression
            '圧縮するファイルの相対パス
            If password <> "" Then
                zc.Password = password
            End If
            ' fileName is used as the selection criteria inside the filePath folder, without
            ' subfolders, and matching files are placed at the archive root.
            zc.AddSelectedFiles(fileName, filePath, "", False)
            Dim zipFileName As String
            zipFileName = fileName & ".zip"
            '圧縮先のファイル名
            zc.Save(filePath & zipFileName)
            Return zipFileName
        End Using
    End Function

End Class
