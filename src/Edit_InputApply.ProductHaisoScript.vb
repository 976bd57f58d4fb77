' Builds page fragments for the order-entry page and substitutes each into the page template
' through setReplace_Value markers: a client-side script that works out price and delivery date
' for the selected items, an attachment button with URL-encoded identifiers, and two preview-check
' messages read from settings. The script generator decrypts the comma-separated key values posted
' by the browser, reads each row's front-side record and the first row's back-side record, gathers
' that record's products and their price rows, and emits JavaScript if-statements mapping a box
' quantity and delivery type to a price. Every exit of the script and button generators replaces
' its main marker, so the placeholder is still cleared when nothing is built.
Imports log4net
Imports System.IO.Compression
Imports System.Web
Imports ClosedXML.Excel
Imports Ionic.Zip

Partial Public Class Edit_InputApply
    Inherits Edit_PageBase

#Region "定数"
    ''' <summary>
    ''' Groups the three identifying strings used as lookup keys with a mode value and two further
    ''' strings; the methods shown here carry the same data as string dictionaries keyed by MSD
    ''' names.
    ''' </summary>
    Public Structure lsMSD
        Public sOrgaID As String
        Public sSyainNo As String
        Public sMeishiNo As String
        Public lPAPR_MODE As Long
        Public sOmtP As String
        Public sUraP As String
    End Structure

#End Region

#Region "部品生成"

#Region "配送・価格スクリプト"
    ''' <summary>
    ''' 配送・価格スクリプト
    ''' </summary>
    Protected Sub make_ProductHaisoScript()
        ' Stays empty unless both settings are "1" and the delivery-type check passes; the marker
        ' is always replaced with whatever it holds.
        Dim Script As String = ""

        ' 配送タイプが日付タイプの場合のみ以下を動作
        If clsSettingXML._dcXMLValue(ConfigKeys.ProductMaster_HaisoType).Equals("1") Then
            ' 発注者によって配送の選択が異なる。
            clsLog.Debug("dc_loginOGM(OGM.iHaiso)=" & dc_loginOGM(OGM.iHaiso))
            If dc_loginOGM(OGM.iHaiso).Equals("1") Then

                ' Maps each table key column to the decrypted values the browser posted for it,
                ' one entry per selected row; e.g. a posted value "a,b" yields the decryptions of
                ' a and of b in that order.
                Dim hMOSKMNumList As New Dictionary(Of String, List(Of String))
                Dim cList As New List(Of String)
                For Each key In dbMSD.GetTableKey
                    ' cList is reused for every key, so a new list is copied into the dictionary
                    ' below; storing cList itself would leave every key holding the last key's
                    ' values.
                    cList.Clear()
                    For Each lval As String In _browserData(key).Split(",")
                        cList.Add(cKey.DecryptString(lval))
                    Next
                    hMOSKMNumList.Add(key, New List(Of String)(cList))
                Next

                Dim hList As New List(Of Dictionary(Of String, String))
                Dim hData As New Dictionary(Of String, String)
                Dim whereData As New Dictionary(Of String, String)
                ' The row count comes from the sOrgaID list, so every other key's list must have
                ' at least as many entries or the index i fails.
                For i As Integer = 0 To hMOSKMNumList(MSD.sOrgaID).Count - 1

                    hData.Clear()
                    whereData.Clear()
                    For Each key As String In hMOSKMNumList.Keys
                        whereData.Add(key, hMOSKMNumList(key)(i))
                    Next
                    ' Forces print side "0" whatever was posted, so each lookup returns the
                    ' front-side record; the indexer adds the key if it was not posted.
                    whereData(MSD.lPrintSide) = "0"  '表面で検索
                    dbMSD.DBSelect(dbMSD.createWhere(whereData))
                    hData = dbMSD.getRow2dc()
                    ' A copy is stored so later reuse of hData cannot change entries already in
                    ' hList.
                    hList.Add(New Dictionary(Of String, String)(hData))

                Next

                Dim MSData As New Dictionary(Of String, String)

                hData.Clear()
                MSData.Clear()
                '表面で検索してなかったときは裏面から商品選択
                hData = hList(0)
                ' Only the first row's front record drives the back-side lookup and the product
                ' list, matching on sOrgaID, sSyainNo, sMeishiNo and lKigawari with print side
                ' "1".
                whereData.Clear()
                whereData.Add(MSD.sOrgaID, hData(MSD.sOrgaID))
                whereData.Add(MSD.sSyainNo, hData(MSD.sSyainNo))
                whereData.Add(MSD.sMeishiNo, hData(MSD.sMeishiNo))
                whereData.Add(MSD.lKigawari, hData(MSD.lKigawari))
                whereData.Add(MSD.lPrintSide, "1")  '裏で検索
                ' Counting first leaves MSData empty when no back-side record exists, and
                ' GetProductList then receives the empty dictionary.
                If (dbMSD.DBSelectCount(dbMSD.createWhere(whereData), True) > 0) Then
                    dbMSD.DBSelect(dbMSD.createWhere(whereData))
                    MSData = dbMSD.getRow2dc()
                End If


                Dim hProductList As New List(Of Dictionary(Of String, String))
                Dim hProductCnt As Long = -1

                ' The returned count bounds the product loop; a count of zero or below skips it
                ' and leaves price empty.
                hProductCnt = clsCommon.GetProductList(hData, MSData, hData(MSD.lPAPR_MODE), hProductList)

                Dim price As String = ""

                ' Index n becomes True when any product has delivery type n; only types 0, 1 and 2
                ' are recorded.
                Dim haisoShishaArr(2) As Boolean
                haisoShishaArr(0) = False
                haisoShishaArr(1) = False
                haisoShishaArr(2) = False

                For value_cnt As Integer = 0 To hProductCnt - 1

                    If hProductList(value_cnt).Item(tblProduct.lHaisoType) = 0 Then haisoShishaArr(0) = True
                    If hProductList(value_cnt).Item(tblProduct.lHaisoType) = 1 Then haisoShishaArr(1) = True
                    If hProductList(value_cnt).Item(tblProduct.lHaisoType) = 2 Then haisoShishaArr(2) = True

                    Dim pb As New clsDataTable(tblPriceTable.tableName, Nothing)
                    Dim dc As New Dictionary(Of String, String)
                    dc.Add(tblPriceTable.sOrgaID, hData(MSD.sOrgaID))
                    dc.Add(tblPriceTable.sProductCode, hProductList(value_cnt).Item(tblProduct.sProductCode))
                    Dim cnt0 As Integer = -1
                    ' Counting before selecting lets a product without price rows stop the method
                    ' before any script is built.
                    cnt0 = pb.DBSelectCount(pb.createWhere(dc))
                    ' A product with no price rows ends the whole method here, after
                    ' %SCRIPT_HASO_AND_PRICE% is replaced with an empty script.
                    If cnt0 <= 0 Then
                        setReplace_Value("%SCRIPT_HASO_AND_PRICE%", Script)
                        Exit Sub
                    End If
                    pb.DBSelect(pb.createWhere(dc))
                    Dim cnt As Integer = -1
                    ' Each price row emits one JavaScript line; e.g. lHakoNum 2, price 1500,
                    ' delivery type 1 gives "if ( moskmnum == 2 && haisotype == 1 ) price =
                    ' 1500;". Values are inserted as raw text, so they must be numeric for the
                    ' script to parse.
                    For Lp As Integer = 0 To pb.TableValue.Rows.Count - 1
                        Dim moskmnum As String = pb.TableValue.Rows(Lp).Item(tblPriceTable.lHakoNum)
                        Dim haisotype As String = hProductList(value_cnt).Item(tblProduct.lHaisoType) '14-06-02
                        Dim printprice As String = pb.TableValue.Rows(Lp).Item(tblPriceTable.lPrice)
                        price &= vbTab & "if ( moskmnum == " & moskmnum & " && haisotype == " & haisotype & " ) price = " & printprice & ";" & vbCrLf
                    Next


                Next

                Dim chkHaisoflg As Boolean = True
                ' The login's delivery type names which product delivery types must all be
                ' present: 1 needs 0; 2 needs 0 and 1; 3 needs 0 and 2; 4 needs 0, 1 and 2; other
                ' values pass. E.g. type 3 with products of types 0 and 1 only fails on index 2.
                Select Case dc_loginOGM(OGM.lHaisoType)
                    Case 1
                        If haisoShishaArr(0) = False Then
                            chkHaisoflg = False
                        End If
                    Case 2
                        If haisoShishaArr(0) = False Then
                            chkHaisoflg = False
                        End If
                        If haisoShishaArr(1) = False Then
                            chkHaisoflg = False
                        End If
                    Case 3
                        If haisoShishaArr(0) = False Then
                            chkHaisoflg = False
                        End If
                        If haisoShishaArr(2) = False Then
                            chkHaisoflg = False
                        End If
                    Case 4
                        If haisoShishaArr(0) = False Then
                            chkHaisoflg = False
                        End If
                        If haisoShishaArr(1) = False Then
                            chkHaisoflg = False
                        End If
                        If haisoShishaArr(2) = False Then
                            chkHaisoflg = False
                        End If
                End Select

                ' Leaving here replaces the marker with an empty script, so no delivery or price
                ' script is emitted.
                If chkHaisoflg = False Then
                    setReplace_Value("%SCRIPT_HASO_AND_PRICE%", Script)
                    Exit Sub
                End If


                Script &= vbTab & "var haisodate = new Array();" & vbCrLf
                Dim dc2_loginOGM As New Dictionary(Of String, String)
                ' This shares the same dictionary rather than copying it, so the sEigyoDate
                ' decrements below also change dc_loginOGM for the rest of the request.
                dc2_loginOGM = dc_loginOGM
                ' Taking the time once gives all three dates the same base moment.
                Dim nowDate As Date = Now

                ' The haisodate index equals the delivery type value chosen in the form;
                ' sEigyoDate is lowered by 1 before each later index, so a value of 3 is used as
                ' 3, 2 and 1 for types 0, 1 and 2.
                Script &= vbTab & "haisodate[0] = '" & clsCommon.lf_MakeScheduleHasoDate(dc2_loginOGM, nowDate, 0) & "';" & vbCrLf
                '-- 17-03-07 営業日がおかしくなっていたので修正 --------------------------------- start
                dc2_loginOGM(OGM.sEigyoDate) = Val(dc2_loginOGM(OGM.sEigyoDate)) - 1
                Script &= vbTab & "haisodate[1] = '" & clsCommon.lf_MakeScheduleHasoDate(dc2_loginOGM, nowDate, 1) & "';" & vbCrLf

                dc2_loginOGM(OGM.sEigyoDate) = Val(dc2_loginOGM(OGM.sEigyoDate)) - 1
                Script &= vbTab & "haisodate[2] = '" & clsCommon.lf_MakeScheduleHasoDate(dc2_loginOGM, nowDate, 2) & "';" & vbCrLf
                '-- 17-03-07 ---------------------------------------------------------------------- end


                Script &= vbTab & "if (arrFlg) {" & vbCrLf
                ' The arrFlg branch handles several item rows whose form controls are arrays
                ' indexed by i, and expects arrFlg and chkCnt to be defined where the script is
                ' inserted; each row's price and date are appended to lPrice and dHaisoDate with a
                ' trailing comma.
                Script &= vbTab & vbTab & "var totalPrice=0;" & vbCrLf
                Script &= vbTab & vbTab & "var msg=" & Chr(34) & Chr(34) & ";" & vbCrLf
                Script &= vbTab & vbTab & "for (i = 0; i < chkCnt.length; i++) {" & vbCrLf
                Script &= vbTab & vbTab & vbTab & "moskmnum = document.frm.lMoskmNum[i].options[document.frm.lMoskmNum[i].selectedIndex].value;" & vbCrLf
                Script &= vbTab & vbTab & vbTab & "haisotype = document.frm.lHaisoType[i].options[document.frm.lHaisoType[i].selectedIndex].value;" & vbCrLf
                ' The generated if-lines set price only on a matching quantity and type; with no
                ' match price keeps its earlier value.
                Script &= price
                Script &= "       totalPrice+=price;" & vbCrLf
                Script &= vbTab & vbTab & "var sPrice=price.toString()+" & Chr(34) & "," & Chr(34) & ";" & vbCrLf
                Script &= vbTab & vbTab & "var sHaisoDate=haisodate[document.frm.lHaisoType[i].options[document.frm.lHaisoType[i].selectedIndex].value]+" & Chr(34) & "," & Chr(34) & ";" & vbCrLf
                Script &= vbTab & vbTab & "document.frm.lPrice.value = document.frm.lPrice.value+sPrice;" & vbCrLf
                Script &= vbTab & vbTab & "document.frm.dHaisoDate.value = document.frm.dHaisoDate.value+sHaisoDate;" & vbCrLf
                Script &= vbTab & "}" & vbCrLf
                ' Cancelling the total-price confirmation returns from the enclosing JavaScript
                ' function after the per-row values have already been appended.
                Script &= vbTab & "if ( confirm('価格は\xA5' +  totalPrice.toLocaleString() + 'です。よろしいですか？\r\n※本日承認された場合')==false){" & vbCrLf
                Script &= vbTab & vbTab & "return;" & vbCrLf
                Script &= vbTab & "}" & vbCrLf
                Script &= "}" & vbCrLf
                Script &= "else{" & vbCrLf
                ' Single-row branch: one price and date are shown for confirmation, then written
                ' to the fields, and any error while writing them is ignored.
                Script &= vbTab & "moskmnum = document.frm.lMoskmNum.options[document.frm.lMoskmNum.selectedIndex].value" & vbCrLf
                Script &= vbTab & "haisotype = document.frm.lHaisoType.options[document.frm.lHaisoType.selectedIndex].value" & vbCrLf
                Script &= price
                Script &= "   if ( confirm('価格は' +  price + '円、配送予定日は' + haisodate[document.frm.lHaisoType.options[document.frm.lHaisoType.selectedIndex].value] + 'です。よろしいですか？\r\n※本日承認された場合') == false ) return;" & vbCrLf
                Script &= vbTab & "try{" & vbCrLf
                Script &= vbTab & vbTab & "document.frm.lPrice.value=price;" & vbCrLf
                Script &= vbTab & vbTab & "document.frm.dHaisoDate.value=haisodate[document.frm.lHaisoType.options[document.frm.lHaisoType.selectedIndex].value];" & vbCrLf
                Script &= vbTab & "}" & vbCrLf
                Script &= vbTab & "catch(e){" & vbCrLf
                Script &= vbTab & "}" & vbCrLf
                Script &= "}" & vbCrLf
            End If
        End If
        ' Reached both after a full build and when either setting disables the script, in which
        ' case the marker becomes empty.
        setReplace_Value("%SCRIPT_HASO_AND_PRICE%", Script)
    End Sub
