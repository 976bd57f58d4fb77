' Copies values between the two print sides of one record, from the front (side 0) to the back
' (side 1), following auto-insert rule rows kept per sOrgaID. AutoInsertProc finds the
' opposite-side row that shares sOrgaID, sSyainNo, sMeishiNo and lKigawari with the edited row,
' and acts only when exactly one such row exists. It always passes the front row first and the
' back row second to set_AutoInsert, so the back row is the one written, whichever side is being
' edited. Pattern-ID targets are checked against back-side patterns before they are written.
Imports System.Web.Util
Imports System.Math
Imports System.Security.AccessControl

Partial Public Class Edit
    Inherits Master_PageBase

    ''' <summary>
    ''' ミリをドットに変換
    ''' </summary>
    ''' <param name="mm">ミリ</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function mm2dot(ByVal mm As Double) As Long
        ' Converts millimetres to pixels at 96 per inch, and the Double is rounded into the Long
        ' result. For example, 10 mm gives 37.795… and returns 38, and 25.4 mm returns 96.
        Return (mm / 25.4) * Double.Parse(96)
    End Function

#Region "基本クラスから呼び出す処理"

    ''' <summary>
    ''' 戻るボタンの挿入
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Function setBackFunction() As String
        ' Overrides the base-class hook and returns the script call text used for the back button.
        Return "ReturnProc()"
    End Function

    ''' <summary>
    ''' Only row 0 of cEditMSD is read. The opposite row is loaded into a new table on the same
    ''' connection.
    ''' </summary>
    Protected Sub AutoInsertProc(ByRef cEditMSD As clsMSDTable, ByVal bSave As Boolean)

        Dim cOppositeMSD As New clsMSDTable("", cEditMSD.dbconnect)

        Dim dcWhere As New Dictionary(Of String, String)
        Dim sWhere As String
        Dim iOOSide As Integer

        Dim dr As DataRow = cEditMSD.TableValue.Rows(0)

        ' Any print side other than "0" counts as the back, so the search is for side 0; side "0"
        ' searches for side 1.
        If dr(MSD.lPrintSide) = "0" Then
            iOOSide = 1
        Else
            iOOSide = 0
        End If

        dcWhere.Add(MSD.sOrgaID, dr(MSD.sOrgaID))
        dcWhere.Add(MSD.sSyainNo, dr(MSD.sSyainNo))
        dcWhere.Add(MSD.sMeishiNo, dr(MSD.sMeishiNo))
        dcWhere.Add(MSD.lKigawari, dr(MSD.lKigawari))
        dcWhere.Add(MSD.lPrintSide, iOOSide)

        sWhere = cOppositeMSD.createWhere(dcWhere, False, True, True, False)

        ' With zero or several matches, both rows stay untouched and no rule is applied.
        If 1 = cOppositeMSD.DBSelectCount(sWhere, True) Then
            'レコードが１件の場合のみ
            cOppositeMSD.DBSelect(sWhere, "", "", Nothing, 0, True)
            ' When the back side is edited, the edited row itself receives the values, and nothing
            ' is saved here.
            If iOOSide = 1 Then
                '表側を編集

                '表側のデータから自動挿入
                set_AutoInsert(cEditMSD, cOppositeMSD)

                ' Without bSave, the changed back row is not written to the database by this
                ' method.
                If bSave Then
                    clsLog.Debug("自動挿入マスタ　裏面自動保存　開始", Nothing)
                    '自動保存なら	update　

                    cOppositeMSD.DBUpdate("", True, Nothing, True, True)

                    clsLog.Debug("自動挿入マスタ　裏面自動保存　終了", Nothing)
                End If
                '自動保存不要　なら 主体カレント

            Else
                '裏側を編集
                set_AutoInsert(cOppositeMSD, cEditMSD)

            End If
        End If

    End Sub

    ''' <summary>
    ''' Rules are read for the front row's sOrgaID and applied in turn to row 0 of the back table,
    ''' so a later rule writing the same target column overwrites an earlier one. lMode values other
    ''' than 1, 2 and 3 do nothing.
    ''' </summary>
    Protected Sub set_AutoInsert(ByRef cOmote As clsMSDTable, ByRef cUra As clsMSDTable)

        Dim dr As DataRow = cOmote.TableValue.Rows(0)
        Dim dr2 As DataRow = cUra.TableValue.Rows(0)

        Dim dtAutoInsert As New clsDataTable(AutoInsert.tableName, cOmote.dbconnect)
        '自動挿入マスタレコード取得

        dtAutoInsert.DBSelect("sOrgaID='" & dr(MSD.sOrgaID).ToString().Replace("'", "''") & "'", "", "", Nothing, 0, True)

        Dim name As String
        Dim name2 As String
        Dim name3 As String
        Dim updateDBName As String
        Dim updateDBName2 As String
        Dim updateDBName3 As String

        For Each AI_ROW As DataRow In dtAutoInsert.TableValue.Rows

            name = AI_ROW("sDBName")
            name2 = AI_ROW("sDBName2")
            name3 = AI_ROW("sDBName3")

            updateDBName = AI_ROW("sUpdateDBName")
            updateDBName2 = AI_ROW("sUpdateDBName2")
            updateDBName3 = AI_ROW("sUpdateDBName3")


            Select Case AI_ROW("lMode")
                Case 1
                    '入力（変換なし）
                    dr2(updateDBName) = dr(name)
                ' Each non-empty source column must equal its paired before-convert value, and an
                ' empty source name is skipped, so a rule with all three names empty always
                ' writes. For example, a front column holding "A" with sBeforeConvert "A" writes
                ' sAfterConvert into sUpdateDBName.
                Case 2
                    '変換ルールあり

                    Dim bInsertAble As Boolean = True

                    '変換前の値が一致しなければ　bInsertAble = False 

                    '変換前
                    If Not name = "" Then
                        If dr(name) <> AI_ROW("sBeforeConvert") Then
                            bInsertAble = False
                        End If
                    End If
                    '変換前２
                    If bInsertAble Then
                        If Not name2 = "" Then
                            If dr(name2) <> AI_ROW("sBeforeConvert2") Then
                                bInsertAble = False
                            End If
                        End If
                    End If
                    '変換前３
                    If bInsertAble Then
                        If Not name3 = "" Then
                            If dr(name3) <> AI_ROW("sBeforeConvert3") Then
                                bInsertAble = False
                            End If
                        End If
                    End If

                    If bInsertAble Then
                        If Not updateDBName = "" Then
                            ' An lPatternID target is written only when the new value exists as a
                            ' back-side pattern. The other targets of the same rule are still
                            ' written.
                            If updateDBName.Equals("lPatternID") Then
                                If set_AutoInsert_CheckUraPatternID(AI_ROW("sAfterConvert")) Then
                                    dr2(updateDBName) = AI_ROW("sAfterConvert")
                                End If
                            Else
                                dr2(updateDBName) = AI_ROW("sAfterConvert")
                            End If

                        End If
                        If Not updateDBName2 = "" Then
                            If updateDBName2.Equals("lPatternID") Then
                                If set_AutoInsert_CheckUraPatternID(AI_ROW("sAfterConvert2")) Then
                                    dr2(updateDBName2) = AI_ROW("sAfterConvert2")
                                End If
                            Else
                                dr2(updateDBName2) = AI_ROW("sAfterConvert2")
                            End If

                        End If
                        If Not updateDBName3 = "" Then
                            If updateDBName3.Equals("lPatternID") Then
                                If set_AutoInsert_CheckUraPatternID(AI_ROW("sAfterConvert3")) Then
                                    dr2(updateDBName3) = AI_ROW("sAfterConvert3")
                                End If
                            Else
                                dr2(updateDBName3) = AI_ROW("sAfterConvert3")
                            End If
                        End If
                    End If
                ' Drops at most one leading half-width or full-width zero before copying, so
                ' "0123" becomes "123" and "00" becomes "0".
                Case 3

                    '桁数調整

                    Dim colValue As String
                    colValue = dr(name)

                    If Not colValue = "" Then
                        If colValue.Substring(0, 1) = "0" Or colValue.Substring(0, 1) = "０" Then
                            colValue = colValue.Substring(1)
                        End If
                    End If

                    dr2.Item(updateDBName) = colValue

            End Select

        Next

    End Sub

    ''' <summary>
    ''' Returns True only for a non-empty numeric value matching at least one PTM row with iSide 1
    ''' under the logged-in user's sOrgaID. That organization comes from the login data, not from
    ''' the record.
    ''' </summary>
    Private Function set_AutoInsert_CheckUraPatternID(ByVal sValue As String) As Boolean

        Dim bIsCopy As Boolean = False

        If Not sValue = "" Then
            If IsNumeric(sValue) Then

                Dim cPTM As New clsDataTable(PTM.tableName, DBConnection)
                Dim sWhere As String = "sOrgaID='" & Replace(dc_loginADM(ADM.sOrgaID), "'", "''") & "' and iSide=1 and lID=" & sValue   '該当のパターンが裏面に存在する？

                clsLog.Debug("自動挿入 裏面にパターンIDが存在するかチェックする Where:" & sWhere, Nothing)

                '存在しているならOK
                If cPTM.DBSelectCount(sWhere, True) > 0 Then
                    '変換後のパターンIDが存在する場合のみコピーする
                    clsLog.Debug("裏面　パターンIDが存在するためパターンIDをセット　パターンID:" & sValue, Nothing)

                    bIsCopy = True

                End If


            End If
        End If

        Return bIsCopy

    End Function
#End Region

End Class
