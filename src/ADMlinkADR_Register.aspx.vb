Imports BizCardWEB.clsCommon
Imports BizCardWEB.clsDataTable
Imports BizCardWEB.tblADMlinkADR
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Public Class ADMlinkADR_Register
    Inherits BizCardWEB.Register_PageBase

#Region "Page_Init"
    Public Overrides Sub result_initProc()

        If isMobile() Then
            mobileError()
        Else
            ' 権限チェック　アクセス不許可の人
            Dim competence As Boolean = False
            Try
                ' competence True means denial. ippan, shonin and dairiShinsei are always refused.
                ' kanri and dairiKanri are refused unless dc_loginOGM's iAddMasterFlg is "1". A
                ' value that fails to parse is refused through the Catch.
                Select Case Integer.Parse(_dc_loginADM(ADM.iCompetence))
                    Case clsCommon.iCompetence.ippan
                        competence = True
                    Case clsCommon.iCompetence.shonin, clsCommon.iCompetence.dairiShinsei
                        competence = True
                    Case clsCommon.iCompetence.kanri, clsCommon.iCompetence.dairiKanri
                        If Not dc_loginOGM.Item(OGM.iAddMasterFlg).Equals("1") Then
                            competence = True
                        End If
                End Select
            Catch ex As Exception
                competence = True
            End Try
            If competence = True Then
                Call notCompetenceError()
            End If

            ' The back page is backPage when that is non-empty, otherwise the list page. IIf
            ' evaluates both of its arguments.
            Call set_PageDataProc("ADMlinkADR_Search.aspx",
                                  IIf(Me("backPage").Equals(""), "ADMlinkADR_List.aspx", Me("backPage")),
                                  "%ADMlinkADR_Master_Title%",
                                  "")
        End If
    End Sub
#End Region

#Region "register_MainProc"
    Protected Overrides Function register_MainProc() As Boolean
        Dim retValue As Boolean = False ' 処理結果

        'キー項目に一致するレコードがテーブル内にあるか判定用キー項目リスト
        Dim chkWhere As New Dictionary(Of String, String)

        ' 登録用のテーブルよりキー項目を一行だけ選択する用 でも整合性が無いものは次に進む
        For Each runKey As String In dbValue.GetTableKey()
            For Each row As DataRow In dbValue.TableValue.Rows

                If IsDBNull(row.Item(runKey)) = True Then
                    clsLog.Err("登録するデータテーブルにキーとなる値がありません", Nothing)
                    Exit Function
                Else
                    chkWhere.Add(runKey, DBNull2String(row.Item(runKey)))
                End If
            Next
        Next

        ' 登録処理  Editモードによって処理を分ける
        clsLog.Debug("Edit_Mode : " & Me("Edit_Mode"), Nothing)
        Select Case Me("Edit_Mode")
            Case "I"    ' 登録
                If dbValue.DBSelectCount(dbValue.createWhere(chkWhere, False, True, True, False), True) > 0 Then
                    ' 登録済みの場合
                    retValue = False
                    setMSG("%Register_PageBase_Msg_Error002%")
                Else
                    retValue = dbValue.DBInsert(Nothing)
                End If

            Case "U"    ' 更新
                retValue = dbValue.DBUpdate("", True, Nothing, True, True) ' 更新実行　必要なキー項目はDBUpdate側でセット
            Case Else
                ' 正規の移行モードでない場合
                clsLog.Debug("正しくないモードが設定されています。", Nothing)
        End Select

        ' 外勤、外勤MDRTで同じオフィスコード住所マスタを登録する
        If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
            If retValue = True Then
                If Not _dc_loginOGM(OGM.iGaikinFlg) = "0" Then
                    ' With flag "2", the last five characters are dropped from the organisation
                    ' ID, so T001_mdrt becomes T001. Any other non-zero flag appends _mdrt, so
                    ' T001 becomes T001_mdrt. Substring throws if the ID is shorter than five
                    ' characters.
                    clsLog.Debug("--------START 外勤、外勤MDRTで同じオフィスコード住所マスタを登録する--------", Nothing)

                    ' 区分が管理者出ない場合は自分のIDより相手の所属IDを生成する
                    Dim SearchOrgaID As String = ""
                    ' 区分：外勤
                    If _dc_loginOGM(OGM.iGaikinFlg) = "2" Then
                        ' MDRTを除いて検索する
                        SearchOrgaID = _dc_loginOGM(OGM.sOrgaID).Substring(0, _dc_loginOGM(OGM.sOrgaID).Length - 5)
                    Else
                        ' 区分：外勤MDRT
                        SearchOrgaID = _dc_loginOGM(OGM.sOrgaID) & "_mdrt"
                    End If

                    ' 相手の所属が存在しているときのみ登録
                    Dim tbl_OGM As New clsDataTable(OGM.tableName, DBConnection)
                    Dim ordWhere As New Dictionary(Of String, String)
                    ordWhere.Add(OGM.sOrgaID, SearchOrgaID)

                    ' The second save runs only when the derived organisation ID exists in the OGM
                    ' table.
                    If tbl_OGM.DBSelectCount(tbl_OGM.createWhere(ordWhere, False, True, True, False), True) > 0 Then
                        ' テーブルの値を上書き
                        chkWhere(tblADMlinkADR.sOrgaID) = SearchOrgaID

                        ' Row 0 gets the derived organisation ID, matching the key just replaced
                        ' in chkWhere by indexer assignment, and the same insert-or-update rule
                        ' runs again.
                        dbValue.TableValue.Rows(0).Item(tblADMlinkADR.sOrgaID) = SearchOrgaID

                        ' Editモードによって処理を分ける
                        Select Case Me("Edit_Mode")
                            ' This second save overwrites retValue, so the method's result
                            ' reflects the derived record. In mode I, an existing derived record
                            ' returns False with the duplicate message even though the first
                            ' insert succeeded.
                            Case "I"    ' 登録
                                If dbValue.DBSelectCount(dbValue.createWhere(chkWhere, False, True, True, False), True) > 0 Then
                                    ' 登録済みの場合
                                    retValue = False
                                    setMSG("%Register_PageBase_Msg_Error002%")
                                Else
                                    retValue = dbValue.DBInsert(Nothing)
                                End If

                            Case "U"    ' 更新
                                retValue = dbValue.DBUpdate("", True, Nothing, True, True) ' 更新実行　必要なキー項目はDBUpdate側でセット
                        End Select
                    End If
                    clsLog.Debug("--------END 外勤、外勤MDRTで同じオフィスコード住所マスタを登録する--------", Nothing)
                End If
            End If
        End If


        Return retValue
    End Function
#End Region

#Region "setTableName"
    Public Overrides Sub setTableName()
        tableName = tblADMlinkADR.tableName
    End Sub
#End Region

#Region "replaceNewEditPath"
    Public Overrides Sub replaceNewEditPath()
        ' The template's new-entry link points at the edit page.
        setReplace_Value("%newProc_URL%", "ADMlinkADR_Edit.aspx")
    End Sub
#End Region
End Class
