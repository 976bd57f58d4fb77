Imports BizCardWEB.clsCommon
Imports BizCardWEB.clsDataTable
Imports BizCardWEB.tblADMlinkADR
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

'*********************************
' ADM用住所登録リスト画面クラスファイル
'*********************************
Partial Public Class ADMlinkADR_List
    Inherits BizCardWEB.List_PageBase

#Region "プロパティ"
    ''' <summary>
    ''' These are the search values echoed back into the list template. setBackValue fills each one,
    ''' already HTML-encoded.
    ''' </summary>
    Protected sOfficeCode_Value As String = String.Empty
    Protected sAddressNm1_Value As String = String.Empty
    Protected sYubin1_Value As String = String.Empty
    Protected sAddressA1_Value As String = String.Empty
    Protected sAddressB1_Value As String = String.Empty
    Protected sAddressC1_Value As String = String.Empty
    Protected sTelA1_Value As String = String.Empty
    Protected sTelB1_Value As String = String.Empty
    Protected sU_AddressNm1_Value As String = String.Empty
    Protected sU_Yubin1_Value As String = String.Empty
    Protected sU_AddressA1_Value As String = String.Empty
    Protected sU_AddressB1_Value As String = String.Empty
    Protected sU_AddressC1_Value As String = String.Empty
    Protected sU_TelA1_Value As String = String.Empty
    Protected sU_TelB1_Value As String = String.Empty
#End Region

#Region "Page_Load"
    ''' <summary>
    ''' setBackValue runs before the mobile and permission checks, so the search placeholders are
    ''' filled even for a refused user.
    ''' </summary>
    Public Overrides Sub mainProc()
        'ページのタイトル部分に表示するメニュー名称とキー
        HTMLFileName = "ADMlinkADR_List.html"

        'URL関連 前へ、次へのリンクを作成
        reURL()

        '戻り時の値をセット
        Call setBackValue()

        If isMobile() Then
            mobileError()
        Else
            '権限チェック　アクセス不許可の人
            clsLog.Debug("dc_loginADM(ADM.iCompetence) : " & dc_loginADM.Item(ADM.iCompetence), Nothing)
            Dim competence As Boolean = False
            ' This page has no Try, so a competence value that is not an integer raises an
            ' exception instead of being refused. competence True means denial; kanri falls into
            ' an empty branch and stays allowed.
            Select Case Integer.Parse(dc_loginADM.Item(ADM.iCompetence))
                Case clsCommon.iCompetence.ippan
                    competence = True
                Case clsCommon.iCompetence.shonin
                    competence = True
                Case clsCommon.iCompetence.kanri
                Case clsCommon.iCompetence.dairiKanri
                    competence = True
                Case clsCommon.iCompetence.dairiShinsei
                    competence = True
            End Select
            If competence = True Then
                Call notCompetenceError()
            End If


            ''戻り時の値をセット --
            setReplace_Value("%loginSyainNo%", Web.HttpUtility.HtmlEncode(dc_loginADM.Item(ADM.sSyainNo)))
            'スタッフID
            setReplace_Value("%loginOrgaID%", Web.HttpUtility.HtmlEncode(dc_loginADM.Item(ADM.sOrgaID)))

            'リスト表ヘッダー作成
            Dim retList As New List(Of String)
            ' Each header entry is a four-item list: column name, label placeholder, ListFlg.view
            ' and htmlPosition.left.
            Dim retList2 As New List(Of List(Of String))
            ' オフィスコード
            retList.Clear()
            retList.AddRange(New String() {sOfficeCode, "%ADMlinkADR_str_OfficeCode%", ListFlg.view, htmlPosition.left})
            ' A new list is copied from retList because retList is cleared and reused for the next
            ' column. Adding retList itself would leave every entry pointing at the same list,
            ' holding only the last column.
            retList2.Add(New List(Of String)(retList))
            ' 登録先名称
            retList.Clear()
            retList.AddRange(New String() {sAddressNm1, "%ADMlinkADR_str_AddressNm1%", ListFlg.view, htmlPosition.left})
            retList2.Add(New List(Of String)(retList))
            ' 住所１
            Dim retDic As New Dictionary(Of String, String)
            ' This maps address-block columns to labels. Dictionary.Add throws on a repeated key,
            ' so each column constant here must be distinct.
            retDic.Add(sYubin1, "%ADMlinkADR_str_Yubin1%")
            retDic.Add(sAddressA1, "%ADMlinkADR_str_AddressA1%")
            retDic.Add(sAddressB1, "%ADMlinkADR_str_AddressB1%")
            retDic.Add(sAddressC1, "%ADMlinkADR_str_AddressC1%")
            retDic.Add(sTelA1, "%ADMlinkADR_str_TelA1%")
            retDic.Add(sTelB1, "%ADMlinkADR_str_TelB1%")
            retDic.Add(sU_Yubin1, "%ADMlinkADR_str_U_Yubin1%")
            retDic.Add(sU_AddressA1, "%ADMlinkADR_str_U_AddressA1%")
            retDic.Add(sU_AddressB1, "%ADMlinkADR_str_U_AddressB1%")
            retDic.Add(sU_AddressC1, "%ADMlinkADR_str_U_AddressC1%")
            retDic.Add(sU_TelA1, "%ADMlinkADR_str_U_TelA1%")
            retDic.Add(sU_TelB1, "%ADMlinkADR_str_U_TelB1%")

            Call Make_ListHTML(tblADMlinkADR.tableName, retList2, retDic, 1, 0)
        End If
    End Sub
