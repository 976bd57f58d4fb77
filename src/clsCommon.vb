Imports System.Math
Imports System.IO
Imports System.Drawing
Imports System.Text
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions
Imports System.Web
Imports System.Web.HttpContext


Public Class clsCommon


    ''' <summary>
    ''' Extensions appended to pattern file names. changePatternName adds LOF for lPatternType 1 and
    ''' JTF for type 2. getLOF uses JTF to open a type-2 pattern and LOF to test whether the
    ''' resolved layout file exists on disk.
    ''' </summary>
    Private Const LOF = ".lof"
    Private Const JTF = ".jtf"

    ''' <summary>
    ''' Separator between mono-ruby segments. isFormatMonoRubi splits and rejoins on it, and
    ''' unFormatRubi strips it in mono mode, so changing it changes the stored format of every
    ''' mono-ruby value.
    ''' </summary>
    Public Shared ReadOnly separateRubi As String = ","

    ''' <summary>
    ''' Alphabet for getRandomPassword: the ten digits, then the 26 lowercase letters, 36 characters
    ''' in all. Index 0 is the digit 0 and index 10 is the letter a.
    ''' </summary>
    Private Shared ReadOnly passwordChars As String = "0123456789abcdefghijklmnopqrstuvwxyz"

    ''' <summary>
    ''' Logs the client address and user agent of the current request. It reads HttpContext.Current,
    ''' so it may only be called while a web request is being processed; outside one that property
    ''' is Nothing and the call throws.
    ''' </summary>
    Public Shared Sub Debug_HTTPInfo()
        clsLog.Debug("REMOTE_ADDR=" & HttpContext.Current.Request.ServerVariables("REMOTE_ADDR"))
        clsLog.Debug("HTTP_USER_AGENT=" & HttpContext.Current.Request.ServerVariables("HTTP_USER_AGENT"))
    End Sub

    ''' <summary>
    ''' Root folder for templates and generated scripts. A non-empty BASE_PATH setting wins over the
    ''' application base directory. Callers append relative parts such as js\ directly, so a
    ''' configured value must end with a path separator.
    ''' </summary>
    Public Shared Function getBaseDirectory()
        If clsSettingXML._dcXMLValue(ConfigKeys.BASE_PATH).Equals("") Then
            Return System.AppDomain.CurrentDomain.BaseDirectory
        Else
            Return clsSettingXML._dcXMLValue(ConfigKeys.BASE_PATH)
        End If
    End Function

    Public Shared Function CheckFileExist(ByVal path As String) As Boolean
        Return System.IO.File.Exists(path)
    End Function

    ''' <summary>
    ''' Turns Nothing into String.Empty so callers can use string members on the result; an existing
    ''' empty or non-empty string is returned as it is.
    ''' </summary>
    Public Shared Function isNothing2empty(ByVal str As String) As String
        If IsNothing(str) Then
            Return String.Empty
        Else
            Return str
        End If
    End Function


    ''' <summary>
    ''' Formats a Hashtable for logging, one line per entry: [KEY] and the key, four spaces, [VALUE]
    ''' and the value, then CRLF. Lines follow the Hashtable's own enumeration order, which is not
    ''' insertion order. Keys and values are assigned to String variables, so each must convert to a
    ''' string; a failed conversion is rethrown unchanged by the bare Throw.
    ''' </summary>
    Public Shared Function HashTable2String(tbl As Hashtable) As String

        Dim theStr As String = String.Empty
        Dim de As DictionaryEntry
        Dim key As String
        Dim value As String

        Try

            For Each de In tbl
                key = de.Key
                value = de.Value
                theStr &= "[KEY] " & key & Space(4)
                theStr &= "[VALUE] " & value & vbCrLf
            Next

            Return theStr

        Catch ex As Exception
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Concatenates every item with no separator, so an ArrayList holding a and b gives ab. Each
    ''' item must convert to String or the loop throws.
    ''' </summary>
    Public Shared Function ArrayList2String(ByVal arrlst As ArrayList) As String
        Dim retStr As String = String.Empty

        For Each str As String In arrlst
            retStr &= str
        Next

        Return retStr
    End Function

    ''' <summary>
    ''' Formats a dictionary for logging in the same shape as HashTable2String, but with the label
    ''' [Key] and no space after either label. An empty dictionary returns an empty string at once.
    ''' </summary>
    Public Shared Function Dictionary2String(ByVal dic As Dictionary(Of String, String)) As String

        Dim str As String = String.Empty
        Dim strfrm As String

        If dic.Count.Equals(0) Then Return str

        For Each kvp As KeyValuePair(Of String, String) In dic
            strfrm = "[Key]{0}" & Space(4) & "[VALUE]{1}" & vbCrLf
            str &= String.Format(strfrm, kvp.Key, kvp.Value)
        Next

        Return str

    End Function

    ''' <summary>
    ''' Joins the items with one space after each, so a list holding a and b gives a, a space, b and
    ''' a trailing space. An empty list gives an empty string.
    ''' </summary>
    Public Shared Function List2String(lst As List(Of String)) As String
        Dim res As String = String.Empty
        For Each str As String In lst
            res &= str & " "
        Next
        Return res
    End Function

    ''' <summary>
    ''' Splits on every comma with no quote handling. a,,b gives three items with an empty middle
    ''' one, and an empty string gives a list with one empty item.
    ''' </summary>
    Public Shared Function csv2list(csv As String) As List(Of String)
        Dim retlst As New List(Of String)
        retlst.AddRange(csv.Split(","))
        Return retlst
    End Function

    ''' <summary>
    ''' Reads a whole text file and returns its content. GetCode guesses the encoding from the raw
    ''' bytes, and only UTF-8, Shift_JIS (code page 932) and ASCII guesses are decoded; a Nothing
    ''' guess falls back to UTF-8. Each failure path stores the exception in the ByRef ex and then
    ''' throws it, so callers get either the text or an exception. bLogout only controls logging of
    ''' the file name.
    ''' </summary>
    Public Shared Function OpenFile_getString(ByVal fileName As String, Optional ByVal share As FileShare = FileShare.ReadWrite, Optional ByRef ex As Exception = Nothing, Optional ByVal bLogout As Boolean = True) As String
        Dim sRtn As String = ""

        If bLogout Then clsLog.Debug(fileName)

        If System.IO.File.Exists(fileName) Then
            Dim fs As New FileStream(fileName, FileMode.Open, FileAccess.Read, share)
            ' The encoding is guessed from a second, complete read of the file while fs is still
            ' open. The share mode passed in must therefore allow reading; with FileShare.None the
            ' ReadAllBytes call cannot open the file.
            Dim enc As Encoding = GetCode(File.ReadAllBytes(fileName))

            ' Nothing from GetCode means control bytes were found without a UTF-16 pattern, or
            ' that no candidate won the scoring. Such content is read as UTF-8.
            If enc Is Nothing Then
                Dim sr As New StreamReader(fs, System.Text.Encoding.UTF8)
                Dim sTmp As String = sr.ReadToEnd()
                sr.Close()
                sRtn = sTmp
            ElseIf enc.Equals(System.Text.Encoding.UTF8) Or enc.Equals(System.Text.Encoding.GetEncoding(932)) Or enc.Equals(System.Text.Encoding.ASCII) Then
                ' Reached only when Encoding.Equals matched one of the three accepted encodings.
                ' UTF-16, ISO-2022-JP and EUC-JP guesses match none of them and fall through to
                ' the exception branch.
                Dim sr As StreamReader = New StreamReader(fs, enc)
                Dim sTmp As String = sr.ReadToEnd()
                sr.Close()
                sRtn = sTmp
            Else
                ' The message is a resource placeholder that convertStringToResources can later
                ' replace. The stream is closed here because no StreamReader owns it on this path.
                ex = New Exception("%Common_Msg_Err005%")
                sRtn = "FilePath = " & vbCrLf
                sRtn &= "notFile"
                fs.Close()
                Throw ex
            End If
        Else
            ' A missing file also ends in an exception, with the placeholder appended to the file
            ' name as its message.
            ex = New System.IO.FileNotFoundException(fileName & "%Common_Msg_Err006%", fileName)
            clsLog.Debug(fileName & "%Common_Msg_Err006%")
            sRtn &= "notFile"
            Throw ex
        End If

        Return sRtn
    End Function

    ''' <summary>
    ''' Writes text to a file, replacing any existing content. Only the exact lowercase name utf-8
    ''' takes the first branch, where StreamWriter's default UTF-8 encoding writes no byte order
    ''' mark. Any other name, even UTF-8 in capitals, goes through Encoding.GetEncoding, whose UTF-8
    ''' instance does write one. An unknown encoding name or an IO failure is logged and rethrown.
    ''' </summary>
    Public Shared Sub OpenFile_writeString(ByVal filePath As String, ByVal writeStr As String, Optional ByVal encode As String = "utf-8")
        Try
            If encode.Equals("utf-8") Then
                Dim writerUTF8 As New StreamWriter(filePath, False)
                writerUTF8.Write(writeStr)
                writerUTF8.Close()
            Else
                Dim writerSJIS As New StreamWriter(filePath, False, System.Text.Encoding.GetEncoding(encode))
                writerSJIS.Write(writeStr)
                writerSJIS.Close()
            End If
        Catch ex As Exception
            clsLog.Debug("書き込みに失敗しました。")
            clsLog.Debug(ex.Message)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Returns cnt + 1 tab characters, because the loop runs from 0 to cnt inclusive. gTab() gives
    ''' two tabs, gTab(0) gives one and gTab(6) gives seven; a cnt of -1 or less gives an empty
    ''' string.
    ''' </summary>
    Public Shared Function gTab(Optional ByVal cnt As Integer = 1) As String
        Dim i As Integer
        Dim sTab As String = ""
        For i = 0 To cnt
            sTab &= vbTab
        Next
        Return sTab
    End Function

    ''' <summary>
    ''' Returns exactly cnt non-breaking-space entities for HTML output, so gSpace(3) gives three of
    ''' them. A zero or negative count gives an empty string.
    ''' </summary>
    Public Shared Function gSpace(Optional ByVal cnt As Integer = 1) As String
        Dim i As Integer
        Dim sTab As String = ""
        For i = 0 To cnt - 1
            sTab &= "&nbsp;"
        Next
        Return sTab
    End Function

    ''' <summary>
    ''' Lists the competence levels a user at level iComp may handle, with each broader role
    ''' including the narrower ones. Worked values: ippan gives {0}, shonin {0,1,4}, kanri
    ''' {0,1,2,4,5}, seisaku {0,1,2,3,4,5} and dairiKanri {0,4,5}. An unknown level returns an empty
    ''' list.
    ''' </summary>
    Public Shared Function getOperatableCompList(ByVal iComp As Integer) As List(Of Integer)
        Dim lst As New List(Of Integer)

        Select Case iComp
            Case clsCommon.iCompetence.ippan '利用者
                lst.AddRange({clsCommon.iCompetence.ippan})
            Case clsCommon.iCompetence.shonin '承認権限
                lst.AddRange({clsCommon.iCompetence.ippan, clsCommon.iCompetence.shonin, clsCommon.iCompetence.dairiShinsei})
            Case clsCommon.iCompetence.kanri '管理権限
                lst.AddRange({clsCommon.iCompetence.ippan, clsCommon.iCompetence.shonin, clsCommon.iCompetence.kanri, clsCommon.iCompetence.dairiShinsei, clsCommon.iCompetence.dairiKanri})
            Case clsCommon.iCompetence.seisaku '制作権限
                lst.AddRange({clsCommon.iCompetence.ippan, clsCommon.iCompetence.shonin, clsCommon.iCompetence.kanri, clsCommon.iCompetence.seisaku, clsCommon.iCompetence.dairiShinsei, clsCommon.iCompetence.dairiKanri})
            Case clsCommon.iCompetence.dairiShinsei '代理発注申請権限
                lst.AddRange({clsCommon.iCompetence.ippan, clsCommon.iCompetence.dairiShinsei})
                ' With the MSDKanri_DairiImportOnly setting at 1, dairiShinsei users get {0,1,4}
                ' instead of {0,4}. The list is cleared first so that the two sets are not
                ' appended one after the other.
                If clsSettingXML._dcXMLValue(ConfigKeys.MSDKanri_DairiImportOnly).Equals("1") Then
                    lst.Clear()
                    lst.AddRange({clsCommon.iCompetence.ippan, clsCommon.iCompetence.shonin, clsCommon.iCompetence.dairiShinsei})
                End If
            Case clsCommon.iCompetence.dairiKanri '代理発注管理権限
                lst.AddRange({clsCommon.iCompetence.ippan, clsCommon.iCompetence.dairiShinsei, clsCommon.iCompetence.dairiKanri})
        End Select
        Return lst
    End Function

    ''' <summary>
    ''' Maps a competence level to the resource placeholder for its display name;
    ''' convertStringToResources later turns the placeholder into text. Unknown levels give an empty
    ''' string.
    ''' </summary>
    Public Shared Function getCompName(ByVal iComp As Integer) As String
        Dim ret = ""
        Select Case iComp
            Case clsCommon.iCompetence.ippan
                ret = "%ADM_str_CompetenceName0%"
            Case clsCommon.iCompetence.shonin
                ret = "%ADM_str_CompetenceName1%"
            Case clsCommon.iCompetence.kanri
                ret = "%ADM_str_CompetenceName2%"
            Case clsCommon.iCompetence.seisaku
                ret = "%ADM_str_CompetenceName3%"
            Case clsCommon.iCompetence.dairiShinsei
                ret = "%ADM_str_CompetenceName4%"
            Case clsCommon.iCompetence.dairiKanri
                ret = "%ADM_str_CompetenceName5%"
        End Select
        Return ret
    End Function

    ''' <summary>
    ''' Turns a database value into a string, with DBNull becoming empty. Nothing is not DBNull, so
    ''' a Nothing argument reaches ToString and throws.
    ''' </summary>
    Public Shared Function DBNull2String(ByVal dbobj As Object) As String
        Dim strRtn = ""
        If Not IsDBNull(dbobj) Then
            strRtn = dbobj.ToString
        End If
        Return strRtn
    End Function

    ''' <summary>
    ''' Guesses the text encoding of a byte array in fixed passes, any of which may return early.
    ''' Control bytes give UTF-16 or Nothing. Bytes that are all 7-bit and contain no ESC give
    ''' ASCII. ISO-2022-JP escape sequences give code page 50220. Otherwise Shift_JIS, EUC-JP and
    ''' UTF-8 are each scored by how many bytes form valid multibyte sequences, and the best score
    ''' wins. An empty array passes the first two passes untouched and returns ASCII.
    ''' </summary>
    Public Shared Function GetCode(ByVal bytes As Byte()) As Encoding

        Dim i As Integer
        Dim length As Integer = bytes.Length
        Dim byte1, byte2, byte3, byte4 As Byte
        Dim isShiftJis As Boolean = False
        Dim cnt_sjis, cnt_euc, cnt_utf8 As Integer

        '  まず、制御文字 (0x00-0x06, 0x7F, 0xFF) が含まれるかチェックする
        For i = 0 To length - 1
            byte1 = bytes(i)
            ' These bytes do not occur in the multibyte encodings scored later, so their presence
            ' marks the data as binary or UTF-16. The loop keeps scanning, because a UTF-16
            ' pattern later in the array still returns Unicode.
            If byte1 <= 6 OrElse byte1 = &H7F OrElse byte1 = &HFF Then   ' 0x00-0x06, 0x7F, 0xFF
                isShiftJis = True
                ' A zero byte followed by a 7-bit byte is how ASCII-range characters look in
                ' UTF-16 little-endian, where every such letter is followed by a zero byte.
                ' Encoding.Unicode is returned. A zero in the last position is not tested.
                If byte1 = 0 AndAlso i < length - 1 AndAlso bytes(i + 1) <= &H7F Then    ' 0x0000-0x007F は Unicode (UTF-16)
                    Return System.Text.Encoding.Unicode
                End If
            End If
        Next

        ' Control bytes without the UTF-16 pattern yield Nothing, which OpenFile_getString decodes
        ' as UTF-8.
        If isShiftJis Then Return Nothing

        '  次に ASCII かどうかをチェックする
        Dim isAscii As Boolean = True
        For i = 0 To length - 1
            byte1 = bytes(i)
            ' ESC counts as non-ASCII here even though it is a 7-bit byte. ISO-2022-JP text, which
            ' otherwise uses only 7-bit bytes, therefore goes on to the escape-sequence pass
            ' instead of being returned as ASCII.
            If byte1 = &H1B OrElse byte1 >= &H80 Then   ' ASCII 範囲外 (7bit 目がある場合、 UTF8 である可能性がある)
                isAscii = False
                Exit For
            End If
        Next

        ' ASCII の場合は ASCII とする
        If isAscii Then Return System.Text.Encoding.ASCII

        ' ASCII ではないので、ISO-2022-JP, SJIS, EUC, UTF8 の区別を始める
        For i = 0 To length - 3
            byte1 = bytes(i)
            byte2 = bytes(i + 1)
            byte3 = bytes(i + 2)

            '  ISO-2022-JP のエスケープシーケンス検査
            '  漢字入り	ESC-$-@	JIS X 0208-1978 を示す
            '  漢字入り	ESC-$-B	JIS X 0208-1983 を示す
            '  半角かな	ESC-(-J	JIS X 0201-1976 ロ-マ字
            '  英数字	ESC-(-I	JIS X 0201-1976 かな
            '  補助漢字	ESC-$-(-D	JIS X 0212-1990 を示す
            If byte1 = &H1B Then   ' ESC
                ' Each sequence in the comment table above returns code page 50220 at its first
                ' occurrence. The loop stops at length - 3 so that byte1 to byte3 always exist.
                If byte2 = &H24 AndAlso byte3 = &H40 Then Return System.Text.Encoding.GetEncoding(50220)
                If byte2 = &H24 AndAlso byte3 = &H42 Then Return System.Text.Encoding.GetEncoding(50220)
                If byte2 = &H28 AndAlso (byte3 = &H42 OrElse byte3 = &H4A) Then Return System.Text.Encoding.GetEncoding(50220)
                If byte2 = &H28 AndAlso byte3 = &H49 Then Return System.Text.Encoding.GetEncoding(50220)
                ' The four-byte and six-byte forms read beyond byte3, so they are only tested when
                ' enough bytes remain after position i.
                If i < length - 3 Then
                    byte4 = bytes(i + 3)
                    If byte2 = &H24 AndAlso byte3 = &H28 AndAlso byte4 = &H44 Then Return System.Text.Encoding.GetEncoding(50220)
                    If i < length - 5 AndAlso byte2 = &H26 AndAlso byte3 = &H40 AndAlso byte4 = &H1B AndAlso bytes(i + 4) = &H24 AndAlso bytes(i + 5) = &H42 Then Return System.Text.Encoding.GetEncoding(50220)
                End If
            End If
        Next

        ' shift_jis, euc-jp, UTF-8 それぞれの確からしさを求める
        '  SJIS の場合
        '  1バイト目	81～9F, E0～FC
        '  2バイト目	40～7E, 80～FC
        For i = 0 To length - 2
            byte1 = bytes(i)
            byte2 = bytes(i + 1)
            ' A byte pair inside the Shift_JIS lead and trail ranges adds 2 to the score. The i +=
            ' 1, together with the loop step, jumps past the trail byte so that pairs never
            ' overlap. Bytes outside any pair add nothing.
            If (byte1 >= &H81 AndAlso byte1 <= &H9F OrElse byte1 >= &HE0 AndAlso byte1 <= &HFC) AndAlso
               (byte2 >= &H40 AndAlso byte2 <= &H7E OrElse byte2 >= &H80 AndAlso byte2 <= &HFC) Then
                cnt_sjis += 2
                i += 1
            End If
        Next

        '  EUC の場合
        '  1バイト目	A1～FE
        '  2バイト目	A1～FE
        For i = 0 To length - 2
            byte1 = bytes(i)
            byte2 = bytes(i + 1)
            ' An EUC-JP pair adds 2. A pair is either two high bytes, or the half-width-kana
            ' prefix with its trail byte. A three-byte sequence with the 0x8F prefix adds 3. Each
            ' match skips the bytes it consumed.
            If byte1 >= &HA1 AndAlso byte1 <= &HFE AndAlso byte2 >= &HA1 AndAlso byte2 <= &HFE OrElse byte1 = &H8E AndAlso byte2 >= &HA1 AndAlso byte2 <= &HDF Then
                cnt_euc += 2
                i += 1
            ElseIf i < length - 2 Then
                byte3 = bytes(i + 2)
                If byte1 = &H8F AndAlso byte2 >= &HA1 AndAlso byte2 <= &HFE AndAlso byte3 >= &HA1 AndAlso byte3 <= &HFE Then
                    cnt_euc += 3
                    i += 2
                End If
            End If
        Next

        For i = 0 To length - 2
            byte1 = bytes(i)
            byte2 = bytes(i + 1)
            ' UTF-8 two-byte and three-byte sequences add 2 and 3. Four-byte sequences are not
            ' scored, so text made mostly of characters outside the Basic Multilingual Plane
            ' scores low.
            If byte1 >= &HC0 AndAlso byte1 <= &HDF AndAlso byte2 >= &H80 AndAlso byte2 <= &HBF Then
                'UTF-8 の場合、2バイト
                cnt_utf8 += 2
                i += 1
            ElseIf i < length - 2 Then
                byte3 = bytes(i + 2)
                If byte1 >= &HE0 AndAlso byte1 <= &HEF AndAlso byte2 >= &H80 AndAlso byte2 <= &HBF AndAlso byte3 >= &H80 AndAlso byte3 <= &HBF Then
                    'UTF-8 の場合、3バイト
                    cnt_utf8 += 3
                    i += 2
                End If
            End If
        Next
        System.Diagnostics.Debug.WriteLine(String.Format("sjis = {0}, euc = {1}, utf8 = {2}", cnt_sjis, cnt_euc, cnt_utf8))
        ' EUC-JP and Shift_JIS each need a strict lead over both rivals, while UTF-8 wins ties.
        ' Worked: scores of sjis 4, euc 4 and utf8 0 pass none of the three tests, so the method
        ' logs and returns Nothing. Scores of all zero, from non-ASCII bytes that form no
        ' sequence, return UTF-8.
        If cnt_euc > cnt_sjis AndAlso cnt_euc > cnt_utf8 Then Return System.Text.Encoding.GetEncoding(51932) 'EUC-JPに設定
        If cnt_sjis > cnt_euc AndAlso cnt_sjis > cnt_utf8 Then Return System.Text.Encoding.GetEncoding(932)
        If cnt_utf8 >= cnt_euc AndAlso cnt_utf8 >= cnt_sjis Then Return System.Text.Encoding.UTF8

        clsLog.Debug("不明")
        Return Nothing

    End Function

    ''' <summary>
    ''' InStr gives the 1-based position or 0, so a positive result means the character is present.
    ''' A Nothing or empty string gives 0 and therefore False. The three methods below work the same
    ''' way.
    ''' </summary>
    Public Shared Function isInStr_Semicolon(ByVal checkStr As String) As Boolean
        Return InStr(checkStr, ";") > 0
    End Function
    Public Shared Function isInStr_Space(ByVal checkStr As String) As Boolean
        Return InStr(checkStr, " ") > 0
    End Function
    Public Shared Function isInStr_Comma(ByVal checkStr As String) As Boolean
        Return InStr(checkStr, ",") > 0
    End Function
    Public Shared Function isInStr_Tab(ByVal checkStr As String) As Boolean
        Return InStr(checkStr, vbTab) > 0
    End Function

    ''' <summary>
    ''' True only when converting to narrow characters changes nothing and no hiragana, katakana or
    ''' kanji is present. Kanji have no narrow form and survive StrConv unchanged, so the
    ''' isString_Japanese test is what rejects them. Half-width katakana lie outside the ranges
    ''' isString_Katakana checks, so they still count as narrow.
    ''' </summary>
    Public Shared Function isString_NarrowOnly(ByVal checkStr As String) As Boolean
        Dim bRet = True
        Dim narrowStr = StrConv(checkStr, VbStrConv.Narrow)
        If Not narrowStr.Equals(checkStr) Or isString_Japanese(checkStr) Then bRet = False
        Return (bRet)
    End Function
    ''' <summary>
    ''' True when converting to wide characters changes nothing. An empty string and a string of
    ''' kanji both return True, while any ASCII letter or digit makes it False.
    ''' </summary>
    Public Shared Function isString_WideOnly(ByVal checkStr As String) As Boolean
        Dim bRet = True
        Dim narrowStr = StrConv(checkStr, VbStrConv.Wide)
        If Not narrowStr.Equals(checkStr) Then bRet = False
        Return (bRet)
    End Function

    ''' <summary>
    ''' True as soon as one character falls in the Katakana block, the Katakana Phonetic Extensions
    ''' block or the combining and spacing voiced-sound marks. An empty string returns False.
    ''' Half-width katakana are not in these ranges.
    ''' </summary>
    Public Shared Function isString_Katakana(ByVal checkStr As String) As Boolean
        Dim bRet As Boolean = False
        For Each c As Char In checkStr
            If &H30A0 <= AscW(c) AndAlso AscW(c) <= &H30FF OrElse
            &H31F0 <= AscW(c) AndAlso AscW(c) <= &H31FF OrElse
            &H3099 <= AscW(c) AndAlso AscW(c) <= &H309C Then
                'カタカナ、濁点・半濁点が含まれていればOK
                bRet = True
                Exit For
            End If
        Next
        Return (bRet)
    End Function
    ''' <summary>
    ''' True as soon as one character lies in the hiragana range or is the prolonged sound mark or
    ''' the double hyphen. The prolonged sound mark is also inside the katakana range, so a string
    ''' holding only that mark counts as both hiragana and katakana.
    ''' </summary>
    Public Shared Function isString_Hiragana(ByVal checkStr As String) As Boolean
        Dim bRet As Boolean = False
        For Each c As Char In checkStr
            If ("ぁ"c <= c AndAlso c <= "ゟ"c) OrElse c = "ー"c OrElse c = "゠"c Then
                bRet = True
                Exit For
            End If
        Next
        Return (bRet)
    End Function
    ''' <summary>
    ''' True as soon as one character lies in CJK Unified Ideographs, CJK Compatibility Ideographs
    ''' or Extension A. Each UTF-16 code unit is tested on its own, so ideographs stored as
    ''' surrogate pairs never match.
    ''' </summary>
    Public Shared Function isString_Kanji(ByVal checkStr As String) As Boolean
        Dim bRet As Boolean = False
        For Each c As Char In checkStr
            If &H4E00 <= AscW(c) AndAlso AscW(c) <= &H9FCF OrElse
            &HF900 <= AscW(c) AndAlso AscW(c) <= &HFAFF OrElse
            &H3400 <= AscW(c) AndAlso AscW(c) <= &H4DBF Then
                bRet = True
                Exit For
            End If
        Next
        Return (bRet)
    End Function
    ''' <summary>
    ''' True when any of the three script tests finds a character. Or evaluates all three even after
    ''' the first hit.
    ''' </summary>
    Public Shared Function isString_Japanese(ByVal checkStr As String) As Boolean
        Return (isString_Hiragana(checkStr) Or isString_Katakana(checkStr) Or isString_Kanji(checkStr))
    End Function


    ''' <summary>
    ''' Checks that every character is half-width. By default a regular expression accepts one or
    ''' more characters from printable ASCII (space to tilde) and the half-width katakana range, so
    ''' an empty string is False. When System_NewHankakuCheck is 1 and the input is non-empty, that
    ''' result is replaced by a per-character test against suji or the configured
    ''' System_NewHankakuString. An empty input keeps the regex result.
    ''' </summary>
    Public Shared Function isString_Hankaku(ByVal checkStr As String) As Boolean

        Dim suji = " !""#$%&'()*+,-./0123456789:;<=>?@ABCDEFGHIJKLMNOPQRSTUVWXYZ[\]^_`abcdefghijklmnopqrstuvwxyz{|}~｡｢｣､･ｦｧｨｩｪｫｬｭｮｯｰｱｲｳｴｵｶｷｸｹｺｻｼｽｾｿﾀﾁﾂﾃﾄﾅﾆﾇﾈﾉﾊﾋﾌﾍﾎﾏﾐﾑﾒﾓﾔﾕﾖﾗﾘﾙﾚﾛﾜﾝﾞﾟ"

        Dim bRet = System.Text.RegularExpressions.Regex.IsMatch(checkStr, "^[ -~|ｦ-ﾟ]+$")

        If clsSettingXML._dcXMLValue(ConfigKeys.System_NewHankakuCheck).Equals("1") Then
            If checkStr.Length > 0 Then '入力文字がある場合
                bRet = True
                If clsSettingXML._dcXMLValue(ConfigKeys.System_NewHankakuString).Length > 0 Then
                    suji = clsSettingXML._dcXMLValue(ConfigKeys.System_NewHankakuString)
                End If
                Dim n As Long
                Dim iKanaSuji As Integer
                For n = 0 To checkStr.Length - 1
                    Dim sChar As String
                    sChar = Mid$(checkStr, n + 1, 1)    '一文字取り出し
                    ' IndexOf returns -1 when the character is not in the allowed set, and the
                    ' first such character ends the loop with False.
                    iKanaSuji = suji.IndexOf(sChar)    '「カナ数字記号」に無ければエラー
                    If iKanaSuji = -1 Then
                        bRet = False
                        Exit For
                    End If
                Next
            End If
        End If

        Return (bRet)
    End Function

    ''' <summary>
    ''' Returns False as soon as a character from the listed full-width punctuation, digits or Latin
    ''' letters appears, and True otherwise; an empty string is True. Other full-width characters
    ''' such as kanji or kana are not in the list and never cause False.
    ''' </summary>
    Public Shared Function isString_HankakuStringCheck(ByVal checkStr As String) As Boolean
        Dim bRet = True

        If checkStr.Length > 0 Then '入力文字がある場合

            Dim n As Long
            For n = 0 To checkStr.Length - 1
                Dim sChar As String
                sChar = Mid$(checkStr, n + 1, 1)    '一文字取り出し

                If Not "、。，．・：；？！'゜´｀　￥＾～｜＝（）／＃＄％＆＠「」＋＊－｛｝＜＞＿０１２３４５６７８９ＡＢＣＤＥＦＧＨＩＪＫＬＭＮＯＰＱＲＳＴＵＶＷＸＹＺａｂｃｄｅｆｇｈｉｊｋｌｍｎｏｐｑｒｓｔｕｖｗｘｙｚ".IndexOf(sChar) = -1 Then
                    bRet = False
                    Exit For
                End If
            Next
        End If

        Return (bRet)
    End Function

    ''' <summary>
    ''' True when at least one ASCII letter, A to Z or a to z, appears; full-width letters do not
    ''' count. isPasswordStrength uses it for the letter requirement.
    ''' </summary>
    Public Shared Function isString_Alphabetical(ByVal checkStr As String) As Boolean
        Dim bRet As Boolean = False
        For Each c As Char In checkStr
            If ("A"c <= c AndAlso c <= "Z"c) Or
            ("a"c <= c AndAlso c <= "z"c) Then
                bRet = True
                Exit For
            End If
        Next
        Return (bRet)
    End Function

    ''' <summary>
    ''' True when at least one character is a decimal digit by Char.IsDigit, which also accepts
    ''' non-ASCII digits such as full-width ones.
    ''' </summary>
    Public Shared Function isString_Numeric(ByVal checkStr As String) As Boolean
        Dim bRet As Boolean = False
        For Each c As Char In checkStr
            If Char.IsDigit(c) Then
                bRet = True
                Exit For
            End If
        Next
        Return (bRet)
    End Function
    ''' <summary>
    ''' True when at least one character is in the symbol list. The double quote, apostrophe,
    ''' backslash and space are not in the list and do not count as symbols.
    ''' </summary>
    Public Shared Function isString_Symbol(ByVal checkStr As String) As Boolean
        Dim bRet As Boolean = False
        Dim symbols = "!#$%&()*+,-./:;<>=?@[]^_`{}|~"
        For Each c As Char In checkStr
            If symbols.Contains(c) Then
                bRet = True
                Exit For
            End If
        Next
        Return (bRet)
    End Function

    ''' <summary>
    ''' Converts each row to a dictionary keyed by column name, with every value passed through
    ''' ToString, so DBNull becomes an empty string. One scratch dictionary is cleared per row and
    ''' copied into a new dictionary before being stored. Without the copy, every list entry would
    ''' be the same object holding the last row.
    ''' </summary>
    Public Shared Function DataTable2listDictionary(datatable As DataTable) As List(Of Dictionary(Of String, String))

        Dim rtnList As New List(Of Dictionary(Of String, String))
        Dim dictRtn As New Dictionary(Of String, String)

        For Each row As DataRow In datatable.Rows
            dictRtn.Clear()
            For Each column As DataColumn In datatable.Columns
                dictRtn.Add(column.ColumnName, row.Item(column).ToString)
            Next
            rtnList.Add(New Dictionary(Of String, String)(dictRtn))
        Next

        Return rtnList

    End Function

    ''' <summary>
    ''' Returns a default literal for a type name. VB Case blocks do not fall through, so empty
    ''' cases such as Char, Decimal, String and Single return an empty string; Decimal does not get
    ''' the 0 of Double. Unknown names return an empty string too, including Nullable types, whose
    ''' Name is Nullable`1. DateTime gets a fixed date-time literal.
    ''' </summary>
    Public Shared Function set_initval2str(ByVal dataType As System.Type) As String
        Dim sRtn = ""
        Select Case dataType.Name.ToString
            Case "Boolean"
                sRtn = "false"
            Case "Byte"
                sRtn = "0"
            Case "Char"
            Case "DateTime"
                sRtn = "1990/01/01 0:00:00"
            Case "Decimal"
            Case "Double"
                sRtn = "0"
            Case "Guid"
            Case "Int16"
                sRtn = "0"
            Case "Int32"
                sRtn = "0"
            Case "Int64"
                sRtn = "0"
            Case "SByte"
            Case "Single"
            Case "String"
            Case "TimeSpan"
            Case "UInt16"
                sRtn = "0"
            Case "UInt32"
                sRtn = "0"
            Case "UInt64"
                sRtn = "0"
            Case Else
        End Select
        Return sRtn
    End Function

    ''' <summary>
    ''' True when the folder exists afterwards, whether it already existed or was just created;
    ''' CreateDirectory also creates missing parent folders. Any exception is logged and returned as
    ''' False rather than thrown.
    ''' </summary>
    Public Shared Function createFolder(ByVal folderPath As String) As Boolean
        Dim bRet = False
        Try
            If IO.Directory.Exists(folderPath) Then
                clsLog.Debug("既に存在しています")
            Else
                IO.Directory.CreateDirectory(folderPath)
                clsLog.Debug("作成しました。")
            End If
            bRet = True
        Catch ex As Exception
            clsLog.Err(ex.Message, ex)
            bRet = False
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Deletes the folder together with all its content, and a folder that does not exist counts as
    ''' success. Exceptions, for example from a file held open inside, are logged and give False.
    ''' </summary>
    Public Shared Function deleteFolder(ByVal folderPath As String) As Boolean
        Dim bRet = False
        Try
            If IO.Directory.Exists(folderPath) Then
                clsLog.Debug("フォルダの削除 ファイルパス:[" & folderPath & "]")
                IO.Directory.Delete(folderPath, True)
            Else
                clsLog.Debug("フォルダが存在しないか、削除済みです。 ファイルパス:[" & folderPath & "]")
            End If
            bRet = True
        Catch ex As Exception
            clsLog.Err(ex.Message, ex)
            bRet = False
        End Try
        Return bRet
    End Function

    Public Shared Function isEmail(ByVal email As String) As Boolean
        ' 正規表現メールアドレスチェック
        ' Static キーワードを付加して初見時に生成。以降は再利用するために高速化
        Static regex As New Regex("^[_a-z0-9-]+(\.[a-z0-9-]+)*@[a-z0-9-]+(\.[a-z0-9-]+)*(\.[a-z]{2,})$", RegexOptions.IgnoreCase)

        Dim blnRes As Boolean = False
        '入力文字チェック
        blnRes = regex.IsMatch(email)

        Return blnRes
    End Function

    ''' <summary>
    ''' Maps an order history state to its resource placeholder. Values without a case, including 2,
    ''' return an empty string.
    ''' </summary>
    Public Shared Function RRK_lStateStr(ByVal lState As Integer) As String
        Dim sRetStr As String = ""
        Select Case lState
            Case RRK_lState.NOTPRINT
                sRetStr = "%RRK_str_State0%"
            Case RRK_lState.DELETED
                sRetStr = "%RRK_str_State1%"
            Case RRK_lState.ORDERED
                sRetStr = "%RRK_str_State2%"
            Case RRK_lState.UKETSUKE
                sRetStr = "%RRK_str_State3%"
            Case RRK_lState.HAISO
                sRetStr = "%RRK_str_State4%"
            Case RRK_lState.Nohin
                sRetStr = "%RRK_str_State5%"
        End Select
        Return sRetStr
    End Function

    ''' <summary>
    ''' Implicit members continue from the previous value. DELETED is 1, and after ORDERED = 3 come
    ''' UKETSUKE 4, HAISO 5 and Nohin 6; no member has the value 2.
    ''' </summary>
    Public Enum RRK_lState As Long
        NOTPRINT = 0
        DELETED
        ORDERED = 3
        UKETSUKE
        HAISO
        Nohin
    End Enum


    ''' <summary>
    ''' Replaces all rows of dbList's table with rows built from the dictionaries, and returns the
    ''' same object it was given. Keys without a matching column are ignored, and columns a
    ''' dictionary lacks keep the DataTable default. With errorSkip, a value that fails conversion
    ''' leaves its column at the default while the row is still added, and a row that Rows.Add
    ''' rejects is dropped. Without errorSkip, the first error is thrown after the earlier rows were
    ''' already added.
    ''' </summary>
    Public Shared Function listDictionary2clsDataTable(ByVal listDcList As List(Of Dictionary(Of String, String)), ByVal dbList As clsDataTable, Optional ByVal errorSkip As Boolean = False) As clsDataTable
        dbList.TableValue.Rows.Clear()
        For Each row As Dictionary(Of String, String) In listDcList
            Dim rNew = dbList.TableValue.NewRow
            For Each ColumnName As String In row.Keys
                If dbList.TableValue.Columns.Contains(ColumnName) Then
                    Try
                        rNew.Item(ColumnName) = row.Item(ColumnName)
                    Catch ex As Exception
                        If Not errorSkip Then
                            Throw ex
                        End If
                    End Try
                End If
            Next
            Try
                dbList.TableValue.Rows.Add(rNew)
            Catch ex As Exception
                If Not errorSkip Then
                    Throw ex
                End If
            End Try

        Next
        Return dbList
    End Function

    ''' <summary>
    ''' Detects a mono-ruby value by the @\ marker in the combined family and given ruby. When the
    ''' marker is found, the text is split on separateRubi, cut to at most NumOfMonoRubi segments
    ''' and rejoined into sMonoRubiCSV, and True is returned. Otherwise sMonoRubiCSV is left
    ''' untouched and the result is False. Worked: combined text @\a,b,c with NumOfMonoRubi 2 gives
    ''' @\a,b.
    ''' </summary>
    Public Shared Function isFormatMonoRubi(ByVal msdRow As Dictionary(Of String, String), ByRef sMonoRubiCSV As String) As Boolean
        Dim bRet As Boolean = False
        Dim strMono = ""
        Dim rubiSei = ""
        Dim rubiMei = ""
        If msdRow.ContainsKey("sRubiSei") Then
            rubiSei = msdRow("sRubiSei")
        End If
        If msdRow.ContainsKey("sRubiMei") Then
            rubiMei = msdRow("sRubiMei")
        End If

        strMono = rubiSei & rubiMei

        Dim csvMonoRubi As New List(Of String)

        ' NumOfMonoRubi is parsed before the marker test, so a non-numeric setting makes
        ' Integer.Parse throw even for rows that hold no mono ruby.
        Dim c_MonoRubiAdderss = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.NumOfMonoRubi))
        Dim isClosed As Boolean = False

        If Not strMono = "" Then
            If strMono.Contains("@\") Then
                csvMonoRubi.AddRange(strMono.Split(separateRubi))
                If c_MonoRubiAdderss < csvMonoRubi.Count Then
                    csvMonoRubi.RemoveRange(c_MonoRubiAdderss, csvMonoRubi.Count - c_MonoRubiAdderss)
                End If
                sMonoRubiCSV = String.Join(separateRubi, csvMonoRubi.ToArray)
                bRet = True
            End If
        End If

        Return bRet

    End Function

    ''' <summary>
    ''' Strips the layout markup that formatRubiString adds, changing both ruby fields in place. In
    ''' mono mode, every @\ marker and every separator is removed. Otherwise each field is
    ''' classified by the first of {, [ or &gt; found anywhere in it, and the matching prefix is
    ''' removed. Worked: {8}abc and [8]abc both become abc, and &lt;&gt;abc becomes abc.
    ''' </summary>
    Public Shared Sub unFormatRubi(monoFlg As Boolean, ByRef sRubiSei As String, ByRef sRubiMei As String, ByVal msdRow As Dictionary(Of String, String))
        If monoFlg Then
            sRubiSei = sRubiSei.Replace("@\", "")
            sRubiSei = sRubiSei.Replace(clsCommon.separateRubi, "")

            sRubiMei = sRubiMei.Replace("@\", "")
            sRubiMei = sRubiMei.Replace(clsCommon.separateRubi, "")
        Else
            Dim rubiMode As RUBI_MODE
            If sRubiSei.Contains("{") Then
                rubiMode = RUBI_MODE.NAMEWHOLE_CENTRAL
            ElseIf sRubiSei.Contains("[") Then
                rubiMode = RUBI_MODE.NAMEEACH_CENTRAL
            ElseIf sRubiSei.Contains(">") Then
                rubiMode = RUBI_MODE.TOP_ALIGN
            Else
                rubiMode = RUBI_MODE.NORMAL
            End If
            Select Case rubiMode
                Case RUBI_MODE.NAMEWHOLE_CENTRAL
                    ' Remove drops everything up to and including the first closing brace. If no
                    ' closing brace exists, IndexOf returns -1, the count becomes 0 and the text
                    ' stays unchanged.
                    sRubiSei = sRubiSei.Remove(0, sRubiSei.IndexOf("}") + 1)
                Case RUBI_MODE.NAMEEACH_CENTRAL
                    sRubiSei = sRubiSei.Remove(0, sRubiSei.IndexOf("]") + 1)
                Case RUBI_MODE.TOP_ALIGN
                    sRubiSei = sRubiSei.Replace("<>", "")
            End Select
            If sRubiMei.Contains("{") Then
                rubiMode = RUBI_MODE.NAMEWHOLE_CENTRAL
            ElseIf sRubiMei.Contains("[") Then
                rubiMode = RUBI_MODE.NAMEEACH_CENTRAL
            ElseIf sRubiMei.Contains(">") Then
                rubiMode = RUBI_MODE.TOP_ALIGN
            Else
                rubiMode = RUBI_MODE.NORMAL
            End If
            Select Case rubiMode
                Case RUBI_MODE.NAMEWHOLE_CENTRAL
                    sRubiMei = sRubiMei.Remove(0, sRubiMei.IndexOf("}") + 1)
                Case RUBI_MODE.NAMEEACH_CENTRAL
                    sRubiMei = sRubiMei.Remove(0, sRubiMei.IndexOf("]") + 1)
                Case RUBI_MODE.TOP_ALIGN
                    sRubiMei = sRubiMei.Replace("<>", "")
            End Select

        End If

    End Sub


    ''' <summary>
    ''' Single-value form of the same rules. Mono mode removes markers and separators. Otherwise the
    ''' first of {, [ or &gt; found decides which prefix is removed, and text containing none of
    ''' them is returned unchanged.
    ''' </summary>
    Public Shared Function unFormatRubi(monoFlg As Boolean, sRubi As String) As String
        If monoFlg Then
            sRubi = sRubi.Replace("@\", "")
            sRubi = sRubi.Replace(clsCommon.separateRubi, "")
            Return sRubi
        Else
            Dim rubiMode As RUBI_MODE
            If sRubi.Contains("{") Then
                rubiMode = RUBI_MODE.NAMEWHOLE_CENTRAL
            ElseIf sRubi.Contains("[") Then
                rubiMode = RUBI_MODE.NAMEEACH_CENTRAL
            ElseIf sRubi.Contains(">") Then
                rubiMode = RUBI_MODE.TOP_ALIGN
            Else
                rubiMode = RUBI_MODE.NORMAL
            End If
            Select Case rubiMode
                Case RUBI_MODE.NAMEWHOLE_CENTRAL
                    sRubi = sRubi.Remove(0, sRubi.IndexOf("}") + 1)
                Case RUBI_MODE.NAMEEACH_CENTRAL
                    sRubi = sRubi.Remove(0, sRubi.IndexOf("]") + 1)
                Case RUBI_MODE.TOP_ALIGN
                    sRubi = sRubi.Replace("<>", "")
            End Select
            Return sRubi
        End If
    End Function



    ''' <summary>
    ''' True when the value contains the @\ mono-ruby marker anywhere; a Nothing value throws.
    ''' </summary>
    Public Shared Function isMonoRubi(sValue As String) As Boolean
        Dim bRet As Boolean = False
        If sValue.Contains("@\") Then
            bRet = True
        End If
        Return bRet
    End Function

    ''' <summary>
    ''' Adds a layout prefix to both ruby fields, the inverse of unFormatRubi. NAMEWHOLE_CENTRAL (2)
    ''' adds {size}, NAMEEACH_CENTRAL (4) adds [size] and TOP_ALIGN (5) adds &lt;&gt;. MONO, NORMAL
    ''' and any other value return at once with both fields untouched. Worked: mode 2, size 8 and
    ''' ruby abc give {8}abc. row must contain sNameSei and sNameMei, because a ruby field whose
    ''' name part is empty is cleared instead of prefixed.
    ''' </summary>
    Public Shared Sub formatRubiString(ByVal rubiMode As Integer, ByRef sRubiSei As String, ByRef sRubiMei As String, row As Dictionary(Of String, String), ByVal rubiSize As Integer)
        'XMLへの押印ルビの登録(姓名とも)

        clsLog.Debug("rubiMode : " & rubiMode)

        ' The empty cases act as a guard. The three supported modes pass through, and Case Else
        ' leaves the sub before any field is changed.
        Select Case rubiMode
            Case RUBI_MODE.NAMEWHOLE_CENTRAL
            Case RUBI_MODE.NAMEEACH_CENTRAL
            Case RUBI_MODE.TOP_ALIGN
            Case Else
                Exit Sub
        End Select

        If row("sNameSei").Length > 0 Then
            Select Case rubiMode
                Case RUBI_MODE.NAMEWHOLE_CENTRAL
                    sRubiSei = "{" & rubiSize.ToString & "}" & sRubiSei
                Case RUBI_MODE.NAMEEACH_CENTRAL
                    sRubiSei = "[" & rubiSize.ToString & "]" & sRubiSei
                Case RUBI_MODE.TOP_ALIGN
                    sRubiSei = "<>" & sRubiSei
            End Select
        Else
            sRubiSei = ""
        End If

        If row("sNameMei").Length > 0 Then
            Select Case rubiMode
                Case RUBI_MODE.NAMEWHOLE_CENTRAL
                    sRubiMei = "{" & rubiSize.ToString & "}" & sRubiMei
                Case RUBI_MODE.NAMEEACH_CENTRAL
                    sRubiMei = "[" & rubiSize.ToString & "]" & sRubiMei
                Case RUBI_MODE.TOP_ALIGN
                    sRubiMei = "<>" & sRubiMei
            End Select
        Else
            sRubiMei = ""
        End If

        clsLog.Debug("sRubiSei : " & sRubiSei)
        clsLog.Debug("sRubiMei : " & sRubiMei)

    End Sub

    ''' <summary>
    ''' Builds a password of the requested length from passwordChars. Each character comes from four
    ''' bytes of the cryptographic random generator, read as an unsigned 32-bit number and reduced
    ''' modulo 36. A length of 0 or less returns an empty string.
    ''' </summary>
    Public Shared Function getRandomPassword(ByVal length As Integer) As String
        Dim sb As New StringBuilder(length)

        Using rng As New RNGCryptoServiceProvider()
            Dim buf(3) As Byte

            Dim i As Integer
            For i = 0 To length - 1
                rng.GetBytes(buf)
                ' Worked: a random value of 100 gives 100 mod 36 = 28, which selects s, the
                ' nineteenth letter counted from a at index 10.
                Dim idx As Integer = CInt(BitConverter.ToUInt32(buf, 0) Mod CUInt(passwordChars.Length))
                Dim chr As Char = passwordChars(idx)
                sb.Append(chr)
            Next
        End Using

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Returns the first length characters of a new GUID in N format, which is 32 lowercase
    ''' hexadecimal digits with no hyphens. A length above 32 or below 0 makes Substring throw.
    ''' </summary>
    Public Shared Function createRandomStr(Optional length As Integer = 12) As String
        Return System.Guid.NewGuid().ToString("N").Substring(0, length)
    End Function

    ''' <summary>
    ''' Resolves a pattern to its file name by filtering the PTM rows already loaded in dbPTM, in
    ''' memory, on lID and iSide, both compared as quoted text. With no match, an exception carrying
    ''' a resource placeholder and both keys is thrown. For the first match, dcPTM receives the row
    ''' as a dictionary, and the result is column F plus .lof for lPatternType 1, .jtf for type 2,
    ''' and no extension for any other type. Worked: F card01 with type 2 gives card01.jtf.
    ''' </summary>
    Public Shared Function changePatternName(ByVal patternID As String, ByVal iSide As String, ByVal dbPTM As clsDataTable, Optional ByRef dcPTM As Dictionary(Of String, String) = Nothing) As String

        Dim rtn As String = ""
        Dim dataPTM As DataTable = dbPTM.TableValue
        Dim maxrow = dataPTM.Select("lID='" & patternID & "' AND iSide='" & iSide & "'").Count
        If maxrow > 0 Then
            Dim row As DataRow = dataPTM.Select("lID='" & patternID & "' AND iSide='" & iSide & "'")(0)
            dcPTM = dbPTM.getRow2dc(row)
            rtn = row.Item("F")
            Select Case row.Item("lPatternType")
                Case 1
                    rtn &= LOF
                Case 2
                    rtn &= JTF
                Case Else
            End Select
        Else
            Throw New Exception("%Common_Msg_Err001%lID:" & patternID & ",iSide:" & iSide)
        End If
        Return rtn
    End Function
    ''' <summary>
    ''' Converts every run of digits into kanji numerals through num2japaneseNum, and passes every
    ''' other character through hyphen2WideOrOnbiki. A pending digit run is flushed before each
    ''' non-digit and once more after the loop. Worked, with HyphenToOnbiki at 1 and postFlg False:
    ''' 1-20 becomes 一ー二〇. A blank or whitespace-only input returns an empty string.
    ''' </summary>
    Public Shared Function string2japaneseNum(convStr As String, Optional postFlg As Boolean = False) As String
        Dim ret As String = ""

        If Trim(convStr).Length <= 0 Then Return ret
        Dim str As String = ""
        Dim sb As New System.Text.StringBuilder

        For Each c As Char In convStr
            If IsNumeric(c) Then
                sb.Append(c)
            Else
                If sb.Length > 0 Then
                    str &= num2japaneseNum(sb.ToString, postFlg)
                End If
                sb.Clear()
                'ハイフンを全角に変換
                c = hyphen2WideOrOnbiki(c)

                ' When HyphenToOnbiki is not 1, hyphen2WideOrOnbiki widens any character, so ASCII
                ' letters and spaces in the input also come out full-width.
                str &= c
            End If
        Next

        If sb.Length > 0 Then
            str &= num2japaneseNum(sb.ToString, postFlg)
        End If

        ret = str
        Return ret
    End Function


    ''' <summary>
    ''' Converts a digit string to kanji numerals. Without postFlg, each digit is replaced in place,
    ''' so 2024 gives 二〇二四 and any length works. With postFlg, the digits are read as a number with
    ''' positional units, walking from the rightmost digit (i = 0) leftwards. ExtFlg then selects
    ''' row 1 of the tables, the formal forms such as 壱 and 拾. Positional mode handles up to twelve
    ''' digits, since the last unit index is 11.
    ''' </summary>
    Public Shared Function num2japaneseNum(convNum As String, Optional postFlg As Boolean = False, Optional ExtFlg As Boolean = False) As String

        Dim str(2, 10) As String    '０～９変換用配列
        Dim unit(2, 11) As String    '「十」～「千億」の単位用配列
        Dim ans As String               '変換された文字列
        Dim c As String
        Dim i, strLen As Integer

        ' convNum is compared with 0 as a number before any conversion, so it must be numeric
        ' text; a negative value returns Nothing.
        If convNum < 0 Then
            Return Nothing
        End If


        ' Row 0 holds the ordinary digit forms and row 1 the formal ones; from four upwards both
        ' rows are the same.
        str(0, 0) = "〇"    '電話
        str(1, 0) = "零"
        str(0, 1) = "一"
        str(1, 1) = "壱"
        str(0, 2) = "二"
        str(1, 2) = "弐"
        str(0, 3) = "三"
        str(1, 3) = "参"
        str(0, 4) = "四"
        str(1, 4) = "四"
        str(0, 5) = "五"
        str(1, 5) = "五"
        str(0, 6) = "六"
        str(1, 6) = "六"
        str(0, 7) = "七"
        str(1, 7) = "七"
        str(0, 8) = "八"
        str(1, 8) = "八"
        str(0, 9) = "九"
        str(1, 9) = "九"

        ' unit(row, i) is the unit written after the digit i places from the right. It is 十 at 1,
        ' 百 at 2, 千 at 3 and 万 at 4, then 十 百 千 again, 億 at 8, and 十 百 千 at 9 to 11. Position 0
        ' has no unit.
        unit(0, 0) = Nothing
        unit(1, 1) = Nothing
        unit(0, 1) = "十"      '電話
        unit(1, 1) = "拾"
        unit(0, 2) = "百"
        unit(1, 2) = "百"
        unit(0, 3) = "千"
        unit(1, 3) = "千"
        unit(0, 4) = "万"
        unit(1, 4) = "万"
        unit(0, 5) = "十"      '電話
        unit(1, 5) = "拾"
        unit(0, 6) = "百"
        unit(1, 6) = "百"
        unit(0, 7) = "千"
        unit(1, 7) = "千"
        unit(0, 8) = "億"
        unit(1, 8) = "億"
        unit(0, 9) = "十"      '電話
        unit(1, 9) = "拾"
        unit(0, 10) = "百"      '電話
        unit(1, 10) = "百"
        unit(0, 11) = "千"      '電話
        unit(1, 11) = "千"

        '半角に変換
        convNum = StrConv(convNum, VbStrConv.Narrow)

        c = convNum

        strLen = Len(c)
        i = 0

        ans = Nothing

        Dim strIdx As Integer = 0
        If postFlg Then
            strIdx = IIf(ExtFlg, 1, 0)
        End If

        ' Worked with postFlg: 1200 gives 千二百 and 1000000 gives 百万. In the second case, the zero
        ' at position 4 still emits 万, because the group of up to four digits ending there, 100,
        ' is non-zero.
        Do While (strLen - i) > 0

            c = Mid(convNum, strLen - i, 1)
            Dim x As Integer = CInt(Val(c))

            If postFlg Then
                Select Case x
                    Case 0
                        If (i = 4 Or i = 8) AndAlso Val(Mid(convNum, Math.Max(1, strLen - i - 3), Math.Min(4, strLen - i))) > 0 Then
                            ans = unit(strIdx, i) & ans
                        End If
                    Case 1
                        ' A 1 is dropped before 十, 百 and 千 but kept before 万, 億 and at position 0,
                        ' so 11 gives 十一. With ExtFlg, the leftmost 1 always keeps its numeral, so
                        ' 10 gives 壱拾.
                        If strLen = i + 1 And ExtFlg Then
                            ans = str(strIdx, x) & unit(strIdx, i) & ans

                        Else

                            Select Case unit(strIdx, i)
                                Case Nothing, "万", "億"

                                    ans = str(strIdx, x) & unit(strIdx, i) & ans

                                Case Else
                                    ans = unit(strIdx, i) & ans
                            End Select
                        End If

                    Case Else
                        ans = str(strIdx, x) & unit(strIdx, i) & ans
                End Select
            Else
                ans = str(strIdx, x) & ans
            End If

            i = i + 1
        Loop

        Return ans
    End Function

    ''' <summary>
    ''' バイト数をカウント
    ''' </summary>
    ''' <param name="stTarget"></param>
    ''' <returns></returns>
    Public Shared Function LenB(stTarget As String) As Integer

        ' Counts the bytes of the Shift_JIS output, so ASCII characters count 1 and most Japanese
        ' characters 2. Characters without a Shift_JIS mapping count as whatever the encoder's
        ' replacement produces, with no adjustment as in gf_GetByte_Length.
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)

    End Function

    ''' <summary>
    ''' Counts width in Shift_JIS terms, one character at a time. A character that encodes to two or
    ''' more bytes counts 2, and one that encodes to a single byte counts 1. A character other than
    ''' ? that encodes to the single byte 63, the ? used for unmapped characters, counts 2. Worked:
    ''' a followed by あ gives 3, and an empty string gives 0.
    ''' </summary>
    Public Shared Function gf_GetByte_Length(ByVal sStr As String) As Integer
        Dim i As Integer
        Dim sWork As String
        Dim bWORK() As Byte
        Dim iOneWord As Integer
        Dim iRet As Integer = 0

        For i = 0 To sStr.Count - 1
            '1文字切り出し
            sWork = sStr.Substring(i, 1)

            'バイトデータへ変換
            bWORK = System.Text.Encoding.GetEncoding(932).GetBytes(sWork)
            If bWORK.Count >= 2 Then
                iOneWord = 2
            ElseIf bWORK.Count = 1 Then
                iOneWord = 1
                If Not sWork = "?" And bWORK(0) = 63 Then
                    iOneWord = 2
                End If
            End If

            '文字数計算
            iRet = iRet + iOneWord
        Next

        Return iRet
    End Function

    ''' <summary>
    ''' Normalizes hyphens in address text. With HyphenToOnbiki at 1, the ASCII hyphen and the
    ''' full-width hyphen-minus both become the prolonged sound mark, and nothing else changes.
    ''' Otherwise the whole string is widened by StrConv, so 1-2 becomes １－２ and letters are widened
    ''' as well.
    ''' </summary>
    Public Shared Function hyphen2WideOrOnbiki(ByVal inHyphenStr As String) As String

        If clsSettingXML._dcXMLValue(ConfigKeys.HyphenToOnbiki).Equals("1") Then
            '半角番地ハイフンはOnbikiに統一する
            inHyphenStr = inHyphenStr.Replace("-", "ー")
            inHyphenStr = inHyphenStr.Replace("－", "ー")
        Else
            Dim tmpInHyphen = StrConv(inHyphenStr, VbStrConv.Wide)
            inHyphenStr = tmpInHyphen
        End If
        Return inHyphenStr

    End Function

    ''' <summary>
    ''' Returns 1 when the image is portrait or square, meaning its width is not greater than its
    ''' height. Returns 0 when it is landscape, missing or unreadable, since every exception is
    ''' swallowed into 0. The Using blocks dispose the image and the stream on every path, including
    ''' the early Return.
    ''' </summary>
    Public Shared Function isDirectionImage(ByVal imagePath As String) As Integer
        Try
            If Not System.IO.File.Exists(imagePath) Then Return 0
            Using fs As New FileStream(imagePath, FileMode.Open, FileAccess.Read)
                Using img As Image = Image.FromStream(fs)
                    Dim imgWidth = img.Width
                    Dim imgHeight = img.Height
                    If imgWidth > imgHeight Then
                        Return 0
                    End If
                End Using
            End Using
            Return 1
        Catch ex As Exception
            Return 0
        End Try
    End Function

    'SQL文字列のフィルタを行う
    'str　…変換したい文字列
    'IsWildCard　…文字列中にワイルドカードが含まれている場合はTrue
    Public Shared Function sqlStrFilter(ByVal sIn As String, Optional bIsWildCard As Boolean = False) As String
        Dim rStr As String = ""

        ' 条件に使用する文字として、単一引用符(') を二重にする。
        rStr = sIn
        ' Doubles every single quote so the value can sit inside a quoted filter literal: O'Neil
        ' becomes O''Neil. With bIsWildCard, an opening bracket is also rewritten as [[] so that
        ' it matches literally in a LIKE pattern; a[b becomes a[[]b.
        rStr = Replace(rStr, "'", "''", 1, -1, CompareMethod.Text)
        'ワイルドカードの変換を行う場合
        If bIsWildCard Then
            ' ESCAPE 文字として左大括弧([)を含む文字を使用する場合、
            '   [[] と入力し、左大括弧をエスケープする必要がある。
            rStr = Replace(rStr, "[", "[[]", 1, -1, CompareMethod.Text)
        End If
        ' Ensures the method never returns Nothing, whatever Replace gave back for an empty or
        ' Nothing input.
        If IsNothing(rStr) Then rStr = ""
        Return rStr
    End Function

    ''' <summary>
    ''' Column-to-label table for the layout master: each key is a card column name and each value
    ''' its display label, and the empty key is the unspecified choice. It is read only through
    ''' getGenkoMasterDBItem. A duplicate key in any initializer in this class throws while the
    ''' class is first initialized, which makes every member of clsCommon unusable.
    ''' </summary>
    Private Shared genkoMasterDBItems As New Dictionary(Of String, String) From {
        {"", "（指定しない）"},
        {"sKaisyaNm", "会社名"},
        {"sSosikiNm", "組織名"},
        {"sBusyoNm1", "部署名１"},
        {"sBusyoNm2", "部署名２"},
        {"sBusyoNm3", "部署名３"},
        {"sYakuNm1", "役職名１"},
        {"sYakuNm2", "役職名２"},
        {"sSikakuNm1", "資格名１"},
        {"sSikakuNm2", "資格名２"},
        {"sKeitai", "携帯番号１"},
        {"sKeitai2", "携帯番号２"},
        {"sKeitai3", "携帯番号３"},
        {"sPasoID", "パソ通ＩＤ"},
        {"sEmail", "E-Mail1"},
        {"sEmail2", "E-Mail2"},
        {"sEmail3", "E-Mail3"},
        {"sVmail", "ボイスメール"},
        {"sURL", "ホームページ"},
        {"sBusho", "部署コード"},
        {"sBiko", "備考"},
        {"sAddressNm1", "住所名称1"},
        {"sYubin1", "郵便番号1"},
        {"sAddressA1", "住所1-1"},
        {"sAddressB1", "住所1-2"},
        {"sAddressC1", "住所1-3"},
        {"sTelA1", "TEL/FAX1-1"},
        {"sTelB1", "TEL/FAX1-2"},
        {"sFax1", "TEL/FAX1-3"},
        {"sTelFaxD1", "TEL/FAX1-4"},
        {"sTelFaxE1", "TEL/FAX1-5"},
        {"sTelFaxF1", "TEL/FAX1-6"},
        {"sAddressNm2", "住所名称2"},
        {"sYubin2", "郵便番号2"},
        {"sAddressA2", "住所2-1"},
        {"sAddressB2", "住所2-2"},
        {"sAddressC2", "住所2-3"},
        {"sTelA2", "TEL/FAX2-1"},
        {"sTelB2", "TEL/FAX2-2"},
        {"sFax2", "TEL/FAX2-3"},
        {"sTelFaxD2", "TEL/FAX2-4"},
        {"sTelFaxE2", "TEL/FAX2-5"},
        {"sTelFaxF2", "TEL/FAX2-6"},
        {"sAddressNm3", "住所名称3"},
        {"sYubin3", "郵便番号3"},
        {"sAddressA3", "住所3-1"},
        {"sAddressB3", "住所3-2"},
        {"sAddressC3", "住所3-3"},
        {"sTelA3", "TEL/FAX3-1"},
        {"sTelB3", "TEL/FAX3-2"},
        {"sFax3", "TEL/FAX3-3"},
        {"sTelFaxD3", "TEL/FAX3-4"},
        {"sTelFaxE3", "TEL/FAX3-5"},
        {"sTelFaxF3", "TEL/FAX3-6"},
        {"sFree1", "自由定義１"},
        {"sFree2", "自由定義２"},
        {"sFree3", "自由定義３"},
        {"sFree4", "自由定義４"},
        {"sFree5", "自由定義５"},
        {"sFree6", "自由定義６"},
        {"sFree7", "自由定義７"},
        {"sFree8", "自由定義８"},
        {"sFree9", "自由定義９"},
        {"sFree10", "自由定義１０"}
    }
    ''' <summary>
    ''' The same entries plus the four parts-selection image columns. By default Make_DDL lists this
    ''' table in the order the dictionary enumerates it.
    ''' </summary>
    Private Shared genkoMasterDBItems_AddPartsSentaku As New Dictionary(Of String, String) From {
        {"", "（指定しない）"},
        {"sKaisyaNm", "会社名"},
        {"sSosikiNm", "組織名"},
        {"sBusyoNm1", "部署名１"},
        {"sBusyoNm2", "部署名２"},
        {"sBusyoNm3", "部署名３"},
        {"sYakuNm1", "役職名１"},
        {"sYakuNm2", "役職名２"},
        {"sSikakuNm1", "資格名１"},
        {"sSikakuNm2", "資格名２"},
        {"sKeitai", "携帯番号１"},
        {"sKeitai2", "携帯番号２"},
        {"sKeitai3", "携帯番号３"},
        {"sPasoID", "パソ通ＩＤ"},
        {"sEmail", "E-Mail1"},
        {"sEmail2", "E-Mail2"},
        {"sEmail3", "E-Mail3"},
        {"sVmail", "ボイスメール"},
        {"sURL", "ホームページ"},
        {"sBusho", "部署コード"},
        {"sBiko", "備考"},
        {"sAddressNm1", "住所名称1"},
        {"sYubin1", "郵便番号1"},
        {"sAddressA1", "住所1-1"},
        {"sAddressB1", "住所1-2"},
        {"sAddressC1", "住所1-3"},
        {"sTelA1", "TEL/FAX1-1"},
        {"sTelB1", "TEL/FAX1-2"},
        {"sFax1", "TEL/FAX1-3"},
        {"sTelFaxD1", "TEL/FAX1-4"},
        {"sTelFaxE1", "TEL/FAX1-5"},
        {"sTelFaxF1", "TEL/FAX1-6"},
        {"sAddressNm2", "住所名称2"},
        {"sYubin2", "郵便番号2"},
        {"sAddressA2", "住所2-1"},
        {"sAddressB2", "住所2-2"},
        {"sAddressC2", "住所2-3"},
        {"sTelA2", "TEL/FAX2-1"},
        {"sTelB2", "TEL/FAX2-2"},
        {"sFax2", "TEL/FAX2-3"},
        {"sTelFaxD2", "TEL/FAX2-4"},
        {"sTelFaxE2", "TEL/FAX2-5"},
        {"sTelFaxF2", "TEL/FAX2-6"},
        {"sAddressNm3", "住所名称3"},
        {"sYubin3", "郵便番号3"},
        {"sAddressA3", "住所3-1"},
        {"sAddressB3", "住所3-2"},
        {"sAddressC3", "住所3-3"},
        {"sTelA3", "TEL/FAX3-1"},
        {"sTelB3", "TEL/FAX3-2"},
        {"sFax3", "TEL/FAX3-3"},
        {"sTelFaxD3", "TEL/FAX3-4"},
        {"sTelFaxE3", "TEL/FAX3-5"},
        {"sTelFaxF3", "TEL/FAX3-6"},
        {"sFree1", "自由定義１"},
        {"sFree2", "自由定義２"},
        {"sFree3", "自由定義３"},
        {"sFree4", "自由定義４"},
        {"sFree5", "自由定義５"},
        {"sFree6", "自由定義６"},
        {"sFree7", "自由定義７"},
        {"sFree8", "自由定義８"},
        {"sFree9", "自由定義９"},
        {"sFree10", "自由定義１０"},
        {"sPartsSentaku1", "選択イメージ１"},
        {"sPartsSentaku2", "選択イメージ２"},
        {"sPartsSentaku3", "選択イメージ３"},
        {"sPartsSentaku4", "選択イメージ４"}
    }
    ''' <summary>
    ''' The same as the previous table, with lPatternID added right after the empty choice. Make_DDL
    ''' switches to it when bAddPattern is True.
    ''' </summary>
    Private Shared genkoMasterDBItems_AddPatternPartsSentaku As New Dictionary(Of String, String) From {
        {"", "（指定しない）"},
        {"lPatternID", "パターン"},
        {"sKaisyaNm", "会社名"},
        {"sSosikiNm", "組織名"},
        {"sBusyoNm1", "部署名１"},
        {"sBusyoNm2", "部署名２"},
        {"sBusyoNm3", "部署名３"},
        {"sYakuNm1", "役職名１"},
        {"sYakuNm2", "役職名２"},
        {"sSikakuNm1", "資格名１"},
        {"sSikakuNm2", "資格名２"},
        {"sKeitai", "携帯番号１"},
        {"sKeitai2", "携帯番号２"},
        {"sKeitai3", "携帯番号３"},
        {"sPasoID", "パソ通ＩＤ"},
        {"sEmail", "E-Mail1"},
        {"sEmail2", "E-Mail2"},
        {"sEmail3", "E-Mail3"},
        {"sVmail", "ボイスメール"},
        {"sURL", "ホームページ"},
        {"sBusho", "部署コード"},
        {"sBiko", "備考"},
        {"sAddressNm1", "住所名称1"},
        {"sYubin1", "郵便番号1"},
        {"sAddressA1", "住所1-1"},
        {"sAddressB1", "住所1-2"},
        {"sAddressC1", "住所1-3"},
        {"sTelA1", "TEL/FAX1-1"},
        {"sTelB1", "TEL/FAX1-2"},
        {"sFax1", "TEL/FAX1-3"},
        {"sTelFaxD1", "TEL/FAX1-4"},
        {"sTelFaxE1", "TEL/FAX1-5"},
        {"sTelFaxF1", "TEL/FAX1-6"},
        {"sAddressNm2", "住所名称2"},
        {"sYubin2", "郵便番号2"},
        {"sAddressA2", "住所2-1"},
        {"sAddressB2", "住所2-2"},
        {"sAddressC2", "住所2-3"},
        {"sTelA2", "TEL/FAX2-1"},
        {"sTelB2", "TEL/FAX2-2"},
        {"sFax2", "TEL/FAX2-3"},
        {"sTelFaxD2", "TEL/FAX2-4"},
        {"sTelFaxE2", "TEL/FAX2-5"},
        {"sTelFaxF2", "TEL/FAX2-6"},
        {"sAddressNm3", "住所名称3"},
        {"sYubin3", "郵便番号3"},
        {"sAddressA3", "住所3-1"},
        {"sAddressB3", "住所3-2"},
        {"sAddressC3", "住所3-3"},
        {"sTelA3", "TEL/FAX3-1"},
        {"sTelB3", "TEL/FAX3-2"},
        {"sFax3", "TEL/FAX3-3"},
        {"sTelFaxD3", "TEL/FAX3-4"},
        {"sTelFaxE3", "TEL/FAX3-5"},
        {"sTelFaxF3", "TEL/FAX3-6"},
        {"sFree1", "自由定義１"},
        {"sFree2", "自由定義２"},
        {"sFree3", "自由定義３"},
        {"sFree4", "自由定義４"},
        {"sFree5", "自由定義５"},
        {"sFree6", "自由定義６"},
        {"sFree7", "自由定義７"},
        {"sFree8", "自由定義８"},
        {"sFree9", "自由定義９"},
        {"sFree10", "自由定義１０"},
        {"sPartsSentaku1", "選択イメージ１"},
        {"sPartsSentaku2", "選択イメージ２"},
        {"sPartsSentaku3", "選択イメージ３"},
        {"sPartsSentaku4", "選択イメージ４"}
    }

    ''' <summary>
    ''' Choices for Make_KyotenMasterItemDDL: the empty choice and the three department name
    ''' columns.
    ''' </summary>
    Private Shared kyotenMasterDBItems As New Dictionary(Of String, String) From {
        {"", "（指定しない）"},
        {"sBusyoNm1", "部署名１"},
        {"sBusyoNm2", "部署名２"},
        {"sBusyoNm3", "部署名３"}
    }

    ''' <summary>
    ''' Per-table column-to-label maps, one for each table name registered in tblLogicalName below.
    ''' getLogicalName reads them and returns an empty string for anything missing.
    ''' </summary>
    Private Shared tblGaijiLogicalName As New Dictionary(Of String, String) From {
        {"lID", "ID"},
        {"sFontCode", "文字コード"},
        {"sYomi", "読み"},
        {"sOyamoji", "親文字"},
        {"lKakuNum", "画数"},
        {"lGaijiType", "外字種別"},
        {"sConvFontCode", "変換文字コード"}
    }

    Private Shared tblHaisoLogicalName As New Dictionary(Of String, String) From {
        {"sOrgaID", "企業ID"},
        {"sHaisoCode", "配送コード"},
        {"sHaisoName", "配送名"},
        {"lHaisoType", "配送種別"},
        {"sSendName", "送り先名"},
        {"sYubin", "郵便番号"},
        {"sAdd1", "住所１"},
        {"sAdd2", "住所２"},
        {"sAdd3", "住所３"},
        {"sTel", "電話番号"},
        {"sEtc1", "その他１"},
        {"sEtc2", "その他２"},
        {"lPrice", "価格"},
        {"lSort", "ソート番号"}
    }

    Private Shared tblSeikyuLogicalName As New Dictionary(Of String, String) From {
        {"sOrgaID", "企業ID"},
        {"sSeikyuCode", "請求先コード"},
        {"sSeikyuName", "請求先名"},
        {"lSort", "ソート番号"}
    }

    Private Shared PTMLogicalName As New Dictionary(Of String, String) From {
        {"sOrgaID", "企業ID"},
        {"lID", "パターンID"},
        {"iSide", "刷面"},
        {"lIDSeisaku", "制作パターンID"},
        {"lDefNumChgMode", "出力変換"},
        {"lSort", "ソート"},
        {"T", "タイトル"},
        {"F", "ファイル"},
        {"iKoyu", "固有イメージ"},
        {"iSentaku1", "選択イメージ１"},
        {"iSentaku2", "選択イメージ２"},
        {"iSentaku3", "選択イメージ３"},
        {"iSentaku4", "選択イメージ４"},
        {"dUpdate", "更新日"},
        {"lPatternType", "パターン種別"}
    }

    Private Shared tblAddMasterLogicalName As New Dictionary(Of String, String) From {
        {"sOrgaID", "企業ID"},
        {"sOfficeID", "オフィスID"},
        {"sOfficeName", "オフィス名"},
        {"lPrintSide", "刷面"},
        {"lSort", "ソート"},
        {"sAddressNm1", "住所名称"},
        {"sYubin1", "郵便番号"},
        {"sAddressA1", "住所１"},
        {"sAddressB1", "住所２"},
        {"sAddressC1", "住所３"},
        {"sTelA1", "Tel/Fax1"},
        {"sTelB1", "Tel/Fax2"},
        {"sFax1", "Tel/Fax3"},
        {"sTelFaxD1", "Tel/Fax4"},
        {"sTelFaxE1", "Tel/Fax5"},
        {"sTelFaxF1", "Tel/Fax6"},
        {"lType", "種別"}
    }

    Private Shared ADMLogicalName As New Dictionary(Of String, String) From {
        {"sOrgaID", "企業ID"},
        {"sSyainNo", "社員番号"},
        {"sPassword", "パスワード"},
        {"iCompetence", "権限"},
        {"sBusho", "部署"},
        {"sNameSei", "姓"},
        {"sNameMei", "名"},
        {"sEMail", "Eメール"},
        {"sHiKanriID", "被管理ID"},
        {"sKanriID", "管理ID"},
        {"iRecvAplyMail", "申請メール受信"},
        {"lApproval", "承認レベル"},
        {"salt", "パスワードソルト"},
        {"notLogin", "利用制限"},
        {"lastLoginDate", "最終ログイン日"},
        {"sOfficeCode", "オフィスコード"}
    }

    Private Shared QuotationTableLogicalName As New Dictionary(Of String, String) From {
        {"sOrgaID", "企業ID"},
        {"lID", "引用ID"},
        {"iSide", "刷面"},
        {"lSort", "ソート"},
        {"lParentID", "親引用ID"},
        {"lLevel", "階層"},
        {"sType", "種別"},
        {"sDisplay", "表示項目"},
        {"sText", "テキスト"}
    }

    Private Shared KyotenMasterLogicalName As New Dictionary(Of String, String) From {
        {"sOrgaID", "企業ID"},
        {"sID", "拠点ID"},
        {"iSide", "刷面"},
        {"lSort", "ソート"},
        {"sParentID", "親拠点ID"},
        {"lLevel", "階層"},
        {"sType", "種別"},
        {"sDisplay", "表示項目"},
        {"sText", "テキスト"},
        {"sAddressNm1", "住所名称"},
        {"sYubin", "郵便番号"},
        {"sAddressA1", "住所1"},
        {"sAddressB1", "住所2"},
        {"sAddressC1", "住所3"},
        {"sTelA1", "Tel/Fax1"},
        {"sTelB1", "Tel/Fax2"},
        {"sFax1", "Tel/Fax3"},
        {"sTelFaxD1", "Tel/Fax4"},
        {"sTelFaxE1", "Tel/Fax5"},
        {"sTelFaxF1", "Tel/Fax6"}
    }

    Private Shared tblProductLogicalName As New Dictionary(Of String, String) From {
        {"sOrgaID", "企業ID"},
        {"sProductCode", "商品コード"},
        {"sName", "商品名"},
        {"lPrintSide", "刷面"}
    }

    Private Shared tblProductPTMLogicalName As New Dictionary(Of String, String) From {
        {"sOrgaID", "企業ID"},
        {"sProductCode", "商品コード"},
        {"lID", "パターンID"},
        {"lPrintSide", "刷面"}
    }

    Private Shared tblPriceTableLogicalName As New Dictionary(Of String, String) From {
        {"sOrgaID", "企業ID"},
        {"sProductCode", "商品コード"},
        {"lHakoNum", "箱数"},
        {"lPrice", "価格"}
    }

    ''' <summary>
    ''' Labels for the MSD columns. getLogicalNameMSD falls back to this table when the input form
    ''' definition has no label for a column.
    ''' </summary>
    Private Shared MSDLogicalName As New Dictionary(Of String, String) From {
        {"sOrgaID", "企業ID"},
        {"sSyainNo", "社員番号"},
        {"sMeishiNo", "名刺番号"},
        {"lKigawari", "期替わり"},
        {"lPrintSide", "刷面"},
        {"lPatternID", "パターンID"},
        {"lOrderStatus", "発注状態"},
        {"sBusyoNm1", "部署名１"},
        {"sBusyoNm2", "部署名２"},
        {"sBusyoNm3", "部署名３"},
        {"sSikakuNm1", "資格名１"},
        {"sSikakuNm2", "資格名２"},
        {"sRubiSei", "ルビ(姓)"},
        {"sRubiMei", "ルビ(名)"},
        {"sNameSei", "名前(姓)"},
        {"sNameMei", "名前(名)"},
        {"sKeitai", "携帯番号１"},
        {"sPasoID", "パソ通ID"},
        {"sEmail", "メールアドレス１"},
        {"sURL", "URL"},
        {"sFree1", "自由定義１"},
        {"sFree2", "自由定義２"},
        {"sFree3", "自由定義３"},
        {"sFree4", "自由定義４"},
        {"sKeitai2", "携帯番号２"},
        {"sKeitai3", "携帯番号３"},
        {"sEmail2", "メールアドレス２"},
        {"sEmail3", "メールアドレス３"},
        {"sFree5", "自由定義５"},
        {"sFree6", "自由定義６"},
        {"sFree7", "自由定義７"},
        {"sFree8", "自由定義８"},
        {"sFree9", "自由定義９"},
        {"sFree10", "自由定義１０"},
        {"sGaiji", "外字"},
        {"sJidori", "字取り"},
        {"sMoskmNameSei", "申請者名(姓)"},
        {"sMoskmNameMei", "申請者名(名)"},
        {"sBiko", "備考"},
        {"sHaisoCode", "配送先コード"},
        {"lMoskmNum", "発注数"},
        {"sBusho", "部署"},
        {"sBikoHacchu", "発注備考"},
        {"lApproval", "現在の承認段階"},
        {"sShoninSyainNo", "承認者社員番号"},
        {"sAddressNm1", "住所名１"},
        {"sYubin1", "郵便番号１"},
        {"sAddressA1", "住所Ａ１"},
        {"sAddressB1", "住所Ｂ１"},
        {"sAddressC1", "住所Ｃ１"},
        {"sTelA1", "電話番号Ａ１"},
        {"sTelB1", "電話番号Ｂ１"},
        {"sFax1", "FAX１"},
        {"sTelFaxD1", "電話番号ＦＡＸＤ１"},
        {"sTelFaxE1", "電話番号ＦＡＸＥ１"},
        {"sTelFaxF1", "電話番号ＦＡＸＦ１"},
        {"sAddressNm2", "住所名２"},
        {"sYubin2", "郵便番号２"},
        {"sAddressA2", "住所Ａ２"},
        {"sAddressB2", "住所Ｂ２"},
        {"sAddressC2", "住所Ｃ２"},
        {"sTelA2", "電話番号Ａ２"},
        {"sTelB2", "電話番号Ｂ２"},
        {"sFax2", "FAX２"},
        {"sTelFaxD2", "電話番号ＦＡＸＤ２"},
        {"sTelFaxE2", "電話番号ＦＡＸＥ２"},
        {"sTelFaxF2", "電話番号ＦＡＸＦ２"},
        {"sAddressNm3", "住所名３"},
        {"sYubin3", "郵便番号３"},
        {"sAddressA3", "住所Ａ３"},
        {"sAddressB3", "住所Ｂ３"},
        {"sAddressC3", "住所Ｃ３"},
        {"sTelA3", "電話番号Ａ３"},
        {"sTelB3", "電話番号Ｂ３"},
        {"sFax3", "FAX３"},
        {"sTelFaxD3", "電話番号ＦＡＸＤ３"},
        {"sTelFaxE3", "電話番号ＦＡＸＥ３"},
        {"sTelFaxF3", "電話番号ＦＡＸＦ３"},
        {"sPartsSentaku1", "部品選択１"},
        {"sPartsSentaku2", "部品選択２"},
        {"sPartsSentaku3", "部品選択３"},
        {"sPartsSentaku4", "部品選択４"},
        {"sHaisoName", "配送先名"},
        {"sSeikyuCode", "請求コード"},
        {"sSeikyuName", "請求名"},
        {"sYakuNm1", "役員名１"},
        {"sYakuNm2", "役員名２"},
        {"dSCDAY", "更新日"},
        {"dMoskmDate", "申し込み日時"},
        {"dShinseiDate", "申請日時"},
        {"sApprovalSyainNo", "承認者社員番号"},
        {"lPAPR_MODE", "名刺種別"},
        {"sShinseiSyainNo", "承認者社員番号（指定）"},
        {"sVmail", "ボイスメール"},
        {"sHaisoYubin", "配送先郵便番号"},
        {"sHaisoSendName", "配送先名"},
        {"sHaisoContact", "配送先連絡先"},
        {"sHaisoAdd3", "配送先住所３"},
        {"sHaisoAdd2", "配送先住所２"},
        {"sHaisoAdd1", "配送先住所１"},
        {"lHaisoType", "配送種別"},
        {"sMoskmKaisyaNm", "申し込み企業名"},
        {"sMoskmKaisyaBusyo", "申し込み部署名"},
        {"sKaisyaNm", "会社名"},
        {"sSosikiNm", "組織名"},
        {"lSeisakuPatternID", "制作パターンID"},
        {"sGenkaCode", "原価コード"},
        {"sSeikyuSyainNo", "請求担当者社員番号"}
    }

    Private Shared tblADMTmpRegistLogicalName As New Dictionary(Of String, String) From {
        {"sOrgaID", "企業ID"},
        {"sSyainNo", "社員番号"},
        {"sPassword", "パスワード"},
        {"iCompetence", "権限"},
        {"sBusho", "部署"},
        {"sNameSei", "姓"},
        {"sNameMei", "名"},
        {"sEMail", "Eメール"},
        {"sHiKanriID", "被管理ID"},
        {"sKanriID", "管理ID"},
        {"iRecvAplyMail", "申請メール受信"},
        {"lApproval", "承認レベル"},
        {"salt", "パスワードソルト"}
    }

    Private Shared tblSAPUserLogicalName As New Dictionary(Of String, String) From {
        {"nRowNo", "行番号"},
        {"sSyainNo", "社員番号"},
        {"sOrgaID", "企業ID"},
        {"sCorporateCode", "会社コード"},
        {"sSeikyuCode", "請求コード"},
        {"sName", "請求者名"}
    }

    Private Shared tblDratatiaAgencyLogicalName As New Dictionary(Of String, String) From {
        {"sOrgaID", "行番号"},
        {"sShareCode", "社員番号"},
        {"sCol1", "列1"},
        {"sCol2", "列2"},
        {"sCol3", "列3"},
        {"sCol4", "列4"},
        {"sCol5", "列5"},
        {"sCol6", "列6"}
    }

    ''' <summary>
    ''' Registry from table name to its label map. Shared fields initialize in declaration order, so
    ''' this dictionary must stay below every map it refers to; placed above them, it would capture
    ''' Nothing for each one.
    ''' </summary>
    Private Shared tblLogicalName As New Dictionary(Of String, Dictionary(Of String, String)) From {
        {"tblGaiji", tblGaijiLogicalName},
        {"tblHaiso", tblHaisoLogicalName},
        {"tblSeikyu", tblSeikyuLogicalName},
        {"PTM", PTMLogicalName},
        {"tblAddMaster", tblAddMasterLogicalName},
        {"ADM", ADMLogicalName},
        {"QuotationTable", QuotationTableLogicalName},
        {"KyotenMaster", KyotenMasterLogicalName},
        {"tblProduct", tblProductLogicalName},
        {"tblProductPTM", tblProductPTMLogicalName},
        {"tblPriceTable", tblPriceTableLogicalName},
        {"MSD", MSDLogicalName},
        {"tblADMTmpRegist", tblADMTmpRegistLogicalName},
        {"tblSAPUser", tblSAPUserLogicalName},
        {"tblDratatiaAgency", tblDratatiaAgencyLogicalName}
    }

    ''' <summary>
    ''' Label lookup that returns an empty string instead of throwing for an unknown key, and also
    ''' for a Nothing key. The three methods below behave the same way on their own tables.
    ''' </summary>
    Public Shared Function getGenkoMasterDBItem(key As String) As String
        Try
            Return genkoMasterDBItems(key)
        Catch ex As Exception
            Return ""
        End Try
    End Function
    Public Shared Function getGenkoMasterDBItem_AddPartsSentaku(key As String) As String
        Try
            Return genkoMasterDBItems_AddPartsSentaku(key)
        Catch ex As Exception
            Return ""
        End Try
    End Function
    Public Shared Function getGenkoMasterDBItem_AddPatternPartsSentaku(key As String) As String
        Try
            Return genkoMasterDBItems_AddPatternPartsSentaku(key)
        Catch ex As Exception
            Return ""
        End Try
    End Function
    Public Shared Function getKyotenMasterDBItem(key As String) As String
        Try
            Return kyotenMasterDBItems(key)
        Catch ex As Exception
            Return ""
        End Try
    End Function


    ''' <summary>
    ''' Builds the OPTION lines of a select list from one of the layout master tables. Each line is
    ''' indented with seven tabs, because gTab(6) gives seven, and ends with CRLF. The option whose
    ''' key equals typeValue carries SELECTED, so typeValue sBiko marks the option with VALUE sBiko.
    ''' Other options keep a space before the closing bracket. With bEmpty, only the first entry,
    ''' the empty choice, is skipped, because the flag is cleared on that first pass.
    ''' </summary>
    Public Shared Function Make_DDL(ByVal typeValue As String, Optional ByVal bEmpty As Boolean = False, Optional ByVal bAddPattern As Boolean = False) As String

        '宣言
        Make_DDL = ""
        Dim sRetStr As String = String.Empty

        'DDLをつくる
        Dim dspDBItems As Dictionary(Of String, String)
        If bAddPattern Then
            dspDBItems = genkoMasterDBItems_AddPatternPartsSentaku
        Else
            dspDBItems = genkoMasterDBItems_AddPartsSentaku
        End If

        For Each disp As KeyValuePair(Of String, String) In dspDBItems
            If bEmpty Then
                bEmpty = False
            Else
                sRetStr &= gTab(6) & "<OPTION VALUE=""" & disp.Key & """ " _
                        & IIf(typeValue = disp.Key, "SELECTED", "") _
                        & ">" & disp.Value & "</OPTION>" _
                        & vbCrLf
            End If
        Next
        Make_DDL = sRetStr

    End Function

    ''' <summary>
    ''' Same construction as Make_DDL, applied to the kyotenMasterDBItems table.
    ''' </summary>
    Public Shared Function Make_KyotenMasterItemDDL(ByVal typeValue As String, Optional ByVal bEmpty As Boolean = False) As String

        '宣言
        Make_KyotenMasterItemDDL = ""
        Dim sRetStr As String = String.Empty

        'DDLをつくる
        Dim dspDBItems As Dictionary(Of String, String)
        dspDBItems = kyotenMasterDBItems
        For Each disp As KeyValuePair(Of String, String) In dspDBItems
            If bEmpty Then
                bEmpty = False
            Else
                sRetStr &= gTab(6) & "<OPTION VALUE=""" & disp.Key & """ " _
                        & IIf(typeValue = disp.Key, "SELECTED", "") _
                        & ">" & disp.Value & "</OPTION>" _
                        & vbCrLf
            End If
        Next
        Make_KyotenMasterItemDDL = sRetStr

    End Function
    ''' <summary>
    ''' Regenerates js\ORGA\ORGA_GenkoMaster0.js and ORGA_GenkoMaster1.js, where ORGA is sOrgaID,
    ''' one per printing side, from MakeQuotationScript, creating the folder first. The files are
    ''' overwritten as UTF-8 without a byte order mark. Any exception from the template read, the
    ''' query or the write propagates, so a call that returns at all returns True.
    ''' </summary>
    Public Shared Function lf_MakeGenkoMasterJS(ByVal sOrgaID As String, ByRef DBConnection As clsDBConnection) As Boolean
        clsLog.Debug("lf_MakeGenkoMasterJS() START----------------------------")

        lf_MakeGenkoMasterJS = False
        Dim sFile As String
        Dim iFile As Integer
        Dim MasterScript As String

        Dim AppPath As String = getBaseDirectory() & "js\" & sOrgaID & "\"
        If System.IO.Directory.Exists(AppPath) = False Then
            System.IO.Directory.CreateDirectory(AppPath)
        End If

        For i As Long = 0 To 1
            sFile = getBaseDirectory() & "js\" & sOrgaID & "\" & sOrgaID & "_GenkoMaster" & i & ".js"
            clsLog.Debug("lf_MakeGenkoMasterJS() gAppPath=" & getBaseDirectory())
            iFile = FreeFile()
            clsLog.Debug("lf_MakeGenkoMasterJS() sFile=" & sFile)

            MasterScript = MakeQuotationScript(sOrgaID, i, DBConnection)
            OpenFile_writeString(sFile, MasterScript)
        Next i

        clsLog.Debug("lf_MakeGenkoMasterJS() E N D----------------------------")
        lf_MakeGenkoMasterJS = True

    End Function

    ''' <summary>
    ''' Fills the Quotation_base.js template for one organization and side. %MASTERDATALIST% becomes
    ''' one JavaScript array per QuotationTable row holding lID, sType, sDisplay, sText, lParentID
    ''' and lLevel as escaped strings, with rows separated by a comma and a line break. %TREELAYER%
    ''' becomes one array per sType among the root rows (lParentID 0). Each lists the distinct type
    ''' and level pairs found in those roots' subtrees. A placeholder the template lacks leaves the
    ''' text unchanged.
    ''' </summary>
    Public Shared Function MakeQuotationScript(sOrgaID As String, iSide As Long, ByRef DBConnection As clsDBConnection) As String

        clsLog.Debug("QuotationTableのjs生成")
        clsLog.Debug("sOrgaID : " & sOrgaID)
        clsLog.Debug("iSide : " & iSide)

        Dim strMSBJS As String = clsCommon.getBaseDirectory() & "js/base/Quotation_base.js"
        ' The Integer 3 is converted to the FileShare parameter of OpenFile_getString and equals
        ' FileShare.ReadWrite.
        Const FILESHARE_OPTION As Integer = 3 'FileShare.ReadWrite 上書き不可で書き込み可能(他プロセスはアクセス可能)

        Dim sRet As String = clsCommon.OpenFile_getString(strMSBJS, FILESHARE_OPTION)
        Dim tbl As New clsDataTable(tableNameList.QuotationTable, DBConnection)
        Dim dicWhere As New Dictionary(Of String, String)

        dicWhere.Add(QuotationTable.sOrgaID, sOrgaID)
        dicWhere.Add(QuotationTable.iSide, iSide)

        tbl.DBSelect(tbl.createWhere(dicWhere))

        Dim lstMasterData = clsAboutCSV.clsDataTable2listDictionary(tbl, False)

        Dim sbList As New System.Text.StringBuilder

        For Each _dic As Dictionary(Of String, String) In lstMasterData

            If sbList.Length > 0 Then
                sbList.AppendLine(",")
            End If
            sbList.Append(vbTab & "[")
            sbList.Append("""" & toJsString(_dic.Item(QuotationTable.lID)) & """,")
            sbList.Append("""" & toJsString(_dic.Item(QuotationTable.sType)) & """,")
            sbList.Append("""" & toJsString(_dic.Item(QuotationTable.sDisplay)) & """,")
            sbList.Append("""" & toJsString(_dic.Item(QuotationTable.sText)) & """,")
            sbList.Append("""" & toJsString(_dic.Item(QuotationTable.lParentID)) & """,")
            sbList.Append("""" & toJsString(_dic.Item(QuotationTable.lLevel)) & """")
            sbList.Append("]")
        Next

        sRet = sRet.Replace("%MASTERDATALIST%", sbList.ToString)
        clsLog.Debug("QuotationBase_js %MASTERDATALIST% の置換")


        Dim dTbl As DataTable = tbl.TableValue
        Dim lstTreeDetail As New List(Of List(Of String))   '同一 sType の階層を集約するためのList
        Dim lstTreeLayer As New List(Of String)
        Dim target As String = ""

        ' Root rows are sorted by sType, so all roots of one type are adjacent. When the type
        ' changes, the pairs gathered so far are stored as one group and collection starts again.
        For Each DataRow_SelectedQuotation As DataRow In dTbl.Select(QuotationTable.lParentID & "= 0", QuotationTable.sType)
            If target.Equals("") Then
                '初期ターゲット
                target = DataRow_SelectedQuotation(QuotationTable.sType)
            Else
                If Not target.Equals(DataRow_SelectedQuotation.Item(QuotationTable.sType)) Then
                    '次のターゲット
                    target = DataRow_SelectedQuotation.Item(QuotationTable.sType)
                    ' A copy is stored because the Clear on the next line would otherwise empty
                    ' the group just saved.
                    lstTreeDetail.Add(New List(Of String)(lstTreeLayer))
                    lstTreeLayer.Clear()
                End If
            End If

            ' lLevel is written unquoted so it becomes a JavaScript number: type A at level 1
            ' gives ["A",1].
            Dim rootTree As String = "[""" _
                                   & toJsString(DataRow_SelectedQuotation.Item(QuotationTable.sType)) _
                                   & """," _
                                   & DataRow_SelectedQuotation.Item(QuotationTable.lLevel) _
                                   & "]"
            ' Contains keeps each type and level pair once per group, even when several roots or
            ' descendants share it.
            If Not lstTreeLayer.Contains(rootTree) Then
                lstTreeLayer.Add(rootTree)
            End If

            makeTreeLayer(DataRow_SelectedQuotation.Item(QuotationTable.lID), dTbl, lstTreeLayer)
        Next
        ' The last group is stored after the loop. With no root rows at all, this still adds one
        ' empty group, rendered as brackets around a single tab line.
        lstTreeDetail.Add(New List(Of String)(lstTreeLayer))


        Dim sbListBase As New StringBuilder
        For Each lstStr In lstTreeDetail
            If sbListBase.Length > 0 Then
                sbListBase.Append(",")
            End If
            sbListBase.AppendLine("[")
            sbListBase.AppendLine(vbTab & String.Join("," & vbCrLf & vbTab, lstStr.ToArray))
            sbListBase.Append("]")
        Next

        sRet = sRet.Replace("%TREELAYER%", sbListBase.ToString)
        clsLog.Debug("QuotationBase_js %MASTERDATALIST% の置換")

        Return sRet

    End Function

    ''' <summary>
    ''' Depth-first walk over the children of parentID, sorted by sType. Each child's type and level
    ''' pair is added if new, then the walk descends into that child's own children. parentID is
    ''' placed unquoted into a numeric filter. The parent links must form a tree, because a cycle
    ''' would recurse until the stack overflows.
    ''' </summary>
    Public Shared Sub makeTreeLayer(parentID As String, dbQuotation As DataTable, ByRef Temp_lstTreeLayer As List(Of String))

        For Each DataRow_SelectedQuotation In dbQuotation.Select(QuotationTable.lParentID & "=" & parentID, QuotationTable.sType)
            Dim rootTree As String = "[""" _
                        & toJsString(DataRow_SelectedQuotation.Item(QuotationTable.sType)) _
                        & """," _
                        & DataRow_SelectedQuotation.Item(QuotationTable.lLevel) _
                        & "]"
            If Not Temp_lstTreeLayer.Contains(rootTree) Then
                Temp_lstTreeLayer.Add(rootTree)
            End If
            makeTreeLayer(DataRow_SelectedQuotation.Item(QuotationTable.lID), dbQuotation, Temp_lstTreeLayer)
        Next
    End Sub

    ''' <summary>
    ''' The same walk for the kyoten master, where parent and child IDs are strings. The parent ID
    ''' is quoted in the filter, and the recursion follows sID.
    ''' </summary>
    Public Shared Sub makeTreeLayer_kyoten(parentID As String, dbQuotation As DataTable, ByRef Temp_lstTreeLayer As List(Of String))

        For Each DataRow_SelectedQuotation In dbQuotation.Select(KyotenMasterTable.sParentID & "='" & parentID & "'", QuotationTable.sType)
            Dim rootTree As String = "[""" _
                        & toJsString(DataRow_SelectedQuotation.Item(KyotenMasterTable.sType)) _
                        & """," _
                        & DataRow_SelectedQuotation.Item(KyotenMasterTable.lLevel) _
                        & "]"
            If Not Temp_lstTreeLayer.Contains(rootTree) Then
                Temp_lstTreeLayer.Add(rootTree)
            End If
            makeTreeLayer_kyoten(DataRow_SelectedQuotation.Item(KyotenMasterTable.sID), dbQuotation, Temp_lstTreeLayer)
        Next
    End Sub

    ''' <summary>
    ''' Writes js\ORGA\ORGA_KyotenMasterMY.js with a CheckKyotenCode(code) function whose switch
    ''' maps each sKyotenCode to its sKyotenName and returns an empty string for unknown codes. When
    ''' the organization has no rows, an existing file is deleted instead, so no script with
    ''' outdated codes remains. Values pass through toJsString, which escapes both quote characters,
    ''' so a quote in a code or name does not end the single-quoted literal.
    ''' </summary>
    Public Shared Function lf_MakeKyotenMasterMYJS(ByVal sOrgaID As String, ByRef DBConnection As clsDBConnection) As Boolean
        clsLog.Debug("lf_MakeKyotenMasterMYJS() START----------------------------")

        lf_MakeKyotenMasterMYJS = False
        Dim sFile As String
        Dim iFile As Integer
        Dim MasterScript As String

        Dim AppPath As String = getBaseDirectory() & "js\" & sOrgaID & "\"
        If System.IO.Directory.Exists(AppPath) = False Then
            System.IO.Directory.CreateDirectory(AppPath)
        End If

        Dim tbl As New clsDataTable(KyotenMasterMYTable.tableName, DBConnection)
        Dim dic As New Dictionary(Of String, String)

        dic.Add(KyotenMasterMYTable.sOrgaID, sOrgaID)

        tbl.DBSelect(tbl.createWhere(dic))

        sFile = getBaseDirectory() & "js\" & sOrgaID & "\" & sOrgaID & "_KyotenMasterMY" & ".js"

        If (tbl.TableValue.Rows.Count > 0) Then
            Dim lstMasterData = clsAboutCSV.clsDataTable2listDictionary(tbl, False)

            clsLog.Debug("lf_MakeKyotenMasterMYJS() gAppPath=" & getBaseDirectory())
            iFile = FreeFile()
            clsLog.Debug("lf_MakeKyotenMasterMYJS() sFile=" & sFile)

            MasterScript = ""

            MasterScript &= "function CheckKyotenCode(code){" & vbCrLf
            ' gTab(0) gives one tab, gTab(1) two and gTab(2) three, so the function body, the case
            ' labels and the case statements are indented increasingly deep.
            MasterScript &= gTab(0) & "let rtn = '';" & vbCrLf
            MasterScript &= gTab(0) & "switch (code){" & vbCrLf

            For Each dicRow As Dictionary(Of String, String) In lstMasterData
                MasterScript &= gTab(1) & "case '" & toJsString(dicRow.Item("sKyotenCode")) & "':" & vbCrLf
                MasterScript &= gTab(2) & "rtn = '" & toJsString(dicRow.Item("sKyotenName")) & "';" & vbCrLf
                MasterScript &= gTab(2) & "break;" & vbCrLf
            Next

            If (lstMasterData.Count > 0) Then
                MasterScript &= gTab(1) & "default:" & vbCrLf
                MasterScript &= gTab(2) & "rtn = '';" & vbCrLf
                MasterScript &= gTab(2) & "break;" & vbCrLf
            End If

            MasterScript &= gTab(0) & "}" & vbCrLf
            MasterScript &= gTab(0) & "return rtn;" & vbCrLf

            MasterScript &= "}" & vbCrLf
            OpenFile_writeString(sFile, MasterScript)
        Else
            If System.IO.File.Exists(sFile) Then System.IO.File.Delete(sFile)
        End If

        clsLog.Debug("lf_MakeKyotenMasterMYJS() E N D----------------------------")
        lf_MakeKyotenMasterMYJS = True

    End Function
    ''' <summary>
    ''' Same two-file generation as lf_MakeGenkoMasterJS, using MakeKyotenMasterScript and the
    ''' _KyotenMaster file names.
    ''' </summary>
    Public Shared Function lf_MakeKyotenMasterJS(ByVal sOrgaID As String, ByRef DBConnection As clsDBConnection) As Boolean
        clsLog.Debug("lf_MakeKyotenMasterJS() START----------------------------")

        lf_MakeKyotenMasterJS = False
        Dim sFile As String
        Dim iFile As Integer
        Dim MasterScript As String

        Dim AppPath As String = getBaseDirectory() & "js\" & sOrgaID & "\"
        If System.IO.Directory.Exists(AppPath) = False Then
            System.IO.Directory.CreateDirectory(AppPath)
        End If

        For i As Long = 0 To 1
            sFile = getBaseDirectory() & "js\" & sOrgaID & "\" & sOrgaID & "_KyotenMaster" & i & ".js"
            clsLog.Debug("lf_MakeKyotenMasterJS() gAppPath=" & getBaseDirectory())
            iFile = FreeFile()
            clsLog.Debug("lf_MakeKyotenMasterJS() sFile=" & sFile)

            MasterScript = MakeKyotenMasterScript(sOrgaID, i, DBConnection)
            OpenFile_writeString(sFile, MasterScript)
        Next i

        clsLog.Debug("lf_MakeKyotenMasterJS() E N D----------------------------")
        lf_MakeKyotenMasterJS = True

    End Function

    ''' <summary>
    ''' Fills KyotenMaster_base.js for one organization and side with three lists. %MASTERDATALIST%
    ''' gets one array per row with sID, sType, sDisplay, sText, sParentID and lLevel. %TREELAYER%
    ''' gets the type and level groups collected through makeTreeLayer_kyoten from root rows, those
    ''' whose sParentID is the empty string. %ADDDATA% gets one entry per row and address column,
    ''' built by MakeKyotenMasterScript_Address.
    ''' </summary>
    Public Shared Function MakeKyotenMasterScript(sOrgaID As String, iSide As Long, ByRef DBConnection As clsDBConnection) As String

        clsLog.Debug("KyotenMasterTableのjs生成")
        clsLog.Debug("sOrgaID : " & sOrgaID)
        clsLog.Debug("iSide : " & iSide)

        Dim strMSBJS As String = clsCommon.getBaseDirectory() & "js/base/KyotenMaster_base.js"
        Const FILESHARE_OPTION As Integer = 3 'FileShare.ReadWrite 上書き不可で書き込み可能(他プロセスはアクセス可能)

        Dim sRet As String = clsCommon.OpenFile_getString(strMSBJS, FILESHARE_OPTION)
        Dim tbl As New clsDataTable(tableNameList.KyotenMaster, DBConnection)
        Dim dicWhere As New Dictionary(Of String, String)

        dicWhere.Add(KyotenMasterTable.sOrgaID, sOrgaID)
        dicWhere.Add(KyotenMasterTable.iSide, iSide)

        tbl.DBSelect(tbl.createWhere(dicWhere))

        Dim lstMasterData = clsAboutCSV.clsDataTable2listDictionary(tbl, False)

        Dim sbList As New System.Text.StringBuilder

        For Each _dic As Dictionary(Of String, String) In lstMasterData

            If sbList.Length > 0 Then
                sbList.AppendLine(",")
            End If
            sbList.Append(vbTab & "[")
            sbList.Append("""" & toJsString(_dic.Item(KyotenMasterTable.sID)) & """,")
            sbList.Append("""" & toJsString(_dic.Item(KyotenMasterTable.sType)) & """,")
            sbList.Append("""" & toJsString(_dic.Item(KyotenMasterTable.sDisplay)) & """,")
            sbList.Append("""" & toJsString(_dic.Item(KyotenMasterTable.sText)) & """,")
            sbList.Append("""" & toJsString(_dic.Item(KyotenMasterTable.sParentID)) & """,")
            sbList.Append("""" & toJsString(_dic.Item(KyotenMasterTable.lLevel)) & """")
            sbList.Append("]")
        Next

        sRet = sRet.Replace("%MASTERDATALIST%", sbList.ToString)
        clsLog.Debug("KyotenMasterBase_js %MASTERDATALIST% の置換")


        Dim dTbl As DataTable = tbl.TableValue
        Dim lstTreeDetail As New List(Of List(Of String))   '同一 sType の階層を集約するためのList
        Dim lstTreeLayer As New List(Of String)
        Dim target As String = ""

        ' Only rows whose sParentID equals the empty string are roots. In a DataTable filter, a
        ' DBNull parent does not compare equal to an empty string, so such rows are not treated as
        ' roots.
        For Each DataRow_SelectedKyoten As DataRow In dTbl.Select(KyotenMasterTable.sParentID & "= ''", KyotenMasterTable.sType)
            If target.Equals("") Then
                '初期ターゲット
                target = DataRow_SelectedKyoten(KyotenMasterTable.sType)
            Else
                If Not target.Equals(DataRow_SelectedKyoten.Item(KyotenMasterTable.sType)) Then
                    '次のターゲット
                    target = DataRow_SelectedKyoten.Item(KyotenMasterTable.sType)
                    lstTreeDetail.Add(New List(Of String)(lstTreeLayer))
                    lstTreeLayer.Clear()
                End If
            End If

            Dim rootTree As String = "[""" _
                                   & toJsString(DataRow_SelectedKyoten.Item(KyotenMasterTable.sType)) _
                                   & """," _
                                   & DataRow_SelectedKyoten.Item(KyotenMasterTable.lLevel) _
                                   & "]"
            If Not lstTreeLayer.Contains(rootTree) Then
                lstTreeLayer.Add(rootTree)
            End If

            makeTreeLayer_kyoten(DataRow_SelectedKyoten.Item(KyotenMasterTable.sID), dTbl, lstTreeLayer)
        Next
        lstTreeDetail.Add(New List(Of String)(lstTreeLayer))


        Dim sbListBase As New StringBuilder
        For Each lstStr In lstTreeDetail
            If sbListBase.Length > 0 Then
                sbListBase.Append(",")
            End If
            sbListBase.AppendLine("[")
            sbListBase.AppendLine(vbTab & String.Join("," & vbCrLf & vbTab, lstStr.ToArray))
            sbListBase.Append("]")
        Next

        sRet = sRet.Replace("%TREELAYER%", sbListBase.ToString)

        ' Each row contributes eleven entries, one per address or phone column listed below, so
        ' three rows give 33 entries in the %ADDDATA% list.
        Dim sbAddressListBase As New StringBuilder
        For Each DataRow_SelectedKyoten As DataRow In dTbl.Rows
            MakeKyotenMasterScript_Address(sbAddressListBase, DataRow_SelectedKyoten, KyotenMasterTable.sAddressNm1)
            MakeKyotenMasterScript_Address(sbAddressListBase, DataRow_SelectedKyoten, KyotenMasterTable.sYubin1)
            MakeKyotenMasterScript_Address(sbAddressListBase, DataRow_SelectedKyoten, KyotenMasterTable.sAddressA1)
            MakeKyotenMasterScript_Address(sbAddressListBase, DataRow_SelectedKyoten, KyotenMasterTable.sAddressB1)
            MakeKyotenMasterScript_Address(sbAddressListBase, DataRow_SelectedKyoten, KyotenMasterTable.sAddressC1)
            MakeKyotenMasterScript_Address(sbAddressListBase, DataRow_SelectedKyoten, KyotenMasterTable.sTelA1)
            MakeKyotenMasterScript_Address(sbAddressListBase, DataRow_SelectedKyoten, KyotenMasterTable.sTelB1)
            MakeKyotenMasterScript_Address(sbAddressListBase, DataRow_SelectedKyoten, KyotenMasterTable.sFax1)
            MakeKyotenMasterScript_Address(sbAddressListBase, DataRow_SelectedKyoten, KyotenMasterTable.sTelFaxD1)
            MakeKyotenMasterScript_Address(sbAddressListBase, DataRow_SelectedKyoten, KyotenMasterTable.sTelFaxE1)
            MakeKyotenMasterScript_Address(sbAddressListBase, DataRow_SelectedKyoten, KyotenMasterTable.sTelFaxF1)
        Next

        sRet = sRet.Replace("%ADDDATA%", sbAddressListBase.ToString)

        clsLog.Debug("KyotenMasterBase_js %MASTERDATALIST% の置換")

        Return sRet

    End Function

    ''' <summary>
    ''' Appends one entry holding the row's sID, the column name and that column's value, all
    ''' escaped and quoted. A comma and a line break go before every entry except the first; the
    ''' output is written into the caller's builder.
    ''' </summary>
    Private Shared Function MakeKyotenMasterScript_Address(ByRef sbAddData As StringBuilder, ByRef row As DataRow, ByVal sDBColumn As String) As String

        If sbAddData.Length > 0 Then
            sbAddData.AppendLine(",")
        End If
        sbAddData.Append(vbTab & "[")
        sbAddData.Append("""" & toJsString(row(KyotenMasterTable.sID)) & """" & ",")
        sbAddData.Append("""" & toJsString(sDBColumn) & """" & ",")
        sbAddData.Append("""" & toJsString(row(sDBColumn)) & """")
        sbAddData.Append("]")
    End Function

    ''' <summary>
    ''' Escapes a value for use inside a JavaScript string literal without adding the quotes;
    ''' Nothing and DBNull become an empty string. Worked: a value containing a double quote gets a
    ''' backslash before that quote.
    ''' </summary>
    Private Shared Function toJsString(ByVal value As Object) As String
        If value Is Nothing OrElse IsDBNull(value) Then Return String.Empty
        Return HttpUtility.JavaScriptStringEncode(value.ToString())
    End Function

    ''' <summary>
    ''' Copies values for every column name that exists in both rows' tables; columns present in
    ''' only one of them are ignored. A value the destination column cannot hold, or a read-only
    ''' destination column, makes the assignment throw.
    ''' </summary>
    Public Shared Sub CopyDataRow(ByRef srcRow As DataRow, ByRef dstRow As DataRow)
        For Each SRCCOLUMN As DataColumn In srcRow.Table.Columns
            If dstRow.Table.Columns.Contains(SRCCOLUMN.ColumnName) Then
                dstRow(SRCCOLUMN.ColumnName) = srcRow(SRCCOLUMN)
            End If
        Next
    End Sub

    Public Shared Function EncryptSQLValue(ByVal sValue As String, sDBColumn As String) As String

        Return sValue
    End Function


    ''' <summary>
    ''' Parses a gaiji specification into column, then position, then font code. Parts are separated
    ''' by |, and each part holds column, character position and font code separated by commas.
    ''' Parts with fewer than three fields are logged and skipped, extra fields are ignored, and the
    ''' first code for a column and position wins. A non-integer position throws into the Catch,
    ''' which logs and returns what was parsed so far. Worked:
    ''' sNameSei,2,A|sNameSei,2,B|sNameMei,1,C gives sNameSei with 2 to A and sNameMei with 1 to C.
    ''' </summary>
    Public Shared Function splitGaiji(ByVal gaiji As String) As Dictionary(Of String, Dictionary(Of Integer, String))

        clsLog.Debug("gaiji : " & gaiji)

        Dim rtnDic As New Dictionary(Of String, Dictionary(Of Integer, String))

        If gaiji.Length <= 0 Then
            Return rtnDic
        End If

        Try


            For Each strPart As String In gaiji.Split("|")
                Dim lst As New List(Of String)
                lst.AddRange(strPart.Split(","))
                If lst.Count < 3 Then
                    clsLog.Debug("外字の指定方式がフォーマットと異なっています。 : " & strPart)
                    Continue For
                End If
                Dim col = lst(0)
                Dim num = Integer.Parse(lst(1))
                Dim val = lst(2)

                If Not rtnDic.Keys.Contains(col) Then
                    rtnDic.Add(col, New Dictionary(Of Integer, String))
                End If

                If Not rtnDic(col).Keys.Contains(num) Then
                    rtnDic(col).Add(num, val)
                End If

            Next
        Catch ex As Exception
            Dim sErrTitle As String = "指定された外字項目が正しくない為、外字指定を読み込めませんでした。"
            clsLog.Err(sErrTitle, Nothing)
        End Try

        Return rtnDic
    End Function

    ''' <summary>
    ''' Removes every character of the Unicode control category, including tab, CR and LF, so
    ''' multi-line text is joined into one line.
    ''' </summary>
    Public Shared Function ASCII_Remove(value) As String
        Return Regex.Replace(value, "\p{Cc}", "")
    End Function

    ''' <summary>
    ''' Works out which approval level must approve next. The candidate approvers come from
    ''' getApplyADMListDictionary and are counted by their lApproval value. The levels above the
    ''' applicant's own, up to the organization's lMultiApprovalLvl, are tried in ascending order,
    ''' and the first one present is returned; an applicant at level 1 with a maximum of 3 tries 2,
    ''' then 3. When none is present and isOrder is False, the applicant's own level is used if
    ''' present. Otherwise the result is -1.
    ''' </summary>
    Public Shared Function getApprovalLevel(dcloginADM As Dictionary(Of String, String), dc_loginOGM As Dictionary(Of String, String), msdADM As Dictionary(Of String, String), isOrder As Boolean, ByRef DBConnection As clsDBConnection) As Integer
        Dim ret As Integer = 0

        Dim lstADMData As List(Of Dictionary(Of String, String)) = getApplyADMListDictionary(dcloginADM, dc_loginOGM, msdADM, "", "", DBConnection)

        Dim approvalGroup As New Dictionary(Of String, Integer)
        For Each msdrow As Dictionary(Of String, String) In lstADMData
            If approvalGroup.Keys.Contains(msdrow("lApproval")) Then
                approvalGroup(msdrow("lApproval")) += 1
            Else
                approvalGroup.Add(msdrow("lApproval"), 1)
            End If
        Next

        Dim targetApprovalLevel As Integer = Integer.Parse(dcloginADM("lApproval"))

        '最下位の承認段階を取得
        Dim flag As Boolean = False
        For i As Integer = targetApprovalLevel + 1 To CInt(dc_loginOGM("lMultiApprovalLvl"))
            If approvalGroup.Keys.Contains(i) Then
                flag = True
                ret = i
                clsLog.Debug("申請者より上で一番近い承認レベル：" & i.ToString)
                Exit For
            End If
        Next

        If Not isOrder Then '管理画面から発注する場合は最下位の承認段階はとらない
            If Not flag Then
                '申請者のレベルと同じ人間の認可をとる
                If approvalGroup.Keys.Contains(targetApprovalLevel) Then
                    flag = True
                    ret = targetApprovalLevel
                    clsLog.Debug("申請者と同様の承認レベル：" & targetApprovalLevel.ToString)
                End If
            End If

        End If

        If Not flag Then
            ret = -1
            clsLog.Debug("該当の社員以上の承認レベルを持つ社員データが存在しません。")
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Loads the candidate approvers for an applicant as a list of row dictionaries. The filter is
    ''' the given where text or, when that is empty, the one getApplyADMWhere builds, with approval
    ''' levels applied when the organization's lMultiApproval is not 0. Two settings can then
    ''' replace or extend the filter before ADM is queried. Note that getApplyADMWhere takes the
    ''' organization dictionary first and the login user second, the reverse of this method's order.
    ''' </summary>
    Public Shared Function getApplyADMListDictionary(dcloginADM As Dictionary(Of String, String), dc_loginOGM As Dictionary(Of String, String), msdADM As Dictionary(Of String, String), ByVal where As String, ByVal approvalLevel As String, ByRef DBConnection As clsDBConnection)

        Dim dbADM As New clsDataTable("ADM", DBConnection)
        Dim isAppLov As Boolean = False
        If Not dc_loginOGM("lMultiApproval").Equals("0") Then
            isAppLov = True
        End If
        Dim wherestr As String = ""

        If where.Equals("") Then
            wherestr = clsCommon.getApplyADMWhere(dc_loginOGM, dcloginADM, msdADM, isAppLov, approvalLevel)
        Else
            wherestr = where
        End If


        '被管理IDのKanriID検索除外
        '登録・更新
        '閲覧権限＝「部長承認＆１００人削減」で、「承認専任にする」がＯＦＦの会社の場合
        If clsSettingXML._dcXMLValue(ConfigKeys.ApprovalOnlyOwnShinsei).Equals("ON") Then
            ' With the ApprovalOnlyOwnShinsei setting ON and the organization flag at 1, general
            ' and proxy users (0, 4, 5) get every kanri user of their organization. An approver
            ' (1) gets only their own record, and other levels keep the filter built above.
            If dc_loginOGM(OGM.iApprovalOnlyOwnShinsei).Equals("1") Then
                Select Case dcloginADM(ADM.iCompetence)
                    Case "0", "4", "5" '一般(ippan)、代理者(dairi)
                        wherestr = ""
                        wherestr &= "sOrgaID = '" & sqlStrFilter(dcloginADM("sOrgaID")) & "'"
                        wherestr &= " AND "
                        wherestr &= "iCompetence = 2"
                    Case "1" '承認者(shonin)
                        wherestr = ""
                        wherestr &= "sOrgaID = '" & sqlStrFilter(dcloginADM("sOrgaID")) & "'"
                        wherestr &= " AND "
                        wherestr &= "sSyainNo = '" & sqlStrFilter(dcloginADM("sSyainNo")) & "'"
                    Case Else '管理者(kanri)、制作者(seisaku)
                        '本人分は承認処理に表示しない。
                        '本人の発注分は管理者の承認待ち一覧には表示する
                        ' 2019/12/05 若干の問題があるが、従来通り「被管理IDのKanriID検索除外」の処理が入る形で

                        Exit Select
                End Select
            End If
        End If

        '承認者指定モードの場合、外勤フラグにより抽出条件を変更する
        '＜条件＞
        'ADM.iRecvAplyMail＝1
        'and ADM.sOrgaID = ログイン者のsOrgaID
        'and ADM.sSyainNo <> ログイン者のsSyainNo（本人を除く）
        'AND (ADM.iCompetence=2 or (ADM.iCompetence=1 and ADM.sHikanriID='ログイン者のsHikanriID') )
        If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaShoninShitei).Equals("1") Then

            ' In approver-designation mode, the organization's iGaikinFlg decides the filter.
            ' Values 3 and 4 add the condition iRecvAplyMail = 1, and 1 and 2 leave the filter as
            ' it is. Any other value, including 0, replaces it with the organization's other users
            ' who are kanri users, or approvers sharing the login user's sHiKanriID.
            If dc_loginOGM(OGM.iGaikinFlg).Equals("3") Or dc_loginOGM(OGM.iGaikinFlg).Equals("4") Then

                wherestr &= " and " & ADM.iRecvAplyMail & "=1"

            ElseIf Not (dc_loginOGM(OGM.iGaikinFlg).Equals("1") Or dc_loginOGM(OGM.iGaikinFlg).Equals("2")) Then

                wherestr = "sOrgaID = '" & sqlStrFilter(dcloginADM(ADM.sOrgaID)) & "'"
                wherestr &= " and sSyainNo <> '" & sqlStrFilter(dcloginADM(ADM.sSyainNo)) & "'"
                wherestr &= " and (iCompetence=2 or (iCompetence=1 and sHikanriID='" & sqlStrFilter(dcloginADM(ADM.sHiKanriID)) & "'))"

            End If

        End If

        dbADM.DBSelect(wherestr)

        Dim lstADM As List(Of Dictionary(Of String, String)) = DataTable2listDictionary(dbADM.TableValue)

        Return lstADM

    End Function


    ''' <summary>
    ''' Builds the filter text for approvers of an application, in this order: the approval-level
    ''' clause when isApprobal is True, optional exclusions of the card owner and of the login user,
    ''' the organization, a clause chosen by the login user's competence, an optional override keyed
    ''' on iGaikinFlg, and finally the exclusion of the reference account. The competence clause
    ''' opens two parentheses, and which branches close them depends on several settings, so changes
    ''' must keep them balanced.
    ''' </summary>
    Public Shared Function getApplyADMWhere(dcloginOGM As Dictionary(Of String, String), dcloginADM As Dictionary(Of String, String), msdADM As Dictionary(Of String, String), Optional ByVal isApprobal As Boolean = False, Optional ByVal approvalLevel As String = "", Optional ByVal bApprovalOnlyOwnShinsei As Boolean = False, Optional ByVal bRequestAcceptMail As Boolean = False) As String


        Dim wherestr As String = ""
        '自分より上の承認レベル

        If isApprobal Then
            ' An empty approvalLevel means the login user's own level or above; a given one means
            ' exactly that level. Val turns non-numeric text into 0 instead of throwing.
            If approvalLevel.Equals("") Then
                wherestr &= " lApproval >= " & Val(dcloginADM("lApproval"))
            Else
                wherestr &= " lApproval = " & Val(approvalLevel)
            End If

            wherestr &= " AND "

        End If


        '独自設定の場合
        If clsSettingXML._dcXMLValue(ConfigKeys.ShoninMyMeishiData).Equals("ON") Then
            '対象に自分自身の名刺も表示する
        Else

            ' Unless ShoninMyMeishiData is ON, an organization with iSelectShonin at 1 excludes
            ' the owner of the card being applied for, whenever that owner is known.
            If dcloginOGM(OGM.iSelectShonin) = "1" Then
                If Not msdADM("sSyainNo").Equals("") Then
                    wherestr &= "sSyainNo <> '" & sqlStrFilter(msdADM("sSyainNo")) & "'"
                    wherestr &= " AND "
                End If
            End If

        End If

        wherestr &= "sOrgaID = '" & sqlStrFilter(dcloginADM("sOrgaID")) & "'"

        wherestr &= " AND "
        '独自設定の場合
        If clsSettingXML._dcXMLValue(ConfigKeys.ShoninMyShinseiData).Equals("ON") Then
            '対象に自分の申請データを含める

        Else

            ' Unless ShoninMyShinseiData is ON, the same organization flag also excludes the login
            ' user.
            If dcloginOGM(OGM.iSelectShonin) = "1" Then
                wherestr &= "sSyainNo <> '" & sqlStrFilter(dcloginADM("sSyainNo")) & "'"
                wherestr &= " AND "
            End If

        End If

        Select Case dcloginADM("iCompetence")

            ' Worked with default settings: the clause becomes (( iCompetence = 1 AND the kanri ID
            ' condition ) OR iCompetence = 2 ), so approvers sharing the applicant's kanri ID and
            ' all kanri users qualify. With SendApplyMailOnlyToApproversWithSameKanriID ON during
            ' a request mail, it becomes (( iCompetence = 1 OR iCompetence = 2 ) AND the kanri ID
            ' condition ), so kanri users are restricted too.
            Case "0", "1", "4", "5"
                '一般(ippan)、承認者(shonin)、代理申請者(dairiShinsei)、代理管理者(dairiKanri)
                '自分が承認者の時は「自分の段階」＆「自分より一つ上の段階」のレコードを表示する
                '利用者の時は「自分の段階」＆「自分より一つ上の段階」のレコードを表示する
                wherestr &= " (( "
                wherestr &= " iCompetence = 1 "
                If clsSettingXML._dcXMLValue(ConfigKeys.SendApplyMailOnlyToApproversWithSameKanriID).Equals("ON") And bRequestAcceptMail Then
                    wherestr &= " OR iCompetence = 2 ) "
                ElseIf clsSettingXML._dcXMLValue(ConfigKeys.SendApplyMailOnlyToApproversWithSameKanriIDAddSeisaku).Equals("1") And bRequestAcceptMail Then
                    wherestr &= " OR iCompetence = 2  OR iCompetence = 3 ) "
                End If

                '外勤フラグの抽出条件を追加
                Dim iGaikinFlg As Integer = -1
                Try
                    ' Val of a non-numeric flag gives 0. Only a missing key, which throws into the
                    ' empty Catch, leaves the value at -1.
                    iGaikinFlg = Val(dcloginOGM(OGM.iGaikinFlg))
                Catch ex As Exception
                End Try

                If clsSettingXML._dcXMLValue(ConfigKeys.ExclusionKanriID).Equals("ON") Then
                    'KanriIDの指定を行わない
                Else

                    ' With the search setting tested here at 1, both this AND and the kanri ID
                    ' condition below are left out for iGaikinFlg 1 to 4, and for 0 outside a
                    ' request mail. The two If chains must stay identical, or the text ends up
                    ' with a dangling or missing AND.
                    If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaSelectShohin_CheckOrSearch).Equals("1") And (iGaikinFlg = 1 Or iGaikinFlg = 2 Or iGaikinFlg = 3 Or iGaikinFlg = 4) Then
                        '外勤フラグ 1～4 の場合は条件を追加しない
                    ElseIf clsSettingXML._dcXMLValue(ConfigKeys.DratatiaSelectShohin_CheckOrSearch).Equals("1") And iGaikinFlg = 0 And bRequestAcceptMail = False Then
                        '外勤フラグ 0 で申請メール送信以外の場合は条件を追加しない
                    Else
                        wherestr &= " AND "
                    End If
                End If

                '被管理ID指定（対象のIDしか発注しないため）
                Dim strKanriID As String

                '判定ID(被管理ID)の指定方法を設定で切り替える
                If clsSettingXML._dcXMLValue(ConfigKeys.NOHIKANRIIDMODE) = "ON" Then
                    ' With NOHIKANRIIDMODE ON, the card owner's own sKanriID is matched; otherwise
                    ' their sHiKanriID is.
                    strKanriID = msdADM(ADM.sKanriID)
                Else
                    strKanriID = msdADM(ADM.sHiKanriID)

                End If

                Dim bApplyKanriID As Boolean = False

                'KanriIDの指定を行う
                If clsSettingXML._dcXMLValue(ConfigKeys.ExclusionKanriID).Equals("ON") Then
                    'KanriIDの指定を行わない
                Else
                    If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaSelectShohin_CheckOrSearch).Equals("1") And (iGaikinFlg = 1 Or iGaikinFlg = 2 Or iGaikinFlg = 3 Or iGaikinFlg = 4) Then
                    ElseIf clsSettingXML._dcXMLValue(ConfigKeys.DratatiaSelectShohin_CheckOrSearch).Equals("1") And iGaikinFlg = 0 And bRequestAcceptMail = False Then
                    Else
                        'アプリ側のフラグの設定を検索条件に含むかのチェック

                        If clsSettingXML._dcXMLValue(ConfigKeys.ApplyKanriID).Equals("ON") Then
                            If dcloginOGM(OGM.lApplyKanriID).Equals("1") Then
                                bApplyKanriID = True
                            End If
                        End If

                        ' When the ApplyKanriID setting is ON and the organization's lApplyKanriID
                        ' flag is 1, approvers are matched by the card owner's office code instead
                        ' of by kanri ID.
                        If bApplyKanriID Then
                            wherestr &= ADM.sOfficeCode & "='" & sqlStrFilter(msdADM(ADM.sOfficeCode)) & "'"
                        Else
                            wherestr &= DataCheck_base.makeMultiKanriIDWhere(ADM.sKanriID, strKanriID)
                        End If
                    End If
                End If

                '申請者の管理責任者IDを検索条件に含まないフラグがONの時にフラグの条件を指定
                If clsSettingXML._dcXMLValue(ConfigKeys.Mail_NotSendShinseiOrderMail_Comp2).Equals("1") And bApplyKanriID = False Then
                    ' With Mail_NotSendShinseiOrderMail_Comp2 at 1 and no office-code matching,
                    ' only the inner parenthesis is closed here and kanri users are not added,
                    ' which gives (( iCompetence = 1 AND the kanri ID condition )).
                    wherestr &= ")"
                Else
                    If clsSettingXML._dcXMLValue(ConfigKeys.SendApplyMailOnlyToApproversWithSameKanriID).Equals("ON") And bRequestAcceptMail Then
                    ElseIf clsSettingXML._dcXMLValue(ConfigKeys.SendApplyMailOnlyToApproversWithSameKanriIDAddSeisaku).Equals("1") And bRequestAcceptMail Then
                    Else

                        ' For iGaikinFlg 0 with the search setting at 1, kanri and seisaku users
                        ' are added inside the same parenthesis. The other two branches close it
                        ' and add kanri users with OR, producing identical text.
                        If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaSelectShohin_CheckOrSearch).Equals("1") And iGaikinFlg = 0 Then
                            wherestr &= " or iCompetence = 2 or  iCompetence = 3 )"
                        ElseIf clsSettingXML._dcXMLValue(ConfigKeys.DratatiaSelectShohin_CheckOrSearch).Equals("1") Then
                            wherestr &= ") OR "
                            wherestr &= " iCompetence = 2 "
                        Else
                            wherestr &= ") OR "
                            wherestr &= " iCompetence = 2 "
                        End If
                    End If
                End If
                wherestr &= ")"

                ' bApprovalOnlyOwnShinsei discards everything built so far for general, proxy and
                ' approver users and applies the same two replacements as
                ' getApplyADMListDictionary. The designation override and the reference exclusion
                ' below are still appended.
                If bApprovalOnlyOwnShinsei Then
                    Select Case dcloginADM("iCompetence")
                        Case "0", "4", "5"
                            wherestr = ""
                            wherestr &= "sOrgaID = '" & sqlStrFilter(dcloginADM("sOrgaID")) & "'"
                            wherestr &= " AND "
                            wherestr &= "iCompetence = 2"
                        Case "1"
                            wherestr = ""
                            wherestr &= "sOrgaID = '" & sqlStrFilter(dcloginADM("sOrgaID")) & "'"
                            wherestr &= " AND "
                            wherestr &= "sSyainNo = '" & sqlStrFilter(dcloginADM("sSyainNo")) & "'"
                    End Select
                End If

            ' Kanri and seisaku users see only users with their own competence.
            Case "2"
                '管理権限者の場合
                wherestr &= " iCompetence = 2 "

            Case "3"
                '制作権限者の場合
                wherestr &= " iCompetence = 3 "

        End Select

        '承認者指定モードの場合、外勤フラグにより抽出条件を変更する
        If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaShoninShitei).Equals("1") Then

            ' The flag is a string compared with Integer cases, so it is converted to a number
            ' first. Value 3 adds the mail-receiver condition, and 0, 1, 2 and 4 keep the filter.
            ' Any other value replaces the filter with the same fallback used in
            ' getApplyADMListDictionary.
            Select Case (dcloginOGM(OGM.iGaikinFlg))

                Case 0 'そのまま

                Case 1 'スキップ

                Case 2 'スキップ

                Case 3 '申請メール受信者に限定
                    wherestr &= " and " & ADM.iRecvAplyMail & "=1"

                Case 4 'スキップ

                Case Else 'それ以外
                    wherestr = "sOrgaID = '" & sqlStrFilter(dcloginADM(ADM.sOrgaID)) & "'"
                    wherestr &= " and sSyainNo <> '" & sqlStrFilter(dcloginADM(ADM.sSyainNo)) & "'"
                    wherestr &= " and (iCompetence=2 or (iCompetence=1 and sHikanriID='" & sqlStrFilter(dcloginADM(ADM.sHiKanriID)) & "'))"

            End Select

        End If

        ' The pattern has no wildcard, so this LIKE matches only an sSyainNo exactly equal to
        ' reference, and that account is left out of every filter built here.
        wherestr &= " AND "
        wherestr &= " sSyainNo not like 'reference'"

        Return wherestr

    End Function


    ''' <summary>
    ''' Validates a new password and returns False at the first failed check, leaving resource
    ''' placeholder text in ErrMsg. The checks run in order: privacy, then length range, then
    ''' required character classes. When the first setting tested is ON, every password is accepted
    ''' with no checks. The privacy check uses the login user's own record when bLoginADMEditMyself
    ''' is True, or ImportRow for imported users; with neither, it is skipped.
    ''' </summary>
    Public Shared Function isPasswordStrength(ByVal password As String, dc_loginOGM As Dictionary(Of String, String), dc_loginADM As Dictionary(Of String, String), Optional ByRef ErrMsg As String = "", Optional bLoginADMEditMyself As Boolean = True, Optional ImportRow As Dictionary(Of String, String) = Nothing) As Boolean

        Dim bRtn = True

        If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaAgency).Equals("ON") Then
            Return bRtn
        End If

        '個人情報を含むチェック（社員番号、メールアドレスのアカウント）
        Dim bPrivacy As Boolean = True
        Dim strAccount As String

        If bLoginADMEditMyself Then
            strAccount = dc_loginADM("sEMail")
            strAccount = strAccount.Split("@"c)(0)
            ' Comparisons ignore case by upper-casing both sides. With employee number A123, the
            ' password a123 fails, and so does a password equal to the part of the e-mail address
            ' before the @.
            If password.ToUpper.Equals(dc_loginADM("sSyainNo").ToUpper) Or password.ToUpper.Equals(strAccount.ToUpper) Then
                bPrivacy = False
            End If
        Else
            If Not ImportRow Is Nothing Then
                strAccount = ImportRow(ADM.sEMail)
                ' An empty imported address is not split and is compared as an empty string.
                If Not strAccount = "" Then
                    strAccount = strAccount.Split("@"c)(0)
                End If
                If password.ToUpper.Equals(ImportRow("sSyainNo").ToUpper) Or password.ToUpper.Equals(strAccount.ToUpper) Then
                    bPrivacy = False
                End If
            End If
        End If

        If Not bPrivacy Then
            ErrMsg = "%Password_Strength_Msg_Err001%"
            Return False
        End If

        'パスワード文字数チェック
        Dim passLengthmin As Integer = dc_loginOGM("Password_Length_min")
        ' Both limits come from the organization's settings as text and are converted to Integer
        ' implicitly, so a non-numeric value throws. The range is inclusive: with 8 and 16,
        ' passwords of 8 and 16 characters pass, while 7 or 17 fail.
        Dim passLengthmax As Integer = dc_loginOGM("Password_Length_max")
        If password.Length >= passLengthmin And password.Length <= passLengthmax Then
        Else
            ErrMsg = "%Password_Strength_Msg_Err002_0%" & passLengthmin.ToString & "%Password_Strength_Msg_Err002_1%" & passLengthmax.ToString & "%Password_Strength_Msg_Err002_2%"
            ErrMsg = ErrMsg.Replace("%passLengthmax%", passLengthmax)
            ErrMsg = ErrMsg.Replace("%passLengthmin%", passLengthmin)
            Return False
        End If

        ' checklist collects a label placeholder for every required class, whether satisfied or
        ' not, so the error lists all requirements. Worked: with letters and digits required,
        ' abcdefgh fails and the message names both classes.
        Dim checklist = ""
        Dim strCharaStatus = False 'Trueの場合は必要な文字種を含まない

        '構成チェック（数字、英字、記号の構成指定）
        If dc_loginOGM("Password_inputType_EStr").Equals("1") Then '英字チェック
            checklist = "[%Password_Strength_str_Alphabetical%]"
            '英字が含まれていない場合、エラー
            If Not isString_Alphabetical(password) Then strCharaStatus = True
        End If

        If dc_loginOGM("Password_inputType_Num").Equals("1") Then '数字チェック
            checklist &= "[%Password_Strength_str_Numeric%]"
            '数字が含まれていない場合、エラー
            If Not isString_Numeric(password) Then strCharaStatus = True
        End If

        If dc_loginOGM("Password_inputType_sym").Equals("1") Then '記号チェック
            checklist &= "[%Password_Strength_str_Symbol%]"
            '記号が含まれていない場合、エラー
            If Not isString_Symbol(password) Then strCharaStatus = True
        End If

        If strCharaStatus = True Then
            ErrMsg = "%Password_Strength_Msg_Err003_1%" & checklist & "%Password_Strength_Msg_Err003_2%"
            Return False
        End If

        Return bRtn

    End Function

    ''' <summary>
    ''' Tests whether str occurs in the part of url before the first question mark, so the query
    ''' string is ignored. Worked: str mode in page.aspx?mode=edit gives False. An empty str is
    ''' always found and gives True.
    ''' </summary>
    Public Shared Function CheckStringInUrl(url As String, str As String) As Boolean
        Dim bRtn = False
        Dim strArr() = url.Split("?")
        Dim strUrl = strArr(0)

        If Not strUrl.IndexOf(str) = -1 Then
            bRtn = True
        End If
        Return bRtn
    End Function

    ''' <summary>
    ''' Loads the input form definition for an organization, sorted by lSort, and returns one
    ''' dictionary per distinct column in first-seen order. A side or hidden value of -1 means that
    ''' filter is not applied. The pseudo-column Name expands into sNameSei and sNameMei entries,
    ''' and Rubi into sRubiSei and sRubiMei with their display size. Other rows are copied with all
    ''' their columns. lstKey records each emitted column name, so the first row for a column, the
    ''' one with the lowest lSort, wins.
    ''' </summary>
    Public Shared Function GetInputFormItems(sOrgaID As String, lPrintSide As Integer, isHidden As Integer, ByRef DBConnection As clsDBConnection) As List(Of Dictionary(Of String, String))

        Dim dbFGF As New clsDataTable("MakeInputForm", DBConnection)
        Dim dicWhere As New Dictionary(Of String, String)
        Dim lstKey As New List(Of String)

        dicWhere.Add("sOrgaID", sOrgaID)

        Dim lstRtn As New List(Of Dictionary(Of String, String))

        If Not lPrintSide = -1 Then
            dicWhere.Add("lPrintSide", lPrintSide)
        End If

        If Not isHidden = -1 Then
            dicWhere.Add("isHidden", isHidden)
        End If

        Dim sort As String = "lSort"

        dbFGF.DBSelect(dbFGF.createWhere(dicWhere), sort)

        For Each rowFGF As DataRow In dbFGF.TableValue.Rows
            ' Rows for Name and Rubi pass this check, because lstKey holds the expanded names
            ' rather than Name or Rubi; the checks inside each case keep those entries from being
            ' duplicated.
            If lstKey.Contains(rowFGF("sColumn")) Then
                Continue For
            End If
            Dim dictRow As New Dictionary(Of String, String)
            Dim bGroupName As Boolean = False

            Select Case DBNull2String(rowFGF("sColumn"))
                Case "Name"
                    If Not lstKey.Contains("sNameSei") Then
                        dictRow.Add("sColumn", "sNameSei")
                        dictRow.Add("sViewName", "氏名（姓）")
                        dictRow.Add("sGroupName", DBNull2String(rowFGF("sGroupName")))
                        lstRtn.Add(dictRow)
                        lstKey.Add("sNameSei")
                    End If
                    If Not lstKey.Contains("sNameMei") Then
                        dictRow = New Dictionary(Of String, String)
                        dictRow.Add("sColumn", "sNameMei")
                        dictRow.Add("sViewName", "氏名（名）")
                        dictRow.Add("sGroupName", DBNull2String(rowFGF("sGroupName")))
                        lstRtn.Add(dictRow)
                        lstKey.Add("sNameMei")
                    End If
                    bGroupName = True
                Case "Rubi"
                    If Not lstKey.Contains("sRubiSei") Then
                        dictRow.Add("sColumn", "sRubiSei")
                        dictRow.Add("sViewName", "ルビ（姓）")
                        dictRow.Add("sGroupName", DBNull2String(rowFGF("sGroupName")))
                        dictRow.Add("dispSize", DBNull2String(rowFGF("dispSize")))
                        lstRtn.Add(dictRow)
                        lstKey.Add("sRubiSei")
                    End If
                    If Not lstKey.Contains("sRubiMei") Then
                        dictRow = New Dictionary(Of String, String)
                        dictRow.Add("sColumn", "sRubiMei")
                        dictRow.Add("sViewName", "ルビ（名）")
                        dictRow.Add("sGroupName", DBNull2String(rowFGF("sGroupName")))
                        dictRow.Add("dispSize", DBNull2String(rowFGF("dispSize")))
                        lstRtn.Add(dictRow)
                        lstKey.Add("sRubiMei")
                    End If
                    bGroupName = True
            End Select

            If bGroupName = False Then
                If Not lstKey.Contains(DBNull2String(rowFGF("sColumn"))) Then
                    dictRow = ConvInpurFormRowToDictionary(rowFGF)
                    lstRtn.Add(dictRow)
                    lstKey.Add(DBNull2String(rowFGF("sColumn")))
                End If
            End If
        Next

        Return lstRtn
    End Function

    ''' <summary>
    ''' Copies every column of the row into a dictionary keyed by the column's string form, which
    ''' for an ordinary column is its name; DBNull becomes an empty string.
    ''' </summary>
    Private Shared Function ConvInpurFormRowToDictionary(ByRef rowFGF As DataRow) As Dictionary(Of String, String)
        Dim dict As New Dictionary(Of String, String)
        For Each column As Object In rowFGF.Table.Columns
            dict.Add(column.ToString, DBNull2String(rowFGF(column)))
        Next
        Return dict
    End Function

    ''' <summary>
    ''' Escapes percent signs first and commas second, so the result holds no commas and decodes
    ''' back exactly: a%c,b becomes a%pc%cb. decodeEscapeComma must undo the two steps in reverse
    ''' order.
    ''' </summary>
    Public Shared Function encodeEscapeComma(str As String) As String
        Dim ret As String = String.Empty
        Dim tmpStr = str.Replace("%", "%p")
        tmpStr = tmpStr.Replace(",", "%c")
        ret = tmpStr
        Return ret
    End Function

    ''' <summary>
    ''' Reverse order of encodeEscapeComma: %c is restored before %p, so a%pc%cb returns to a%c,b.
    ''' Decoding %p first would turn the escaped %pc into a comma.
    ''' </summary>
    Public Shared Function decodeEscapeComma(str As String) As String
        Dim ret As String = String.Empty
        Dim tmpStr = str.Replace("%c", ",")
        tmpStr = tmpStr.Replace("%p", "%")
        ret = tmpStr
        Return ret
    End Function

    ''' <summary>
    ''' Only the exact upper-case and lower-case tokens are replaced with a line break tag; mixed
    ''' case such as %Br% stays as it is.
    ''' </summary>
    Public Shared Function replaceEscapeBR(str As String) As String
        Dim convStr As String = str
        Dim tmpStr = str.Replace("%BR%", "<BR>")
        tmpStr = tmpStr.Replace("%br%", "<BR>")
        convStr = tmpStr
        Return convStr
    End Function


    ''' <summary>
    ''' Renders an HTML block for each gaiji entry. The block holds the column's display label from
    ''' the input form definition, the HTML-encoded character position, and the font code's image
    ''' from clsWebCommon.getGaijiImagePath. Entries with fewer than three fields are skipped, so an
    ''' empty input gives an empty string. A column name absent from the form definition throws
    ''' KeyNotFoundException.
    ''' </summary>
    Public Shared Function set_Gaiji(sGaiji As String, sOrgaID As String, lPrintSide As Integer, sGaijiFontType As String, ByRef DBConnection As clsDBConnection) As String
        Dim srcGaijiData As String() = sGaiji.Split("|")
        Dim sb As New StringBuilder
        Dim lstGaiji = GetInputFormItems(sOrgaID, lPrintSide, -1, DBConnection)
        Dim dictColName As New Dictionary(Of String, String)
        ' GetInputFormItems returns each column only once, so this Add never meets a duplicate
        ' key.
        For Each dic As Dictionary(Of String, String) In lstGaiji
            dictColName.Add(dic("sColumn"), dic("sViewName"))
        Next
        For Each gaijiCnt As String In srcGaijiData


            Dim wk As String() = gaijiCnt.Split(",")

            If wk.Length < 3 Then
                Continue For
            End If

            Dim sColumnName As String = wk(0)

            Dim sCount As String = HttpUtility.HtmlEncode(wk(1))

            Dim fontCd As String = wk(2)

            Dim sGaijiImgPath As String = clsWebCommon.getGaijiImagePath(sGaijiFontType, fontCd)

            sb.Append("<div style=""display: table;""><span style=""display: table-cell;vertical-align: middle;"">" & dictColName(sColumnName) & " " & sCount & "文字目</span><img style=""height:28px;"" src=""" & sGaijiImgPath & """ /></div>")

        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Looks up a column's label for a printing side among the input form rows already loaded in
    ''' dbMakeInputForm, filtering in memory with no new query. When nothing is found or the lookup
    ''' fails, the MSD label table is used instead, which can itself give an empty string.
    ''' </summary>
    Public Shared Function getLogicalNameMSD(columName As String, lPrintSide As String, ByRef dbMakeInputForm As clsDataTable) As String

        Dim ret = ""
        Try
            Dim dicTarget As New Dictionary(Of String, String)
            dicTarget.Add("lPrintSide", lPrintSide)
            dicTarget.Add("sColumn", columName)
            Dim wherestr As String = dbMakeInputForm.createWhere(dicTarget, False, True, False, False)
            Dim rows = dbMakeInputForm.TableValue.Select(wherestr)
            If rows.Length > 0 Then ret = rows(0)("sViewName")
        Catch ex As Exception
            ret = ""
        End Try
        If ret.Equals("") Then ret = getLogicalName("MSD", columName)
        Return ret
    End Function

    ''' <summary>
    ''' Two-level lookup by table, then column; an unknown table or column is caught and returns an
    ''' empty string.
    ''' </summary>
    Public Shared Function getLogicalName(tableName As String, columName As String) As String
        Dim sRtn As String
        Try
            sRtn = tblLogicalName(tableName).Item(columName)
        Catch ex As Exception
            sRtn = ""
        End Try
        Return sRtn
    End Function

    ''' <summary>
    ''' Replaces commas with the HTML numeric character reference for a comma, so the value no
    ''' longer splits comma-separated output but still shows a comma when rendered as HTML.
    ''' </summary>
    Public Shared Function convertCommaToHtmlString(val As String) As String
        Return val.Replace(",", "&#44;")
    End Function

    ''' <summary>
    ''' Replaces each %key% token in the text with the resource value of that key, working through
    ''' the resource entries one at a time; tokens without a resource stay as they are. An empty
    ''' text or a Nothing resource set is logged and gives an empty string. This is where the %...%
    ''' placeholders built elsewhere in this class become text.
    ''' </summary>
    Public Shared Function convertStringToResources(ByVal sTrgStr As String, ByVal stringResources As Resources.ResXResourceSet) As String

        convertStringToResources = ""
        If sTrgStr.Length = 0 Then
            clsLog.Debug("変換対象文字列が未指定")
        ElseIf IsNothing(stringResources) Then
            clsLog.Debug("リソースデータが未指定")
        Else

            Dim retStr As String = sTrgStr

            For Each de As DictionaryEntry In stringResources
                If retStr.Contains("%" & de.Key & "%") Then
                    retStr = retStr.Replace("%" & de.Key & "%", de.Value)
                End If
            Next

            convertStringToResources = retStr

        End If

    End Function

    ''' <summary>
    ''' Resolves the LOF layout file name for a card by finding the PTM row for the card's
    ''' organization, side and pattern ID; no row gives an empty string. For lPatternType 2, the JTF
    ''' file is opened through clsAutoPS, whose GetPatternFromJTF chooses the name from the card
    ''' data; otherwise column F is used. The name is returned when PTMFilePath plus name plus .lof
    ''' exists, or when MakeInputForm_checkCode is 1 even if it does not. PTMFilePath is
    ''' concatenated directly, so it must end with a separator.
    ''' </summary>
    Public Shared Function getLOF(PTMFilePath As String, ByRef rowMSD As Dictionary(Of String, String)) As String
        Dim dbPTM As New clsDataTable(tableNameList.PTM)
        Dim dicPTM As New Dictionary(Of String, String)

        dicPTM.Add(PTM.sOrgaID, rowMSD(MSD.sOrgaID))
        dicPTM.Add(PTM.iSide, rowMSD(MSD.lPrintSide))
        dicPTM.Add(PTM.lID, rowMSD(MSD.lPatternID))

        dbPTM.DBSelect(dbPTM.createWhere(dicPTM), "", "", Nothing, 0, False)

        If dbPTM.TableValue.Rows.Count = 0 Then
            Return ""
        End If

        Dim dcPTMrow As Dictionary(Of String, String) = dbPTM.getRow2dc(Nothing)

        Dim lofFileName As String = ""
        If dcPTMrow(PTM.lPatternType).Equals("2") Then
            Dim autoPS As New clsAutoPS(PTMFilePath & dcPTMrow(PTM.F) & JTF)
            lofFileName = autoPS.GetPatternFromJTF(rowMSD, rowMSD(MSD.lPrintSide), False)
        Else
            lofFileName = dcPTMrow("F")
        End If

        If Not System.IO.File.Exists(PTMFilePath & lofFileName & LOF) Then
            If clsSettingXML._dcXMLValue(ConfigKeys.MakeInputForm_checkCode).Equals("1") Then
                Return lofFileName
            End If
        Else
            Return lofFileName
        End If

        Return ""
    End Function


    ''' <summary>
    ''' Checks the counts before a bulk delete, returning False at the first rule broken. iWhereCnt
    ''' and iSelectCnt must each be no more than iPageMax, and iWhereCnt must be no more than
    ''' iSelectCnt. Worked: a page maximum of 50 with 10 selected and 12 matched breaks the third
    ''' rule. bLog only silences the failure messages; the start and parameter lines are always
    ''' logged.
    ''' </summary>
    Public Shared Function Delete_NumCheck(iPageMax As Integer, iSelectCnt As Integer, iWhereCnt As Integer, Optional bLog As Boolean = True) As Boolean

        Delete_NumCheck = False

        clsLog.Debug("delete count check Start")
        clsLog.Debug("iPageMax  =" & iPageMax)
        clsLog.Debug("iSelectCnt=" & iSelectCnt)
        clsLog.Debug("iWhereCnt =" & iWhereCnt)

        If iWhereCnt > iPageMax Then
            If bLog Then clsLog.Debug("count error[iWhereCnt=" & iWhereCnt & "][iPageMax=" & iPageMax & "]")
            Exit Function
        End If

        If iSelectCnt > iPageMax Then
            If bLog Then clsLog.Debug("count error[iSelectCnt=" & iSelectCnt & "][iPageMax=" & iPageMax & "]")
            Exit Function
        End If

        If iWhereCnt > iSelectCnt Then
            If bLog Then clsLog.Debug("count error[iWhereCnt=" & iWhereCnt & "][iSelectCnt=" & iSelectCnt & "]")
            Exit Function
        End If

        clsLog.Debug("delete count check E n d")

        clsLog.Debug("delete count check No problem")

        Return True

    End Function

    'sTableName、sColumnName情報からデータベースから取得した値が復号化するか、復号化しないかをチェック
    'TBLの設定ファイルのDB構成で暗号化が入っているかを確認
    Public Shared Function CheckEncryptDecrypt(ByVal sTableName As String, sColumnName As String) As String
        CheckEncryptDecrypt = False

        '対象テーブル
        Dim bTargetTable As Boolean = False
        ' Only the ADM, MSK, RRK_EX and GNK tables can hold encrypted columns; for any other table
        ' the answer is False without the setting being read.
        Select Case sTableName
            Case ADM.tableName, MSK.tableName, RRK_EX.tableName
                bTargetTable = True
            Case tableNameList.GNK
                bTargetTable = True
            Case Else
                bTargetTable = False
        End Select

        'ターゲットのテーブルであれば暗号化／復号を行う
        If bTargetTable Then
            'ターゲットのテーブル＆カラムを確認
            Dim strUseEncryptDBItems As String = clsSettingXML._dcXMLValue(ConfigKeys.EncryptDBColumn)
            ' The EncryptDBColumn setting is a comma-separated list compared without regard to
            ' case, but also without trimming. With sEMail,sNameSei, the column snamesei yields
            ' True, while a list written with a space after the comma would not match its second
            ' name.
            For Each val As String In strUseEncryptDBItems.Split(",")
                If val.ToLower = sColumnName.ToLower Then
                    Return True
                End If
            Next
        End If

        Return False
    End Function

    ''' <summary>
    ''' Returns an error message when the input contains a character from the forbidden set chosen
    ''' by sMode. It returns an empty string when no such character is found, when the input is
    ''' empty, or when sMode matches no enInputCheckMode value. sMode is numeric text, so 0 selects
    ''' full-width digits and 3 half-width katakana. Only the first offending character matters. The
    ''' message is the field's group and view names followed by the mode's resource placeholder.
    ''' </summary>
    Public Shared Function InputCheckInstr(ByVal sMode As String, ByVal sTrgStr As String, dcMakeInputColumnRow As Dictionary(Of String, String)) As String

        Dim sRtnStr As String = ""
        Dim sChkStr As String = ""
        Dim sErrTitle As String = ""

        Select Case sMode
            Case enInputCheckMode.mode_ZenNum
                sChkStr = "０１２３４５６７８９"
                sErrTitle = "%DataCheck_Msg_Err138%"
            Case enInputCheckMode.mode_ZenAlp
                sChkStr = "ＡＢＣＤＥＦＧＨＩＪＫＬＭＮＯＰＱＲＳＴＵＶＷＸＹＺａｂｃｄｅｆｇｈｉｊｋｌｍｎｏｐｑｒｓｔｕｖｗｘｙｚ"
                sErrTitle = "%DataCheck_Msg_Err139%"
            Case enInputCheckMode.mode_ZenMark
                sChkStr = "、。，．・：；？！"" '゜´｀￥＾～｜＝（）／＃＄％＆＠「」＋＊－｛｝＜＞＿"
                sErrTitle = "%DataCheck_Msg_Err140%"
            Case enInputCheckMode.mode_HanKana
                sChkStr = "ｱｲｳｴｵｶｷｸｹｺｻｼｽｾｿﾀﾁﾂﾃﾄﾅﾆﾇﾈﾉﾊﾋﾌﾍﾎﾏﾐﾑﾒﾓﾔﾕﾖﾗﾘﾙﾚﾛﾜｦﾝ"
                sErrTitle = "%DataCheck_Msg_Err141%"
            Case Else
                Return sRtnStr
        End Select

        Dim lngDataPosition As Long = 0

        For lngDataPosition = 1 To sTrgStr.Length

            Dim sChar As String = Mid$(sTrgStr, lngDataPosition, 1)

            If InStr(sChkStr, sChar) <> 0 Then
                Dim sgToukouErrMsg = ""
                ' With the setting tested here at 1, the separator between group and view name is
                ' written only when both are non-empty. Otherwise it is always written, so an
                ' empty group name leaves a leading separator.
                If clsSettingXML._dcXMLValue(ConfigKeys.Welbetor_SelectShonin).Equals("1") Then
                    Dim tmpTitle As String = ""
                    tmpTitle = dcMakeInputColumnRow(MakeInputForm.sGroupName)
                    If dcMakeInputColumnRow(MakeInputForm.sGroupName).ToString.Length > 0 And dcMakeInputColumnRow(MakeInputForm.sViewName).ToString.Length > 0 Then
                        tmpTitle &= "："
                    End If
                    tmpTitle &= dcMakeInputColumnRow(MakeInputForm.sViewName)
                    sgToukouErrMsg = tmpTitle
                Else
                    sgToukouErrMsg = dcMakeInputColumnRow(MakeInputForm.sGroupName) & "：" & dcMakeInputColumnRow(MakeInputForm.sViewName)
                End If
                sRtnStr = sgToukouErrMsg & "：" & sErrTitle
                Exit For
            End If

        Next

        Return sRtnStr
    End Function

    ''' <summary>
    ''' Removes the zero-width space and the left-to-right embedding character, which Char.IsControl
    ''' does not cover, then every control character, including tab and line breaks. If anything
    ''' throws, the error is logged and the original value is returned.
    ''' </summary>
    Public Shared Function RemoveCharControl(sValue As String) As String
        Dim retStr As String = sValue
        Try
            sValue = Regex.Replace(sValue, "\u200B", "")
            sValue = Regex.Replace(sValue, "\u202A", "")
            Dim sb As StringBuilder = New StringBuilder(sValue.Length)
            For Each c As Char In sValue

                Select Case c
                    Case Else
                        If Not Char.IsControl(c) Then sb.Append(c)
                End Select

            Next
            retStr = sb.ToString
        Catch ex As Exception
            clsLog.Err(ex.Message)
        End Try
        Return retStr
    End Function

    ''' <summary>
    ''' True only when IppanSyainSelectApplyFlow is ON, DirectOrder is 2 and MultiApproval is 1, all
    ''' compared as text.
    ''' </summary>
    Public Shared Function EnableApplyFlow(ByVal DirectOrder As String, ByVal MultiApproval As String) As Boolean

        Dim bEnable As Boolean = False

        If clsSettingXML._dcXMLValue(ConfigKeys.IppanSyainSelectApplyFlow).Equals("ON") Then
            If DirectOrder = "2" And MultiApproval = "1" Then
                bEnable = True
            End If
        End If

        Return bEnable
    End Function

    ''' <summary>
    ''' Appends to lstProduct the products an organization offers for a printing side that fit the
    ''' card's pattern, and returns the list's count. When lHaisoType is not -1, the products must
    ''' also match that delivery type. The list is not cleared, so any items it already held are
    ''' counted too. With no products at all, it returns 0 at once. When lMoskmNum is given and a
    ''' product was found, lKingaku receives the first listed product's price for that quantity, or
    ''' keeps its value if no price row exists.
    ''' </summary>
    Public Shared Function GetProductList(ByRef dcMSD As Dictionary(Of String, String), ByRef dcMSDUra As Dictionary(Of String, String), lPrintSide As Long, _
                                          ByRef lstProduct As List(Of Dictionary(Of String, String)), _
                                            Optional ByVal lHaisoType As Long = -1, _
                                            Optional ByVal lMoskmNum As Long = -1, _
                                            Optional ByRef lKingaku As Long = 0) As Long

        ' This Try covers only the logging, so an error while writing these values, such as a
        ' Nothing dictionary, is ignored here.
        Try
            clsLog.Debug("dcMSD.Count=" & dcMSD.Count)
            clsLog.Debug("dcMSDUra.Count=" & dcMSDUra.Count)
            clsLog.Debug("lPrintSide=" & lPrintSide)
            clsLog.Debug("lHaisoType=" & lHaisoType)
            clsLog.Debug("lMoskmNum=" & lMoskmNum)
            clsLog.Debug("lKingaku=" & lKingaku)
        Catch ex As Exception

        End Try

        Dim dbProduct As New clsDataTable(tblProduct.tableName)
        Dim dc As New Dictionary(Of String, String)

        dc.Add(tblProduct.sOrgaID, dcMSD(MSD.sOrgaID))
        dc.Add(tblProduct.lPrintSide, lPrintSide)
        If Not lHaisoType = -1 Then dc.Add(tblProduct.lHaisoType, lHaisoType)

        Dim iProductCnt = -1
        iProductCnt = dbProduct.DBSelectCount(dbProduct.createWhere(dc))
        clsLog.Debug("iProductCnt=" & iProductCnt)

        If iProductCnt = 0 Then
            Return 0
        End If

        Dim bOKPTM_OMT As Boolean = False
        Dim bOKPTM_OMT_SET As Boolean = False
        Dim bOKPTM_URA As Boolean = False
        Dim bOKPTM_URA_SET As Boolean = False
        Dim bOK As Boolean = False
        Dim strOKPtnID As String = ""

        dbProduct.DBSelect(dbProduct.createWhere(dc))

        Dim iPc As Integer = -1

        For iPc = 0 To iProductCnt - 1  '対象の商品を抽出

            Dim dbProductPTM As New clsDataTable(tblProductPTM.tableName)
            Dim dcPTM As New Dictionary(Of String, String)

            dcPTM.Add(tblProductPTM.sOrgaID, dcMSD(MSD.sOrgaID))
            dcPTM.Add(tblProductPTM.sProductCode, dbProduct.TableValue.Rows(iPc)(tblProduct.sProductCode))

            Dim iPtmCnt As Integer = -1
            bOKPTM_OMT = False
            bOKPTM_OMT_SET = False
            bOKPTM_URA = False
            bOKPTM_URA_SET = False
            bOK = False
            strOKPtnID = ""

            dbProductPTM.DBSelect(dbProductPTM.createWhere(dcPTM))
            iPtmCnt = dbProductPTM.TableValue.Rows.Count

            Dim iP As Integer = -1

            For iP = 0 To iPtmCnt - 1

                Dim wkPtnID As String = dbProductPTM.TableValue.Rows(iP)(tblProductPTM.lID)
                Dim wklPrintSide As Long = dbProductPTM.TableValue.Rows(iP)(tblProductPTM.lPrintSide)

                ' A product linked to any front pattern is restricted: it is kept only if one of
                ' those links is the card's pattern. A product with no front links has no
                ' restriction. Back-side flags are gathered only when lPrintSide is 1.
                If wklPrintSide = 0 Then
                    bOKPTM_OMT = True
                End If

                If wkPtnID = dcMSD(MSD.lPatternID) And wklPrintSide = 0 Then
                    '表面
                    bOKPTM_OMT_SET = True
                End If

                If lPrintSide = 1 Then
                    '裏面
                    If wklPrintSide = 1 Then
                        bOKPTM_URA = True
                    End If

                    If wkPtnID = dcMSD(MSD.lPatternID) And wklPrintSide = 1 Then
                        bOKPTM_URA_SET = True
                    End If

                End If

            Next

            ' Worked: a product linked to front patterns 10 and 11 is skipped for a card with
            ' pattern 12 and kept for pattern 11. For the back side the same front rule applies
            ' first, and then the back links are checked against the card's pattern in the same
            ' way.
            If lPrintSide = 0 Then  '表面

                If bOKPTM_OMT = True And bOKPTM_OMT_SET = False Then
                    Continue For
                End If

                Dim dcProduct As New Dictionary(Of String, String)
                Dim rowProduct As DataRow = dbProduct.TableValue.Rows(iPc)
                dcProduct = dbProduct.getRow2dc(rowProduct)

                lstProduct.Add(New Dictionary(Of String, String)(dcProduct))

            Else

                bOK = False

                If bOKPTM_OMT = True And bOKPTM_OMT_SET = False Then
                Else
                    bOK = True
                End If

                If bOK = True Then

                    If bOKPTM_URA = True And bOKPTM_URA_SET = False Then
                        Continue For
                    End If

                    Dim dcProduct As New Dictionary(Of String, String)
                    Dim rowProduct As DataRow = dbProduct.TableValue.Rows(iPc)
                    dcProduct = dbProduct.getRow2dc(rowProduct)

                    lstProduct.Add(New Dictionary(Of String, String)(dcProduct))

                End If

            End If

        Next

        If Not lMoskmNum = -1 And lstProduct.Count > 0 Then
            Dim dbPriceTable As New clsDataTable(tblPriceTable.tableName)
            Dim dcPrice As New Dictionary(Of String, String)

            dcPrice.Add(tblPriceTable.sOrgaID, dcMSD(MSD.sOrgaID))
            dcPrice.Add(tblPriceTable.sProductCode, lstProduct(0)(tblProduct.sProductCode))
            dcPrice.Add(tblPriceTable.lHakoNum, lMoskmNum)

            If dbPriceTable.DBSelectCount(dbPriceTable.createWhere(dcPrice)) = 0 Then

            Else
                dbPriceTable.DBSelect(dbPriceTable.createWhere(dcPrice))
                lKingaku = dbPriceTable.TableValue.Rows(0)(tblPriceTable.lPrice)
            End If
        End If

        Return lstProduct.Count

    End Function

    ''' <summary>
    ''' Computes the scheduled shipping date for an order, adding the number of working days in
    ''' sEigyoDate. An order placed after the cutoff time waits one extra working day. With the
    ''' Holiday setting ON, only dates listed in tblHoliday are skipped, so weekends count as
    ''' working days unless listed, and the result is at midnight. Otherwise Saturdays and Sundays
    ''' are skipped and the result keeps the order's time of day.
    ''' </summary>
    Public Shared Function lf_MakeScheduleHasoDate(ByRef dcOGM As Dictionary(Of String, String), ByVal dOrderDate As Date, Optional lHaisoType As Long = 0) As Date

        Dim iHoliDayCnt As Integer = -1

        Dim dHoliDay As Date
        Dim sDOrderDate As String 'Date
        Dim lHolidayCnt As Long
        Dim dWkHasoDate As Date
        Dim dShimeDate As Date
        Dim dCompareDate As Date
        Dim oneDaySpan As New TimeSpan(1, 0, 0, 0) '1日宣言
        Dim oneDaySpan2 As New TimeSpan(2, 0, 0, 0) '2日宣言
        Dim flgholidayOnlyDay = Val(dcOGM(OGM.sEigyoDate)) '0:通算 saturday 1:weekDay

        If clsSettingXML._dcXMLValue(ConfigKeys.Haiso_LimitDateEachRegist).Equals("ON") Then

            If lHaisoType = 0 Then
                ' With Haiso_LimitDateEachRegist ON, delivery type 0 uses the normal cutoff, and
                ' types 1 and 2 use their own cutoff times when the express setting is ON. Each
                ' cutoff combines the order's date with the configured hour and minute.
                dShimeDate = CDate(Format(dOrderDate, "yyyy/MM/dd") & " " & dcOGM(OGM.sShimeHour) & ":" & dcOGM(OGM.sShimeMinute) & ":00")
            ElseIf lHaisoType = 1 And clsSettingXML._dcXMLValue(ConfigKeys.Haiso_HaisoTypeExpAndExtraExp).Equals("ON") Then
                dShimeDate = CDate(Format(dOrderDate, "yyyy/MM/dd") & " " & dcOGM(OGM.sShimeHourExp) & ":" & dcOGM(OGM.sShimeMinuteExp) & ":00") '速
            ElseIf lHaisoType = 2 And clsSettingXML._dcXMLValue(ConfigKeys.Haiso_HaisoTypeExpAndExtraExp).Equals("ON") Then
                dShimeDate = CDate(Format(dOrderDate, "yyyy/MM/dd") & " " & dcOGM(OGM.sShimeHourExtraExp) & ":" & dcOGM(OGM.sShimeMinuteExtraExp) & ":00") '速
            End If

        Else
            dShimeDate = CDate(Format(dOrderDate, "yyyy/MM/dd") & " " & dcOGM(OGM.sShimeHour) & ":" & dcOGM(OGM.sShimeMinute) & ":00")
        End If

        ' The order date and time are re-parsed from text, which drops fractions of a second
        ' before the comparison with the cutoff.
        dCompareDate = CDate(Format(dOrderDate, "yyyy/MM/dd HH:mm:ss"))

        If clsSettingXML._dcXMLValue(ConfigKeys.Holiday).Equals("ON") Then
            Dim dbHoliday As New clsDataTable(tblHoliday.tableName)

            iHoliDayCnt = dbHoliday.DBSelectCount("")

            dbHoliday.DBSelect("")

            sDOrderDate = Format(dOrderDate, "yyyy/MM/dd")
            ' The working date starts at midnight of the order day, because only the date part is
            ' formatted.
            dWkHasoDate = Format(dOrderDate, "yyyy/MM/dd")

            Dim bHoliday As Boolean = False
            lHolidayCnt = 0
            ' Each match moves the date one day on and restarts the scan from the first holiday
            ' row, so runs of consecutive holidays are skipped whatever their order in the table.
            Do While lHolidayCnt <= iHoliDayCnt - 1
                If sDOrderDate = Format(dbHoliday.TableValue.Rows(lHolidayCnt).Item(tblHoliday.dDayOff), "yyyy/MM/dd") Then
                    bHoliday = True
                    dWkHasoDate = dWkHasoDate + oneDaySpan
                    sDOrderDate = Format(dWkHasoDate, "yyyy/MM/dd")
                    lHolidayCnt = 0
                Else
                    lHolidayCnt += 1
                End If
            Loop

            ' An order day that was a holiday, or an order placed before the cutoff, takes one day
            ' off the count. After the increment, the loop below adds sEigyoDate days in those
            ' cases and one more day otherwise.
            If bHoliday Then
                flgholidayOnlyDay -= 1
            Else
                If dCompareDate < dShimeDate Then flgholidayOnlyDay -= 1
            End If
            flgholidayOnlyDay += 1

            ' With a count of 0 and an early order, this loop adds nothing and the order day
            ' itself is returned.
            While Not flgholidayOnlyDay <= 0
                '休日を除いた日数を加算する
                dWkHasoDate = dWkHasoDate + oneDaySpan
                sDOrderDate = Format(dWkHasoDate, "yyyy/MM/dd")

                lHolidayCnt = 0
                Do While lHolidayCnt <= iHoliDayCnt - 1
                    If sDOrderDate = Format(dbHoliday.TableValue.Rows(lHolidayCnt).Item(tblHoliday.dDayOff), "yyyy/MM/dd") Then
                        dWkHasoDate = dWkHasoDate + oneDaySpan
                        sDOrderDate = Format(dWkHasoDate, "yyyy/MM/dd")
                        lHolidayCnt = 0
                    Else
                        lHolidayCnt += 1
                    End If
                Loop

                flgholidayOnlyDay = flgholidayOnlyDay - 1

            End While

            lf_MakeScheduleHasoDate = dWkHasoDate
        Else
            ' Weekend orders are first moved to Monday and then treated like orders placed before
            ' the cutoff.
            dWkHasoDate = dCompareDate
            Select Case dCompareDate.DayOfWeek
                Case DayOfWeek.Saturday
                    dWkHasoDate = dWkHasoDate + oneDaySpan2
                    flgholidayOnlyDay = flgholidayOnlyDay - 1
                Case DayOfWeek.Sunday
                    dWkHasoDate = dWkHasoDate + oneDaySpan
                    flgholidayOnlyDay = flgholidayOnlyDay - 1
                Case Else
                    dWkHasoDate = dCompareDate
                    If dCompareDate < dShimeDate Then
                        flgholidayOnlyDay = flgholidayOnlyDay - 1
                    End If
            End Select
            flgholidayOnlyDay = flgholidayOnlyDay + 1
            ' Worked with sEigyoDate 2: an order on Wednesday before the cutoff gives Friday.
            ' After the cutoff, the third added day lands on Saturday and is pushed to Monday. The
            ' Do loop runs at least once, so this branch always adds at least one day, even for a
            ' count of 0.
            Do
                dWkHasoDate = dWkHasoDate + oneDaySpan

                Select Case dWkHasoDate.DayOfWeek
                    Case DayOfWeek.Saturday
                        dWkHasoDate = dWkHasoDate + oneDaySpan2
                    Case DayOfWeek.Sunday
                        dWkHasoDate = dWkHasoDate + oneDaySpan
                    Case Else

                End Select

                flgholidayOnlyDay = flgholidayOnlyDay - 1

            Loop Until flgholidayOnlyDay <= 0

            lf_MakeScheduleHasoDate = dWkHasoDate
        End If


    End Function

    ''' <summary>
    ''' Builds a keyword warning for the card edit screen from the EditFormKeywordCheck setting.
    ''' Entries are separated by |, and each holds tab-separated organization, side, item column,
    ''' label, keyword and extra text. For every entry of the login organization, the output is
    ''' rebuilt from scratch, so only the last matching entry counts. Without bListMode, the result
    ''' is JavaScript that ends in an alert and a return, so it must sit inside a JavaScript
    ''' function. With bListMode, it is a plain message or an empty string.
    ''' </summary>
    Public Shared Function set_KeywordCheck(dbMSD As clsMSDTable, rowMSD As DataRow, ByRef dcLoginOGM As Dictionary(Of String, String), Optional ByRef bListMode As Boolean = False)
        Dim sKeyworCheckDisp As String = ""
        clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.EditFormKeywordCheck)=" & clsSettingXML._dcXMLValue(ConfigKeys.EditFormKeywordCheck))
        If clsSettingXML._dcXMLValue(ConfigKeys.EditFormKeywordCheck).Length = 0 Then
            Return sKeyworCheckDisp
        End If
        Dim accountKeywords() As String = Split(clsSettingXML._dcXMLValue(ConfigKeys.EditFormKeywordCheck), "|")

        Dim i As Integer = -1
        For i = 0 To accountKeywords.Count - 1
            Dim strOrgaCheckItems As String() = Split(accountKeywords(i), vbTab)
            Dim sOrgaID As String = ""
            Dim sLayerCod As String = "" '1:印字面
            Dim sCheckItemKey As String = ""
            Dim sKeyword_word As String = ""
            Dim sKeyword_Payment As String = ""
            Dim sUnused As String = ""
            ' An entry with fewer than six fields leaves the remaining variables empty, because
            ' the index error is swallowed here.
            Try
                sOrgaID = strOrgaCheckItems(0)
                sLayerCod = strOrgaCheckItems(1)
                sCheckItemKey = strOrgaCheckItems(2)
                sKeyword_Payment = strOrgaCheckItems(3)
                sKeyword_word = strOrgaCheckItems(4)
                sUnused = strOrgaCheckItems(5)
            Catch ex As Exception

            End Try

            If dcLoginOGM(OGM.sOrgaID) = sOrgaID Then

                sKeyworCheckDisp = ""
                sKeyworCheckDisp &= gTab(3) & "var sKeywordMsg=""""" & ";" & vbCrLf

                Dim dbMSDX As clsDataTable
                Dim dc As Dictionary(Of String, String)
                Dim iCnt As Integer

                ' On the card's own side, the keyword is tested in the browser against the current
                ' form value. In list mode that script is dropped, and the stored current-term row
                ' (lKigawari 0) for the same side is read instead; a hit returns the label and the
                ' extra text.
                If rowMSD(MSD.lPrintSide) = sLayerCod Then


                    sKeyworCheckDisp &= gTab(3) & "if (document.frm.sYakuNm1.value !=""""){" & vbCrLf       '空白
                    sKeyworCheckDisp &= gTab(3) & vbTab & "var sTarget;" & vbCrLf
                    sKeyworCheckDisp &= gTab(3) & "   sTarget=document.frm." & sCheckItemKey & ".value;" & vbCrLf
                    sKeyworCheckDisp &= gTab(3) & vbTab & "sPattern=""" & sKeyword_word & """;" & vbCrLf
                    sKeyworCheckDisp &= gTab(3) & "   if(sTarget.indexOf(sPattern) > -1){" & vbCrLf
                    sKeyworCheckDisp &= gTab(3) & "       sKeywordMsg+=""[" & sKeyword_Payment & "]" & sUnused & """" & ";" & vbCrLf
                    sKeyworCheckDisp &= gTab(3) & "   }" & vbCrLf
                    sKeyworCheckDisp &= gTab(3) & "}" & vbCrLf

                    If bListMode Then
                        sKeyworCheckDisp = ""
                        dbMSDX = New clsDataTable(MSD.tableName, dbMSD.dbconnect)
                        dc = New Dictionary(Of String, String)

                        dc.Add(MSD.sOrgaID, rowMSD(MSD.sOrgaID))
                        dc.Add(MSD.sSyainNo, rowMSD(MSD.sSyainNo))
                        dc.Add(MSD.sMeishiNo, rowMSD(MSD.sMeishiNo))
                        dc.Add(MSD.lKigawari, "0")
                        dc.Add(MSD.lPrintSide, rowMSD(MSD.lPrintSide))

                        iCnt = dbMSDX.DBSelectCount(dbMSDX.createWhere(dc))

                        If iCnt > 0 Then

                            dbMSDX.DBSelect(dbMSDX.createWhere(dc))
                            If Not dbMSDX.TableValue.Rows(0).Item(sCheckItemKey).ToString.IndexOf(sKeyword_word) = -1 Then
                                sKeyworCheckDisp = "[" & sKeyword_Payment & "]" & sUnused
                            End If


                        End If
                    End If

                Else
                    ' For the other side, the stored row of the opposite side (0 and 1 swapped) is
                    ' read on the server. A hit appends a message statement to the script, or in
                    ' list mode becomes the quoted message.
                    dbMSDX = New clsDataTable(MSD.tableName, dbMSD.dbconnect)
                    dc = New Dictionary(Of String, String)

                    dc.Add(MSD.sOrgaID, rowMSD(MSD.sOrgaID))
                    dc.Add(MSD.sSyainNo, rowMSD(MSD.sSyainNo))
                    dc.Add(MSD.sMeishiNo, rowMSD(MSD.sMeishiNo))
                    dc.Add(MSD.lKigawari, "0")
                    dc.Add(MSD.lPrintSide, IIf(rowMSD(MSD.lPrintSide) = "0", "1", "0"))

                    iCnt = dbMSDX.DBSelectCount(dbMSDX.createWhere(dc))

                    If iCnt > 0 Then

                        dbMSDX.DBSelect(dbMSDX.createWhere(dc))
                        If Not dbMSDX.TableValue.Rows(0).Item(sCheckItemKey).ToString.IndexOf(sKeyword_word) = -1 Then
                            sKeyworCheckDisp &= gTab(3) & "       sKeywordMsg+=""[" & sKeyword_Payment & "]" & sUnused & """" & ";" & vbCrLf
                            If bListMode Then
                                sKeyworCheckDisp = """[" & sKeyword_Payment & "]" & sUnused & """;" & vbCrLf
                            End If
                        End If


                    End If

                End If

                If Not bListMode Then
                    sKeyworCheckDisp &= gTab(3) & "if( sKeywordMsg != """"){" & vbCrLf
                    sKeyworCheckDisp &= gTab(3) & "   alert(sKeywordMsg + ""\n"");" & vbCrLf
                    sKeyworCheckDisp &= gTab(3) & "   return;" & vbCrLf
                    sKeyworCheckDisp &= gTab(3) & "}" & vbCrLf
                End If


            End If

        Next
        Return sKeyworCheckDisp
    End Function

    Public Enum boxState As Integer
        [Single] = 0
        Multi = 1
        None = 2
        Noraml = 1
    End Enum
    Public Enum direction As Integer
        horizontal
        vertical
    End Enum
    Public Structure htmlPosition
        Public Shared center As String = "center"
        Public Shared right As String = "right"
        Public Shared left As String = "left"
    End Structure
    ''' <summary>
    ''' Values of sMode in InputCheckInstr: 0 for full-width digits, 1 for full-width letters, 2 for
    ''' full-width symbols and 3 for half-width katakana.
    ''' </summary>
    Public Enum enInputCheckMode As Long
        mode_ZenNum = 0
        mode_ZenAlp
        mode_ZenMark
        mode_HanKana
    End Enum
    Public Enum lstDispRow_State As Long
        column
        DispName
        Flghidden
        position
        Style
    End Enum
    ''' <summary>
    ''' Field order of one gaiji part, as parsed by splitGaiji and set_Gaiji: column name, character
    ''' position, font code.
    ''' </summary>
    Public Enum gaijiColumn As Integer
        column
        num
        fontCode
    End Enum
    Public Structure ListFlg
        Public Shared view As String = "0"
        Public Shared spHidden As String = "1"
        Public Shared noAction As String = "2"
        Public Shared hidden_noAction As String = "3"
    End Structure


    ''' <summary>
    ''' Values of the organization's iGaikinFlg as the filter builders test them.
    ''' getApplyADMListDictionary adds the mail-receiver condition for 3 and 4, while
    ''' getApplyADMWhere adds it only for 3.
    ''' </summary>
    Public Enum enmGaikin As Integer
        Naikin = 0 '内勤
        Gaikin = 1  '外勤
        Gaikin_MDRT = 2 '外勤MDRT session("OrgaID")="12"
        Dairiten = 3 '代理A session("OrgaID")="14"
        Futo = 4 '付登
    End Enum

    ''' <summary>
    ''' Competence levels. The filter builders compare them as the strings 0 to 5, and
    ''' getOperatableCompList lists which levels each one may handle.
    ''' </summary>
    Public Enum iCompetence As Integer
        ippan = 0
        shonin = 1
        kanri = 2
        seisaku = 3
        dairiShinsei = 4
        dairiKanri = 5
    End Enum

    '刷り面(lPrintSide)　0:表 1:裏
    Public Enum PrintSide As Integer
        Omote = 0
        Ura = 1
    End Enum

    '注文ステータス(lOrderStatus)　0:下書き 1:発注
    Public Enum lOrderStatus As Integer
        copy = 0
        order = 1
    End Enum

    '設定HaisoInputMaxの"|"区切りの並び順
    Public Enum iHaisoMaxInput As Integer
        iHaisoName = 0
        iHaisoSendName
        iHaisoYubin
        iHaisoAdd1
        iHaisoAdd2
        iHaisoAdd3
        iHaisoContact
    End Enum

    Public Const Mode_I As String = "I"
    Public Const METHOD_NAME_BASE As String = "BizCardWEB."

    Public Enum ModeChangePassword As Long
        PassStrength
        PassExpire
        PassChange
    End Enum
    ''' <summary>
    ''' Ruby layout modes: MONO is 1, NAMEWHOLE_CENTRAL 2, NORMAL 3, NAMEEACH_CENTRAL 4 and
    ''' TOP_ALIGN 5. formatRubiString receives them as Integer, and only 2, 4 and 5 change the text.
    ''' </summary>
    Public Enum RUBI_MODE As Long
        MONO = 1
        NAMEWHOLE_CENTRAL
        NORMAL
        NAMEEACH_CENTRAL
        TOP_ALIGN
    End Enum

    Public Enum ImportStatus As Long
        import_Progress = 0
        import_Completed
        import_Error
    End Enum

    Public Enum ImportLogKey As Long
        stateTag = 0
        stateTitle
        stateMSG
        statePercent
    End Enum

    Public Enum importFileKeys As Long
        TableName = 0
        SessionID
        FileName
    End Enum

End Class
