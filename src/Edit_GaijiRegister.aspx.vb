' Saves the gaiji entries posted from the Edit_InputGaiji form into the sGaiji column of the
' matching GNK row, then returns to Edit.aspx. The row key is the login organization ID plus four
' encrypted request values, which are decrypted before use. Each numbered form row whose
' selGaijiN, txtIndexN and hdnGaijiCodeN fields are all filled becomes one "column,index,code"
' entry. Entries are joined with "|", the same format Edit_InputGaiji splits when it shows the
' page. The update runs in a transaction that commits only if DBUpdate returns normally.
Imports System.Text
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class Edit_GaijiRegister
    Inherits Master_PageBase

    Public Overrides Sub mainProc()
        clsLog.Debug("Start")

        ' Holds the joined entries; for example, two filled rows give
        ' "sNameSei,2,code1|sFree1,1,code2".
        Dim sGaiji As StringBuilder = New StringBuilder

        Dim TableGNK As clsDataTable = New clsDataTable(tableNameList.GNK, DBConnection)

        ' Number of form rows to read; Integer.Parse throws if the setting is not an integer.
        Dim wGaijiMax = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.GaijiMax))

        Dim wOrgaID As String = _dc_loginADM(ADM.sOrgaID)    '組織ID
        Dim wPrintSide As String = Me(MSD.lPrintSide)     '印刷面
        Dim wSyainNo As String = Me(MSD.sSyainNo)    '社員No.
        Dim wMeisihNo As String = Me(MSD.sMeishiNo)       '名刺No.
        Dim wKigawari As String = Me(MSD.lKigawari)       '機変

        ' Query values for the error page's return link to Edit.aspx; backPage_search is escaped
        ' so it stays a single query value.
        Dim GNKDC_MODE As Dictionary(Of String, String)
        GNKDC_MODE = New Dictionary(Of String, String)
        GNKDC_MODE.Add("Edit_Mode", "4")
        GNKDC_MODE.Add("backPage_search", System.Uri.EscapeDataString(Me("backPage_search")))

        '項目名が無い場合
        If wOrgaID = String.Empty Or
           wPrintSide = String.Empty Or
           wSyainNo = String.Empty Or
           wMeisihNo = String.Empty Or
           wKigawari = String.Empty Then

            clsLog.Debug("必須パラメータが未指定です。")

            Response.Redirect(clsWebCommon.SendErrPage(getMessage("MSG015", "%Edit_GaijiRegister_Error001%"),
                                                       "MenuOrderSystem.aspx"))
            Exit Sub
        End If

        '復号する
        wPrintSide = cKey.DecryptString(wPrintSide)
        wSyainNo = cKey.DecryptString(wSyainNo)
        wMeisihNo = cKey.DecryptString(wMeisihNo)
        wKigawari = cKey.DecryptString(wKigawari)

        ' The same five key values filter both the select and the later update, so the update
        ' targets only the rows just confirmed to exist.
        Dim GNKDC_Where As Dictionary(Of String, String) = New Dictionary(Of String, String)

        clsLog.Debug("GNKTBL情報ロード start")

        GNKDC_Where.Clear()
        GNKDC_Where.Add(MSD.sOrgaID, wOrgaID)
        GNKDC_Where.Add(MSD.lPrintSide, wPrintSide)
        GNKDC_Where.Add(MSD.sSyainNo, wSyainNo)
        GNKDC_Where.Add(MSD.sMeishiNo, wMeisihNo)
        GNKDC_Where.Add(MSD.lKigawari, wKigawari)

        TableGNK.DBSelect(TableGNK.createWhere(GNKDC_Where))

        'データ無し
        If TableGNK.TableValue.Rows.Count = 0 Then
            clsLog.Debug("GNKテーブル読み込み(対象データなし) end")

            Response.Redirect(clsWebCommon.SendErrPage(getMessage("MSG015", "%Edit_GaijiRegister_Error002%"),
                                                       "Edit.aspx", GNKDC_MODE))
            Exit Sub
        End If
        clsLog.Debug("GNKテーブル読み込み end")

        '外字選択エレメント作成

        clsLog.Debug("外字情報作成 start")

        Dim ddlGaiji As String
        Dim txtIndex As String
        Dim hdnGaiji As String

        ' The loop is 1-based to match the field suffixes selGaiji1..N that Edit_InputGaiji
        ' renders.
        For iGaiLoop As Integer = 1 To wGaijiMax

            ddlGaiji = Me("selGaiji" & CStr(iGaiLoop))
            txtIndex = Me("txtIndex" & CStr(iGaiLoop))
            hdnGaiji = Me("hdnGaijiCode" & CStr(iGaiLoop))

            '外字情報内に不正文字が含まれていた場合処理をしない
            If hdnGaiji.Contains("'") Or hdnGaiji.Length > 6 Then
                clsLog.Debug("不正な文字の為、処理を行わない")
                Response.Redirect(clsWebCommon.SendErrPage(getMessage("MSG022"),
                                                           "Edit_SearchMSD.aspx"))
            End If

            Dim wGaijiinfo As String = String.Empty        '外字情報

            ' Rows with any empty part are skipped, so entries are compacted: if row 1 is blank
            ' and row 2 is filled, row 2's entry comes first in the string and shows as row 1 when
            ' the page is redisplayed.
            If ddlGaiji.Length = 0 Or txtIndex.Length = 0 Or hdnGaiji.Length = 0 Then
                Continue For
            Else
                wGaijiinfo = ddlGaiji & "," & txtIndex & "," & hdnGaiji
            End If

            ' The separator goes only between entries, so the string never starts or ends with
            ' "|".
            If sGaiji.ToString <> "" Then
                sGaiji.Append("|")
            End If

            sGaiji.Append(wGaijiinfo)

        Next
        clsLog.Debug("外字情報作成 end [" & sGaiji.ToString & "]")

        ' Set only after DBUpdate returns, so an exception makes the Finally block roll back
        ' before the exception propagates.
        Dim bCommit As Boolean = False

        clsLog.Debug("GNKテーブル更新 start")
        Try

            TableGNK.DBBeginTransaction()

            ' Single quotes are doubled for the SQL literal; when no rows are filled, an empty
            ' string is stored and all entries are cleared.
            Dim UPD_WK = "sGaiji='" & Replace(sGaiji.ToString, "'", "''") & "'"

            TableGNK.DBUpdate(UPD_WK,
                              TableGNK.createWhere(GNKDC_Where))

            bCommit = True
        Finally

            If bCommit Then
                TableGNK.DBCommit()
                clsLog.Debug("GNKテーブル成功失敗")
            Else
                TableGNK.DBRollBack()
                clsLog.Debug("GNKテーブル更新失敗")
            End If

            clsLog.Debug("GNKテーブル更新 end")
        End Try

        ' On success, returns to Edit mode 4 and passes backPage_search and hiddenApplyFlg back
        ' through.
        Response.Redirect("Edit.aspx?Edit_Mode=4&backPage_search=" & System.Uri.EscapeDataString(Me("backPage_search")) & "&hiddenApplyFlg=" & Me("hiddenApplyFlg"))

        clsLog.Debug("mainProc end")
    End Sub

    Protected Overrides Function setBackFunction() As String
        Return ""
    End Function

End Class