#End Region

#Region "値変換関数 テーブルデータの値を文字列に変換"
    ''' <summary>
    ''' 値変換関数 テーブルデータの値を文字列に変換
    ''' </summary>
    ''' <param name="ColumnName">列名称</param>
    ''' <param name="row">データロウ</param>
    ''' <returns>変換後の値</returns>
    ''' <remarks></remarks>
    Protected Overrides Function valueConvertTableData(ColumnName As String, row As System.Data.DataRow) As String
        Dim Value As String = ""
        Dim RtnValue As String = ""
        Dim valueConvert As String = ""
        Dim NotconvertMode = False

        ' Columns without a case below fall to Case Else and show their HTML-encoded raw value. A
        ' case that leaves RtnValue empty with NotconvertMode False shows a blank cell.
        Select Case ColumnName
            Case ADM.sNameSei
                ' Family and given names are joined into the sNameSei cell. The empty sNameMei
                ' case blanks the given-name column so the name is not shown twice.
                RtnValue = Web.HttpUtility.HtmlEncode(DBNull2String(row.Item(ColumnName)) & DBNull2String(row.Item(ADM.sNameMei)))
            Case ADM.sNameMei
            Case ADM.sHiKanriID ''ハイフンを含む識別IDを表示する
                ' With NOHIKANRIIDMODE set to ON, the ID cell stays blank; any other setting shows
                ' the raw ID.
                If clsSettingXML._dcXMLValue(ConfigKeys.NOHIKANRIIDMODE) = "ON" Then
                Else
                    NotconvertMode = True
                End If

            Case ADM.iCompetence
                ' getCompName turns the numeric competence code into its display name.
                ' Integer.Parse throws if the stored text is not numeric.
                RtnValue = getCompName(Integer.Parse(DBNull2String(row.Item(ColumnName))))
            Case ADM.iRecvAplyMail
                ' Only a stored "1" shows the receive label; every other value shows the
                ' no-receive label.
                If DBNull2String(row.Item(ColumnName)).Equals("1") Then
                    RtnValue = "%ADM_str_Receive%"
                Else
                    RtnValue = "%ADM_str_NoReceive%"
                End If

            Case ADM.lApproval
                ' The approval cell is filled only when dc_loginOGM's lMultiApproval is "1";
                ' otherwise it is blank. A stored "0" on a row whose competence is 0 is also shown
                ' blank.
                If dc_loginOGM.Item(OGM.lMultiApproval).Equals("1") Then
                    valueConvert = Web.HttpUtility.HtmlEncode(DBNull2String(row.Item(ColumnName)))
                    ' 担当者が自分を承認者に設定している場合、正規化前では「0」
                    ' 0:設定なし、1:自分に承認 の場合、権限が担当者のときは表示を空白にする
                    If valueConvert = "0" And ((Integer.Parse(DBNull2String(row.Item(ADM.iCompetence)))) = 0) Then
                        valueConvert = ""
                    End If
                    RtnValue = valueConvert
                End If

            Case ADM.notLogin
                ' ログインIDを発行する前の状態か確認する
                If DBNull2String(row.Item(ColumnName)).Equals("0") Then
                    RtnValue = "%ADM_str_NotLoginOFF%"
                Else
                    RtnValue = "%ADM_str_NotLoginON%"
                End If
            Case ADM.sOrgaID
                '所属サイドADMでないとき

                If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideADMMente).Equals("ON") Then
                    NotconvertMode = True
                End If

            Case Else

                NotconvertMode = True
        End Select

        If NotconvertMode = True Then
            RtnValue = Web.HttpUtility.HtmlEncode(DBNull2String(row.Item(ColumnName)))
        End If

        ' Every result is trimmed, so a value made only of spaces displays as empty.
        RtnValue = RtnValue.Trim()
        valueConvertTableData = RtnValue

    End Function
#End Region

#Region "setBackValue"
    ''' <summary>
    ''' Each search value is HTML-encoded before it goes into the template. Text typed into the
    ''' search form is therefore displayed as text rather than read as markup.
    ''' </summary>
    Protected Overrides Sub setBackValue()

        sOfficeCode_Value = Web.HttpUtility.HtmlEncode(Me(sOfficeCode))
        sAddressNm1_Value = Web.HttpUtility.HtmlEncode(Me(sAddressNm1))
        sYubin1_Value = Web.HttpUtility.HtmlEncode(Me(sYubin1))
        sAddressA1_Value = Web.HttpUtility.HtmlEncode(Me(sAddressA1))
        sAddressB1_Value = Web.HttpUtility.HtmlEncode(Me(sAddressB1))
        sAddressC1_Value = Web.HttpUtility.HtmlEncode(Me(sAddressC1))
        sTelA1_Value = Web.HttpUtility.HtmlEncode(Me(sTelA1))
        sTelB1_Value = Web.HttpUtility.HtmlEncode(Me(sTelB1))
        sU_AddressNm1_Value = Web.HttpUtility.HtmlEncode(Me(sU_AddressNm1))
        sU_Yubin1_Value = Web.HttpUtility.HtmlEncode(Me(sU_Yubin1))
        sU_AddressA1_Value = Web.HttpUtility.HtmlEncode(Me(sU_AddressA1))
        sU_AddressB1_Value = Web.HttpUtility.HtmlEncode(Me(sU_AddressB1))
        sU_AddressC1_Value = Web.HttpUtility.HtmlEncode(Me(sU_AddressC1))
        sU_TelA1_Value = Web.HttpUtility.HtmlEncode(Me(sU_TelA1))
        sU_TelB1_Value = Web.HttpUtility.HtmlEncode(Me(sU_TelB1))

        ' Address parts A, B and C map to the ADD1, ADD2 and ADD3 placeholders, and phone numbers
        ' A and B map to TEL1 and TEL2. The U_ placeholders repeat the same mapping.
        Call Me.setReplace_Value("%OFFICECODEVALUE%", sOfficeCode_Value)
        Call Me.setReplace_Value("%ADDNAMEVALUE%", sAddressNm1_Value)
        Call Me.setReplace_Value("%YUBINVALUE%", sYubin1_Value)
        Call Me.setReplace_Value("%ADD1VALUE%", sAddressA1_Value)
        Call Me.setReplace_Value("%ADD2VALUE%", sAddressB1_Value)
        Call Me.setReplace_Value("%ADD3VALUE%", sAddressC1_Value)
        Call Me.setReplace_Value("%TEL1VALUE%", sTelA1_Value)
        Call Me.setReplace_Value("%TEL2VALUE%", sTelB1_Value)
        Call Me.setReplace_Value("%U_ADDNAMEVALUE%", sU_AddressNm1_Value)
        Call Me.setReplace_Value("%U_YUBINVALUE%", sU_Yubin1_Value)
        Call Me.setReplace_Value("%U_ADD1VALUE%", sU_AddressA1_Value)
        Call Me.setReplace_Value("%U_ADD2VALUE%", sU_AddressB1_Value)
        Call Me.setReplace_Value("%U_ADD3VALUE%", sU_AddressC1_Value)
        Call Me.setReplace_Value("%U_TEL1VALUE%", sU_TelA1_Value)
        Call Me.setReplace_Value("%U_TEL2VALUE%", sU_TelB1_Value)
    End Sub
#End Region

End Class
