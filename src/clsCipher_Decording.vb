Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Web
Imports System.Web.HttpServerUtility
Public Class clsCipher_Decording

    Private key As Byte()
    Private iv As Byte()


    ''' <summary>
    ''' Reads the configured cipher value, decrypts it with C_CIPHER_KEY as the password, and
    ''' derives the 32-byte key and 16-byte iv fields from the result. It must run before any call
    ''' that passes no sKey, because those calls use the fields. The inner DecryptString call passes
    ''' sKey, so it derives its own key and IV and does not need the fields, which are still unset
    ''' at that point.
    ''' </summary>
    Public Sub ini()
        Dim tmp = clsSettingXML._dcXMLValue(ConfigKeys.CipherKey)
        tmp = DecryptString(tmp, clsCipher_Decording.C_CIPHER_KEY)
        GenerateKeyFromPassword(tmp, 256, key, 128, iv)
    End Sub

    ''' <summary>
    ''' パスワードから共有キーと初期化ベクタを作成する
    ''' </summary>
    ''' <param name="password">基になるパスワード</param>
    ''' <param name="keySize">共有キーのサイズ（ビット）</param>
    ''' <param name="key">作成された共有キーが返される</param>
    ''' <param name="blockSize">初期化ベクタのサイズ（ビット）</param>
    ''' <param name="iv">作成された初期化ベクタが返される</param>
    Private Sub GenerateKeyFromPassword(ByVal password As String, ByVal keySize As Integer, ByRef key As Byte(), ByVal blockSize As Integer, ByRef iv As Byte())
        'Rfc2898DeriveBytesオブジェクトを作成してキーとIVを生成する
        'saltは必ず8バイト以上
        Dim salt As Byte() = System.Text.Encoding.UTF8.GetBytes("saltは必ず8バイト以上")
        ' The salt is a fixed literal, so a given password always produces the same key and IV.
        ' This is what lets the decrypt methods rebuild exactly what the encrypt methods used.
        Dim deriveBytes As New System.Security.Cryptography.Rfc2898DeriveBytes(password, salt)
        '反復処理回数（デフォルトは1000）
        deriveBytes.IterationCount = loopCount
        'キーと鍵ベクタを生成
        key = deriveBytes.GetBytes(keySize \ 8)
        ' GetBytes continues one derived byte stream, so the IV is the next 16 bytes after the 32
        ' key bytes; swapping these two calls would change both values for every password.
        iv = deriveBytes.GetBytes(blockSize \ 8)

    End Sub

    ''' <summary>
    ''' ファイルの暗号化
    ''' </summary>
    ''' <param name="sourceFile">暗号化されるファイルのパス</param>
    ''' <param name="destFile">暗号化されたファイルを保存するファイルのパス</param>
    Public Sub EncryptFile(ByVal sourceFile As String, ByVal destFile As String, Optional sKey As String = "")
        ' Streams the source file through an AES encryptor into destFile in 1024-byte chunks;
        ' destFile is created or truncated before any input is read.
        Dim rijndael As New System.Security.Cryptography.RijndaelManaged()
        Dim useKey As Byte() = key
        Dim useIv As Byte() = iv
        ' A non-empty sKey derives a key and IV for this call only; ByRef replaces only the
        ' locals, so the shared fields stay unchanged.
        If sKey <> "" Then
            GenerateKeyFromPassword(sKey, 256, useKey, 128, useIv)
        End If
        'Rijndaelプロバイダであるかどうかは確認せず、Rijndaelを使う

        '共有キーと初期化ベクタを生成
        rijndael.Key = useKey
        ' RijndaelManaged defaults to a 128-bit block, CBC mode and PKCS7 padding, so the 16-byte
        ' IV matches the block size and the output is padded to a multiple of 16 bytes.
        rijndael.IV = useIv

        '出力ストリームの作成
        Dim outFs As New System.IO.FileStream(destFile, System.IO.FileMode.Create, System.IO.FileAccess.Write)
        '暗号化オブジェクトの作成
        Dim encrypto As System.Security.Cryptography.ICryptoTransform = rijndael.CreateEncryptor()
        'CryptoStreamの作成
        Dim cryptStrm As New System.Security.Cryptography.CryptoStream(outFs, encrypto, System.Security.Cryptography.CryptoStreamMode.Write)

        '書き込み時のバッファ用配列
        Dim buf(1023) As Byte
        Dim readSize As Integer

        Dim inFs As System.IO.FileStream = Nothing
        Try
            '暗号化する元となるファイルの読み込み
            inFs = New System.IO.FileStream(sourceFile, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Do
                '読み込み
                readSize = inFs.Read(buf, 0, buf.Length)
                ' Read returns 0 only at end of file, so a short final chunk is still written with
                ' its real length.
                If readSize = 0 Then
                    Exit Do
                End If

                '書き込んでいく
                cryptStrm.Write(buf, 0, readSize)
            Loop
        Finally
            '閉じる
            If inFs IsNot Nothing Then
                inFs.Close()
            End If
            ' Closing the CryptoStream writes the final padded block into outFs, so it must come
            ' before outFs.Close. The nested Finally still disposes the encryptor and closes outFs
            ' if that flush throws.
            Try
                cryptStrm.Close()
            Finally
                encrypto.Dispose()
                outFs.Close()
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' ファイルの復号化
    ''' </summary>
    ''' <param name="sourceFile">復号化されるファイルのパス</param>
    ''' <param name="destFile">復号化されたファイルを保存するファイルのパス</param>
    ''' <returns>復号化に成功した時はTrue、失敗した時はFalse</returns>
    Public Function DecryptFile(ByVal sourceFile As String, ByVal destFile As String, Optional sKey As String = "") As Boolean
        'RijndaelManagedオブジェクトを作成
        Dim rijndael As System.Security.Cryptography.RijndaelManaged = New System.Security.Cryptography.RijndaelManaged()
        ' Defaults to success; only exceptions raised inside the Try below turn the result into
        ' False. Failures while opening either file happen before the Try, so they propagate
        ' instead.
        DecryptFile = True

        Dim useKey As Byte() = key
        Dim useIv As Byte() = iv
        If sKey <> "" Then
            GenerateKeyFromPassword(sKey, 256, useKey, 128, useIv)
        End If
        '共有キーと初期化ベクタを生成
        rijndael.Key = useKey
        rijndael.IV = useIv

        '入力ストリームの作成
        Dim inFs As System.IO.FileStream = New System.IO.FileStream(sourceFile, System.IO.FileMode.Open, System.IO.FileAccess.Read)
        Dim decrypto As System.Security.Cryptography.ICryptoTransform = rijndael.CreateDecryptor()
        Dim cryptStrm As System.Security.Cryptography.CryptoStream = New System.Security.Cryptography.CryptoStream(inFs, decrypto, System.Security.Cryptography.CryptoStreamMode.Read)
        ' destFile is created or truncated before decryption starts, so a wrong key or corrupt
        ' input can leave a partial or empty output file while the method returns False.
        Dim outFs As System.IO.FileStream = New System.IO.FileStream(destFile, System.IO.FileMode.Create, System.IO.FileAccess.Write)

        '読み込み時のバッファ用配列
        Dim buf(1023) As Byte
        Dim readSize As Integer
        Try
            '復号化に失敗したときは例外が発生する
            Do
                '読み込み
                readSize = cryptStrm.Read(buf, 0, buf.Length)
                If readSize = 0 Then
                    Exit Do
                End If

                '書き込んでいく
                outFs.Write(buf, 0, readSize)
            Loop
            ' Closing here, inside the Try, makes padding errors from the last block (for example
            ' a wrong key) land in the Catch instead of escaping.
            cryptStrm.Close()
        Catch ex As System.Exception
            DecryptFile = False
        Finally
            '閉じる
            outFs.Close()
            decrypto.Dispose()
            inFs.Close()
        End Try

    End Function

    ''' <summary>
    ''' 文字列の暗号化
    ''' </summary>
    ''' <param name="sourceString">暗号化する文字列</param>
    ''' <returns>暗号化された文字列</returns>
    Public Function EncryptString(ByVal sourceString As String, Optional sKey As String = "") As String
        ' An empty input, or Nothing, which VB compares equal to "", returns "" unencrypted, so
        ' empty values round-trip unchanged through DecryptString.
        If sourceString = "" Then 'パスワード不定の場合処理をスキップ
            Return ""
        End If
        'RijndaelManagedオブジェクトを作成
        Dim rijndael As New System.Security.Cryptography.RijndaelManaged()
        Dim useKey As Byte() = key
        Dim useIv As Byte() = iv
        If sKey <> "" Then
            GenerateKeyFromPassword(sKey, 256, useKey, 128, useIv)
        End If
        '共有キーと初期化ベクタを生成
        rijndael.Key = useKey
        rijndael.IV = useIv

        '文字列をバイト型配列に変換
        Dim strBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(sourceString)

        '暗号化オブジェクトの作成
        Dim encrypto As System.Security.Cryptography.ICryptoTransform = rijndael.CreateEncryptor()
        '暗号化する
        Dim encBytes As Byte() = encrypto.TransformFinalBlock(strBytes, 0, strBytes.Length)
        ' With PKCS7 padding, 5 UTF-8 bytes encrypt to 16 bytes, giving 24 Base64 characters;
        ' exactly 16 bytes gain a full padding block and become 32 bytes, giving 44 characters.
        encrypto.Dispose()

        'バイト型配列を文字列に変換
        Return Convert.ToBase64String(encBytes)

    End Function

    ''' <summary>
    ''' 文字列の復号化
    ''' </summary>
    ''' <param name="sourceString">復号化する文字列</param>
    ''' <returns>復号化された文字列</returns>
    ''' <remarks>復号化に失敗すると例外が発生する</remarks>
    Public Function DecryptString(ByVal sourceString As String, Optional sKey As String = "") As String
        'RijndaelManagedオブジェクトを作成
        Dim rijndael As New System.Security.Cryptography.RijndaelManaged()
        Dim ret As String = ""

        ' Mirrors EncryptString, so "" decrypts to "" without touching the cipher.
        If sourceString = "" Then 'パスワード不定の場合処理をスキップ
            Return ret
        End If

        Dim useKey As Byte() = key
        Dim useIv As Byte() = iv
        If sKey <> "" Then
            GenerateKeyFromPassword(sKey, 256, useKey, 128, useIv)
        End If

        '共有キーと初期化ベクタを生成
        rijndael.Key = useKey
        rijndael.IV = useIv

        '文字列をバイト型配列に変換する
        Dim strBytes As Byte()
        Try
            strBytes = Convert.FromBase64String(sourceString)
        Catch ex As System.Exception
            clsLog.Err("データの復号化に失敗しました。FromBase64String " + sourceString)
            clsLog.Err(ex.Message)
            ' Invalid Base64 is logged and rethrown as a message token of the %…% form that
            ' setMessage-style replacement can turn into user text.
            Throw New System.Exception("%Common_Msg_Err011%")
        End Try

        '文字列復号化オブジェクトの作成
        Dim decrypto As System.Security.Cryptography.ICryptoTransform = rijndael.CreateDecryptor()
        '復号化する
        Dim decBytes As Byte()
        ret = ""
        Try
            decBytes = decrypto.TransformFinalBlock(strBytes, 0, strBytes.Length)
            ret = System.Text.Encoding.UTF8.GetString(decBytes)
        Catch ex As System.Exception
            clsLog.Err("データの復号化に失敗しました。UTF8.GetString " + sourceString)
            clsLog.Err(ex.Message)
            ' When decryption fails, the input string is returned as-is instead of throwing, so
            ' callers get their Base64 text back and cannot tell this apart from a successful
            ' result by type.
            ret = sourceString
        End Try
        decrypto.Dispose()

        Return ret

    End Function

    ''' <summary>
    ''' Shared by the key-derivation iteration count and both hash loops, so changing it alters
    ''' derived keys and stored hashes alike.
    ''' </summary>
    Const loopCount As Integer = 1000
    Public Const C_CIPHER_KEY As String = "CIPHER_KEY_PLACEHOLDER"
    ''' <summary>
    ''' Runs 1000 rounds of SHA-256. Each round hashes the previous lowercase hex digest plus key_id
    ''' plus password, and the first round starts from the password itself, so round 1 hashes
    ''' password &amp; key_id &amp; password. The result is always 64 hex characters.
    ''' </summary>
    Function HashPassword(password As String, ByVal key_id As String)
        Dim rijndael As New System.Security.Cryptography.RijndaelManaged()
        Dim ivStr As String = key_id
        Dim ivBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(ivStr)

        Dim passwordStr As String = password
        Dim strBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(passwordStr)

        Dim retStr As String
        rijndael.Key = key
        rijndael.IV = iv

        Dim sha256 As SHA256CryptoServiceProvider = New SHA256CryptoServiceProvider()
        ' 繰り返し回数
        retStr = password


        For i As Integer = 1 To loopCount
            Dim sourceBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(retStr + ivStr + password)
            strBytes = sha256.ComputeHash(sourceBytes)
            retStr = BitConverter.ToString(strBytes).Replace("-", "").ToLower
        Next
        Return retStr
    End Function
    ''' <summary>
    ''' Runs the same 1000-round chaining with three differences: it starts from an empty string,
    ''' puts salt before password, and encodes with code page 932 instead of UTF-8. The same inputs
    ''' therefore give a different digest than HashPassword.
    ''' </summary>
    Function HashPassword_V4(password As String, ByVal salt As String)
        'V4
        Dim sha256 As New SHA256CryptoServiceProvider
        Dim strBytes As Byte()
        Dim retStr As String = ""
        ' 繰り返し回数

        For i As Integer = 1 To loopCount
            Dim sourceBytes As Byte() = System.Text.Encoding.GetEncoding(932).GetBytes(retStr + salt + password)
            strBytes = sha256.ComputeHash(sourceBytes)
            retStr = System.BitConverter.ToString(strBytes).Replace("-", "").ToLower()
        Next
        Return retStr
    End Function


End Class
