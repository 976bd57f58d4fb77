' Loads a tab-separated definition file into per-side condition lists, sub-ID groups and a pattern
' table, then uses them to choose a pattern string for one data row. The constructor calls
' FileLoad_JTF, which fills the side-1 stores until a line containing Side_B switches it to side
' 2. It stores every later non-empty line that follows a PatternDef line as a pattern row.
' GetPatternFromJTF turns the row into "key,value" entries through GetMSD and counts how many
' conditions each side meets. The side-1 count picks the pattern row and the side-2 count picks
' the tab-separated column within it.
Imports ClosedXML.Excel
Imports System.IO

Public Class clsAutoPS

#Region "固定"
    Private Const C_SIDEB As String = "Side_B"    'ファイル上の印刷面区切り
    Private Const C_PATTERNDEF As String = "PatternDef"        'パターン定義指定行
#End Region

    '書類コード
    Public Enum emOldCol
        esNo = 0          'No.
        esDefNo = 1       '項目定義No.
        esDBName = 2      '項目名
        esColType = 3     '項目の種別
        esInputType = 4   'インプットタイプ
        esGroupName = 5   '項目群名
        esColName = 6     '項目名（日本語）
        esInputSize = 7   '入力サイズ
        esDispSize = 8    '表示サイズ
        esEnableInputFlg = 9 '入力有効フラグ
        esAdminFlg = 10    '権限フラグ
        esComment = 11    'コメント
        esSubID = 12      'サブID
        esSubOrder = 13   'サブOrder
    End Enum


    ''' <summary>
    ''' Path given to the constructor and passed straight to FileLoad_JTF.
    ''' </summary>
    Private _sFileName As String


    ''' <summary>
    ''' 面１抽出條件
    ''' </summary>
    Private _lstCondition1 As New List(Of String)
    ''' <summary>
    ''' Returns the loaded list itself, so a caller that changes it changes the conditions used by
    ''' later GetPatternFromJTF calls.
    ''' </summary>
    Public Property Condition1() As List(Of String)
        Get
            Return _lstCondition1
        End Get
        Set(value As List(Of String))
        End Set
    End Property

    ''' <summary>
    ''' 面２抽出條件
    ''' </summary>
    Private _lstCondition2 As New List(Of String)
    Public Property Condition2() As List(Of String)
        Get
            Return _lstCondition2
        End Get
        Set(value As List(Of String))
        End Set
    End Property

    ''' <summary>
    ''' 面１抽出條件サブID
    ''' </summary>
    Private _dcGroup1 As New Dictionary(Of String, List(Of String))
    ''' <summary>
    ''' Maps the esDBName of a side-1 condition line (sub ID "0") to the esDBName values of the
    ''' lines whose sub ID equals that condition's definition number.
    ''' </summary>
    Public Property Group1() As Dictionary(Of String, List(Of String))
        Get
            Return _dcGroup1
        End Get
        Set(value As Dictionary(Of String, List(Of String)))
        End Set
    End Property

    ''' <summary>
    ''' 面２抽出條件サブID
    ''' </summary>
    Private _dcGroup2 As New Dictionary(Of String, List(Of String))
    Public Property Group2() As Dictionary(Of String, List(Of String))
        Get
            Return _dcGroup2
        End Get
        Set(value As Dictionary(Of String, List(Of String)))
        End Set
    End Property

    ''' <summary>
    ''' パターン定義
    ''' </summary>
    Private _lstPatternDef As New List(Of String)
    ''' <summary>
    ''' One raw line per entry. The row index is the side-1 match count, and the tab-separated
    ''' column index is the side-2 match count.
    ''' </summary>
    Public Property PatternDef() As List(Of String)
        Get
            Return _lstPatternDef
        End Get
        Set(value As List(Of String))
        End Set
    End Property

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New(ByVal sFileName As String)
        _sFileName = sFileName

        ' Loading runs in the constructor, so every store is filled, or left empty if the file
        ' cannot be read, before any pattern lookup.
        FileLoad_JTF(_sFileName)

    End Sub

    ''' <summary>
    ''' 一行読み込み、抽出條件に従ってパターンを決定
    ''' </summary>
    ''' <param name="dcRow"></param>
    ''' <param name="iPrintSide"></param>
    ''' <param name="bRubiTrim"></param>
    ''' <returns></returns>
    Public Function GetPatternFromJTF(ByRef dcRow As Dictionary(Of String, String), iPrintSide As Integer,
                                      Optional bRubiTrim As Boolean = False) As String
        ' Holds "key,value" strings only for row keys whose value is non-empty; rubi keys also
        ' need both unformatted parts non-empty.
        Dim lstMSD As List(Of String) = GetMSD(dcRow, iPrintSide, bRubiTrim)
        Dim sKeyID() As String '項目定義No.
        Dim dcGroupID As Dictionary(Of String, List(Of String))
        Dim lstGroupID As List(Of String)

        Dim iPat1 As Integer, iPat2 As Integer
        Dim lstCond As List(Of String)
        Dim sCond As String
        Dim bFind As Boolean
        Dim iFindCnt As Integer

        For i As Integer = 1 To 2
            iFindCnt = 0
            If i = 1 Then
                ' Working copies, so blanking matched conditions and removing used groups never
                ' alters the loaded state and each call starts fresh.
                lstCond = New List(Of String)(_lstCondition1)
                dcGroupID = New Dictionary(Of String, List(Of String))(_dcGroup1)
            Else
                lstCond = New List(Of String)(_lstCondition2)
                dcGroupID = New Dictionary(Of String, List(Of String))(_dcGroup2)
            End If

            '抽出條件每にループ
            For j As Integer = 0 To lstCond.Count - 1
                '読み込んだファイル一行分項目每にループ
                For k As Integer = 0 To lstMSD.Count - 1
                    bFind = False
                    ' Only the text before the first comma, the row key, is compared with the
                    ' condition.
                    sKeyID = lstMSD(k).Split(",")
                    sCond = lstCond(j)
                    ' Conditions loaded with an empty name are skipped and never count.
                    If sCond = "" Then
                        Continue For
                    End If
                    ' A condition is met when a row key equals its name directly, or equals any
                    ' name grouped under it by sub ID.
                    If sKeyID(0) = sCond Then
                        bFind = True
                    Else
                        If dcGroupID.ContainsKey(sCond) Then
                            lstGroupID = dcGroupID.Item(sCond)
                            For l As Integer = 0 To lstGroupID.Count - 1
                                If sKeyID(0) = lstGroupID(l) Then
                                    bFind = True
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                    If bFind Then
                        ' Each condition counts at most once, because the row scan stops at its
                        ' first match. For example, conditions A and B with row keys A and a
                        ' member of B's group give a count of 2.
                        iFindCnt += 1
                        lstCond(j) = ""
                        'サブID指定の場合、使用したサブIDを削除
                        If dcGroupID.ContainsKey(sCond) Then
                            ' If the same condition name appears again later in the list, it can
                            ' then match only by its own key, not through its group members.
                            dcGroupID.Remove(sCond)
                        End If
                        Exit For
                    End If
                Next
            Next
            If i = 1 Then
                iPat1 = iFindCnt
            Else
                iPat2 = iFindCnt
            End If
        Next
        ' An empty pattern table, for example after a failed load, gives iPat1 = 0 > -1 and
        ' returns "". With iPat1 = 2 and iPat2 = 1, the result is the second tab field of the
        ' third pattern line.
        If iPat1 > _lstPatternDef.Count - 1 Then Return ""           'パターン定義範囲外
        Dim sPats() As String = _lstPatternDef(iPat1).Split(vbTab)
        If iPat2 > sPats.Count - 1 Then Return ""           'パターン定義範囲外
        Return sPats(iPat2)
    End Function

    ''' <summary>
    ''' Jtfファイル情報からMSδ生成（パターン制御コード抽出用）
    ''' </summary>
    ''' <returns></returns>
    Public Function GetMSD(ByRef dcRow As Dictionary(Of String, String), iPrintSide As Integer, bRubiTrim As Boolean) As List(Of String)
        '通常のMSD取得形式に一旦戻す。
        'GetMSD内でpattern選択時に[GetJTFSub]内で取得した工事情報のテーブル（1行分）を参照し
        'パターン制御コードの抽出を行う
        'パターンの特定が複雑なため。実行速度重視の場合、書類規格の定義自体の見直しが必要
        'まずは動作重視

        '1.メモリー上にセットされたwksGyosyuを検索し、『Start』行にセット

        '2.以下を業種が異なるものに分、工事情報取得分終了行(lngMaxRow）まで繰返す
        ' 3.セットされた項目开始列（303）データの検索処理を行い各項目が『End』行にセットされるまで繰返す
        '  4.該当項目が『Start』行に格納されているか検索し、見つかればその時点そのセルに格納されている項目の
        '    データがある『End』行セルに格納されているかを参照する *
        '    (この時点で該当項目が工事情報に含まれている場合「MSD]に該当
        '    項目行と工事情報行（lngcount）を取得する)
        '  5.該当項目が工事情報に含まれている場合、工事情報上の項目番号とデータをMSDにセットする
        ' 6.該当業種に指定された全項目の処理終了後、[MSD]の内容をjtfにセットする

        Dim sMSD As String
        ' Starts from every key of the row, in the dictionary's enumeration order.
        Dim lstMSD As New List(Of String)
        Dim lstMSDFW As New List(Of String), lstMSDRB As New List(Of String)
        lstMSD.AddRange(dcRow.Keys)
        Dim sValue As String
        Dim sCellRubiFW As String
        Dim sCellRubiRB As String
        For i As Integer = 0 To lstMSD.Count - 1
            sMSD = lstMSD(i)
            sValue = ""
            If IsDBNull(dcRow.Item(sMSD)) Then      'No record
            Else
                ' VB string comparison treats Nothing as "", so both empty and Nothing values are
                ' dropped.
                If dcRow.Item(sMSD) <> "" Then
                    ' Uses the "key,value" form that GetPatternFromJTF splits on the comma to
                    ' recover the key.
                    sValue = sMSD & "," & dcRow.Item(sMSD)
                    'Rubi trim check
                    If sMSD = "sRubiSei" Or sMSD = "sRubiMei" Then
                        sCellRubiFW = dcRow.Item(sMSD)
                        ' For sRubiSei and sRubiMei, clsCommon.unFormatRubi is called with True
                        ' and then False. If either result is empty (after trimming when bRubiTrim
                        ' is set), the entry is dropped, so that key cannot meet a condition.
                        sCellRubiRB = clsCommon.unFormatRubi(True, sCellRubiFW)
                        sCellRubiFW = clsCommon.unFormatRubi(False, sCellRubiFW)
                        If bRubiTrim Then
                            sCellRubiRB = sCellRubiRB.Trim
                            sCellRubiFW = sCellRubiFW.Trim
                        End If
                        If sCellRubiRB = "" Or sCellRubiFW = "" Then
                            sValue = ""
                        End If
                    End If
                End If
            End If
            If sValue <> "" Then
                lstMSDFW.Add(sValue)
            End If
        Next
        ' Copies the kept entries one by one into the returned list in the same order.
        For i As Integer = 0 To lstMSDFW.Count - 1
            lstMSDRB.Add(lstMSDFW(i))
        Next
        Return lstMSDRB
    End Function

    ''' <summary>
    ''' JTFファイル内のデータを条件ごとに分解、格納
    ''' パターンで使用する制御用コードを分類
    ''' </summary>
    Public Sub FileLoad_JTF(ByVal sFileName As String)
        Dim sBuffer As String
        Dim bSide1 As Boolean
        Dim bPatternDef As Boolean

        Dim sItem() As String
        Dim dcSub As Dictionary(Of Integer, String)
        Dim dcCd1 As New Dictionary(Of Integer, String)
        Dim dcCd2 As New Dictionary(Of Integer, String)
        Dim dcGrp As Dictionary(Of String, List(Of String))
        Dim lstGrpList As List(Of String)
        Dim lstCode As List(Of String)

        Dim lstAll As New List(Of String)

        ' An empty name, or a read failure below, leaves every list empty, so GetPatternFromJTF
        ' then returns "".
        If sFileName = "" Then Return


        Try
            ' Lines are split only on CR LF; a file separated by bare LF would be read as a single
            ' line.
            lstAll.AddRange(Split(clsCommon.OpenFile_getString(sFileName, FileShare.ReadWrite, Nothing, True), vbCrLf))
        Catch ex As Exception
            Return
        End Try

        bSide1 = True
        bPatternDef = False
        For i As Integer = 0 To lstAll.Count - 1
            sBuffer = lstAll(i)
            ' Markers are matched with Contains anywhere in the line and are not stored. Side_B is
            ' checked first, so it switches sides even after PatternDef.
            If sBuffer.Contains(C_SIDEB) Then
                bSide1 = False
            ElseIf sBuffer.Contains(C_PATTERNDEF) Then
                bPatternDef = True
            Else
                If sBuffer = "" Then
                    Continue For
                End If

                ' Once a PatternDef line has been seen, every later non-empty, non-marker line
                ' becomes a pattern row.
                If bPatternDef = True Then
                    '比較用パターン抽出
                    _lstPatternDef.Add(sBuffer)
                ElseIf bPatternDef = False Then
                    ' At least 14 tab-separated fields are needed to reach esSubOrder. Shorter
                    ' lines are ignored.
                    If sBuffer.Split(vbTab).Count >= emOldCol.esSubOrder + 1 Then
                        '外字の場合、SJIS余分なタブが追加されるので、対応するため、ここでは格納パターン決定まで行わない（2022/12/09)
                        sItem = sBuffer.Split(vbTab)
                        ' Side_B has not appeared yet, so the line goes to the side-1 stores.
                        If bSide1 Then
                            dcSub = dcCd1
                            dcGrp = _dcGroup1
                            lstCode = _lstCondition1
                        Else
                            dcSub = dcCd2
                            dcGrp = _dcGroup2
                            lstCode = _lstCondition2
                        End If
                        ' Sub ID "0" marks a condition line. A non-zero sub ID adds the line's
                        ' name to the group of the earlier condition on the same side whose
                        ' definition number equals Val(sub ID); if no such condition has been read
                        ' yet, the line is ignored. For example, "5 … A … 0" followed by "… B … 5"
                        ' gives Group("A") = {B}.
                        If sItem(emOldCol.esSubID) <> "0" Then
                            '対応するサブIDがあれば追加
                            For Each sCode As Integer In dcSub.Keys
                                If sCode = Val(sItem(emOldCol.esSubID)) Then
                                    If dcGrp.ContainsKey(dcSub.Item(sCode)) Then
                                        dcGrp.Item(dcSub.Item(sCode)).Add(sItem(emOldCol.esDBName))
                                    Else
                                        lstGrpList = New List(Of String)
                                        lstGrpList.Add(sItem(emOldCol.esDBName))
                                        dcGrp.Add(dcSub.Item(sCode), lstGrpList)
                                    End If
                                End If
                            Next
                        Else
                            ' Val returns 0 for non-numeric text, and CInt rounds the result. A
                            ' repeated definition number on one side makes Dictionary.Add throw,
                            ' and that exception leaves the constructor.
                            dcSub.Add(CInt(Val(sItem(emOldCol.esDefNo))), sItem(emOldCol.esDBName))
                            lstCode.Add(sItem(emOldCol.esDBName))
                        End If
                    End If
                Else
                End If
            End If
        Next
    End Sub

End Class