#End Region

    ''' <summary>
    ''' 一時ファイルボタンの生成
    ''' </summary>
    Protected Sub make_InputTempFile()

        Dim TempFile As String = ""

        clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.Order_InputTempFile)=" & clsSettingXML._dcXMLValue(ConfigKeys.Order_InputTempFile))
        clsLog.Debug("_browserData(" & Chr(34) & "mode" & Chr(34) & ")=" & _browserData("mode"))
        ' The button is omitted when the setting is not "1" or the page is in approval mode; on
        ' this path the %Tmp...% markers are left unreplaced.
        If clsSettingXML._dcXMLValue(ConfigKeys.Order_InputTempFile).Equals("1") = False Or _browserData("mode") = "approval" Then
            setReplace_Value("<!-- %TEMP_FILE% -->", TempFile)
            Exit Sub 'XMLファイルの設定で有効でなければボタン作成スキップ
        End If

        TempFile = "<input id=" & Chr(34) & "btnTempFile" & Chr(34) & " class=" & Chr(34) & "btn btn-primary btn-main" & Chr(34) & " type=" & Chr(34) & "button" & Chr(34) & " value=" & Chr(34) & "%Btn_Value%" & Chr(34) & " name=" & Chr(34) & "btnTempFile" & Chr(34) & " onClick=" & Chr(34) & "JavaScript:EditInputTempFile();" & Chr(34) & " style=" & Chr(34) & "margin-top:7px;" & Chr(34) & ">"

        Dim btn_TempFileValue As String = "添付ファイル"
        TempFile = TempFile.Replace("%Btn_Value%", btn_TempFileValue)
        setReplace_Value("<!-- %TEMP_FILE% -->", TempFile)

        ' The three identifiers are URL-encoded before being substituted into the page.
        Dim tmpOrgaID As String = HttpUtility.UrlEncode(_browserData("sOrgaID"))
        Dim tmpSyainNo As String = HttpUtility.UrlEncode(_browserData("sSyainNo"))
        Dim tmpMeishiNo As String = HttpUtility.UrlEncode(_browserData("sMeishiNo"))
        setReplace_Value("%TmpOrgaID%", tmpOrgaID)
        setReplace_Value("%TmpSyainNo%", tmpSyainNo)
        setReplace_Value("%TmpMeishiNo%", tmpMeishiNo)

    End Sub

#Region "プレビュー時チェック"
    ''' <summary>
    ''' Each message is taken from settings when non-empty; in approval mode both are blanked unless
    ''' the approval setting is exactly "ON", e.g. mode "approval" with "OFF" replaces both markers
    ''' with empty text.
    ''' </summary>
    Protected Sub meke_PreviewCheckMsg()
        '→ 依頼をする場合に使用するメッセージ
        Dim PreviewCheckMsg1 As String = ""
        '→ 承認する場合に使用するメッセージ
        Dim PreviewCheckMsg2 As String = ""

        If clsSettingXML._dcXMLValue(ConfigKeys.EditInputApply_ShinseiUntilCheckAllPreviewMsg01).Length > 0 Then
            PreviewCheckMsg1 = clsSettingXML._dcXMLValue(ConfigKeys.EditInputApply_ShinseiUntilCheckAllPreviewMsg01)
        End If

        If clsSettingXML._dcXMLValue(ConfigKeys.EditInputApply_ShinseiUntilCheckAllPreviewMsg02).Length > 0 Then
            PreviewCheckMsg2 = clsSettingXML._dcXMLValue(ConfigKeys.EditInputApply_ShinseiUntilCheckAllPreviewMsg02)
        End If

        If clsSettingXML._dcXMLValue(ConfigKeys.EditInputApply_ShoninUntilCheckAllPreview).Equals("ON") = False And _browserData("mode") = "approval" Then
            PreviewCheckMsg1 = ""
            PreviewCheckMsg2 = ""
        End If

        setReplace_Value("%CheckAllPreviewMsg01%", PreviewCheckMsg1)
        setReplace_Value("%CheckAllPreviewMsg02%", PreviewCheckMsg2)
    End Sub
#End Region

#End Region

End Class
