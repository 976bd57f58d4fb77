''' <summary>
''' Fills spare Shikaku values into a row dictionary, generates client-side JavaScript for Shikaku
''' dropdowns, and builds the entry definitions for an order list. Dratatia_ShikakuDoubleLine copies
''' the value in sFree10 into the first empty of four slots in the row. The script path starts in
''' CheckDoubleLinePTMColumn, which matches the organisation and pattern against two pipe-separated
''' settings, then hands the matched field names and a line limit to ShikakuScript. The list path
''' starts in DispSet_Dratatia, which picks one of five builders by flag, and each builder appends
''' four-string rows to the caller's list. No state is kept between calls apart from the settings
''' read through clsSettingXML.
''' </summary>
Public Class clsDratatia

#Region "Dratatia_ShikakuDoubleLine"
	''' <summary>
	''' 個別資格設定2行プロシージャ
	''' </summary>
	''' <param name="dRow"></param>
	''' <remarks></remarks>
	Public Shared Sub Dratatia_ShikakuDoubleLine(ByRef dRow As Dictionary(Of String, String))
		' Copies sFree10 into the first empty slot of sSikakuNm1, sSikakuNm2, sFree5 and sFree6,
		' checked in that order. The row is left unchanged when sFree10 is empty or when all four
		' slots already hold text. All five keys must exist in dRow, because the Dictionary
		' indexer throws KeyNotFoundException for a missing key. Changes land in the caller's
		' dictionary object.
		Dim lstShikakuCheck As List(Of Boolean) = New List(Of Boolean)
		Dim sShikaku As String
		sShikaku = dRow(MSD.sFree10)
		If sShikaku = "" Then
			Exit Sub
		End If
		' One flag per slot, indexes 0 to 3 in slot order; True means the slot already holds text.
		lstShikakuCheck.AddRange({False, False, False, False})
		If dRow(MSD.sSikakuNm1) <> "" Then
			lstShikakuCheck(0) = True
		End If
		If dRow(MSD.sSikakuNm2) <> "" Then
			lstShikakuCheck(1) = True
		End If
		If dRow(MSD.sFree5) <> "" Then
			lstShikakuCheck(2) = True
		End If
		If dRow(MSD.sFree6) <> "" Then
			lstShikakuCheck(3) = True
		End If
		If lstShikakuCheck(0) And lstShikakuCheck(1) And lstShikakuCheck(2) And lstShikakuCheck(3) Then
			Exit Sub
		End If
		' With every slot empty the value goes to sSikakuNm1, the same slot the Else chain would
		' pick first. For example, Nm1 filled, Nm2 empty, Free5 filled and Free6 empty puts
		' sFree10 into sSikakuNm2 only. The value is never written to more than one slot.
		If Not lstShikakuCheck(0) And Not lstShikakuCheck(1) And Not lstShikakuCheck(2) And Not lstShikakuCheck(3) Then
			dRow(MSD.sSikakuNm1) = sShikaku
		Else
			If Not lstShikakuCheck(0) Then
				dRow(MSD.sSikakuNm1) = sShikaku
			ElseIf Not lstShikakuCheck(1) Then
				dRow(MSD.sSikakuNm2) = sShikaku
			ElseIf Not lstShikakuCheck(2) Then
				dRow(MSD.sFree5) = sShikaku
			ElseIf Not lstShikakuCheck(3) Then
				dRow(MSD.sFree6) = sShikaku
			End If
		End If
	End Sub
#End Region

#Region "金先の場合個別資格設定2行"
	'LIFEKEN-52 20200704 START '************************************************************************************************
	'引数追加:sPatternID
	Public Shared Function CheckDoubleLinePTMColumn(ByVal sOrgaID As String, ByVal sPatternID As String) As String
		'Web.configのDoubleLinePTMColumn取得
		Dim sPTM As String
		' Returns the script for the first DoubleLinePTMColumn entry whose organisation matches
		' sOrgaID ignoring case and whose pattern equals sPatternID exactly. It returns an empty
		' string when the setting is empty or no entry matches. Entries are separated by '|' and
		' fields by ','. Fields 0 and 1 are organisation and pattern, and the rest are form field
		' names. For example, setting "abc,7,F1,F2,F3" with "ABC" and "7" yields a script over F1
		' to F3.
		sPTM = clsSettingXML._dcXMLValue(ConfigKeys.DoubleLinePTMColumn)
		CheckDoubleLinePTMColumn = ""
		If (sPTM = "") Then
			Exit Function
		End If
		Dim sArray1() As String
		Dim sArray2() As String
		' Default total line limit. A DoubleLineExceptionPTM entry for the same organisation and
		' pattern replaces it with its third field; for example, entry "abc,7,6" raises the limit
		' to 6.
		Dim iMax As Integer = 4
		Dim sPTM2Line As String = clsSettingXML._dcXMLValue(ConfigKeys.DoubleLineExceptionPTM)
		Dim sExceptionPTM() As String = sPTM2Line.Split("|")
		sArray1 = sPTM.Split("|")
		Dim sArray as String()
		For Each s In sArray1
			sArray2 = s.Split(",")
			'LIFEKEN-52 20200704 START '***************************************************************
			'org_cnd,ptn_cndが一致すればOK
			If sArray2(0).ToLower = sOrgaID.ToLower And sArray2(1) = sPatternID Then
				For Each sExcept In sExceptionPTM
					sArray = sExcept.Split(",")
					' The pattern field is read only when the org field matches, because AndAlso
					' short-circuits. The first matching entry sets the limit.
					If sArray(0).ToLower = sOrgaID.ToLower AndAlso sArray(1) = sPatternID Then
						' The third field is converted implicitly to Integer, so a non-numeric
						' value throws InvalidCastException.
						iMax = sArray(2)
						Exit For
					End If
				Next
				' Only the first matching entry is used; later entries with the same organisation
				' and pattern are ignored.
				CheckDoubleLinePTMColumn = ShikakuScript(sArray2, iMax)
				Exit For
			End If
			'LIFEKEN-52 20200704 END '*****************************************************************
		Next
	End Function
	''' <summary>
	''' script返すだけ
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function ShikakuScript(ByRef sColumn() As String, iMax As Integer) As String
		' Builds the JavaScript source of two functions for the form frm: ShikakuSetProc and
		' ShikakuClearProc. Elements from index 2 onward of sColumn name the target text fields.
		' Each target F has a paired select named combo_F_1. sColumn itself is not changed.
		ShikakuScript = ""
		' Highest zero-based field index. Elements 2 to Count-1 give Count-2 fields, so iLine is
		' one less than that. For example, {"abc","7","F1","F2","F3"} has Count 5, three fields
		' and iLine 2, so the generated loops run iFor from 0 to 2.
		Dim iLine As Integer = sColumn.Count - 3
		'個別資格設定2行
		ShikakuScript = ShikakuScript & clsCommon.gTab(1) & "function ShikakuSetProc() {" & vbCrLf
		ShikakuScript = ShikakuScript & clsCommon.gTab(2) & "var sShikaku;" & vbCrLf
		ShikakuScript = ShikakuScript & clsCommon.gTab(2) & "var lLine = 0;" & vbCrLf
		ShikakuScript = ShikakuScript & clsCommon.gTab(2) & "var lLineTotal = 0;" & vbCrLf
		ShikakuScript = ShikakuScript & clsCommon.gTab(2) & "var sMsg;" & vbCrLf
		ShikakuScript = ShikakuScript & clsCommon.gTab(2) & "var lLineCnt = 0;" & vbCrLf
		ShikakuScript = ShikakuScript & clsCommon.gTab(2) & "var lBikoCnt = 0;" & vbCrLf
		' new Array(iLine) only presets a length. The loops assign indexes 0 to iLine, and
		' lLineCnt can later go past iLine, because JavaScript arrays grow on assignment.
		ShikakuScript = ShikakuScript & clsCommon.gTab(2) & "var sLine = new Array(" & iLine & ");" & vbCrLf
		ShikakuScript = ShikakuScript & clsCommon.gTab(2) & "for (iFor = 0; iFor <= " & iLine & "; iFor++) {" & vbCrLf
		ShikakuScript = ShikakuScript & clsCommon.gTab(3) & "sLine[iFor] = '';" & vbCrLf
		ShikakuScript = ShikakuScript & clsCommon.gTab(2) & "}" & vbCrLf
		ShikakuScript = ShikakuScript & clsCommon.gTab(2) & "for (iFor = 0; iFor <= " & iLine & "; iFor++) {" & vbCrLf
		ShikakuScript = ShikakuScript & clsCommon.gTab(3) & "switch (iFor) {" & vbCrLf
		' Emits one case per target field, where case i-2 reads combo_<sColumn(i)>_1. The select's
		' value is expected as '|'-separated parts: id, line count, first line text and second
		' line text.
		For i = 2 To sColumn.Count - 1
			ShikakuScript = ShikakuScript & clsCommon.gTab(4) & "case " & i - 2 & ":" & vbCrLf
			ShikakuScript = ShikakuScript & clsCommon.gTab(5) & "sShikaku = document.frm.combo_" & sColumn(i) & "_1.value.split('|');" & vbCrLf
			ShikakuScript = ShikakuScript & clsCommon.gTab(5) & "break;" & vbCrLf
		Next
		ShikakuScript = ShikakuScript & clsCommon.gTab(4) & "default:" & vbCrLf
		ShikakuScript = ShikakuScript & clsCommon.gTab(3) & "}" & vbCrLf
		' An id of '0' skips the choice. Chosen texts are packed into sLine in selection order,
		' not by field. A line count of 1 takes one slot and 2 takes two consecutive slots. A
		' one-line choice with empty text counts toward lBikoCnt.
		ShikakuScript = ShikakuScript & clsCommon.gTab(3) & "if (sShikaku[0] != '0') { //先頭行（空行）の選択でない" & vbCrLf
		ShikakuScript = ShikakuScript & clsCommon.gTab(4) & "try {" & vbCrLf
		' lLineTotal grows by the parsed count even when it is neither 1 nor 2; in that case no
		' slot is filled. Errors reading missing parts are swallowed by the generated catch.
		ShikakuScript = ShikakuScript & clsCommon.gTab(5) & "lLine = Number(sShikaku[1]);" & vbCrLf
		ShikakuScript = ShikakuScript & clsCommon.gTab(5) & "lLineTotal = lLineTotal + lLine;" & vbCrLf
		ShikakuScript = ShikakuScript & clsCommon.gTab(5) & "if (lLine == 1) {" & vbCrLf
		ShikakuScript = ShikakuScript & clsCommon.gTab(6) & "sLine[lLineCnt] = sShikaku[2];" & vbCrLf
		ShikakuScript = ShikakuScript & clsCommon.gTab(6) & "if (sLine[lLineCnt] == '') { //備考行の場合" & vbCrLf
		ShikakuScript = ShikakuScript & clsCommon.gTab(7) & "lBikoCnt++;" & vbCrLf
		ShikakuScript = ShikakuScript & clsCommon.gTab(6) & "}" & vbCrLf
		ShikakuScript = ShikakuScript & clsCommon.gTab(6) & "lLineCnt++;" & vbCrLf
		ShikakuScript = ShikakuScript & clsCommon.gTab(5) & "} else if (lLine == 2) {" & vbCrLf
		' Example with fields F1 to F3: F1 set to '5|2|A|B', F2 on its blank option and F3 set to
		' '8|1|C|' give sLine A, B, C and lLineTotal 3, so F1, F2 and F3 receive A, B and C.
		ShikakuScript = ShikakuScript & clsCommon.gTab(6) & "sLine[lLineCnt] = sShikaku[2];" & vbCrLf
		ShikakuScript = ShikakuScript & clsCommon.gTab(6) & "lLineCnt++;" & vbCrLf
		ShikakuScript = ShikakuScript & clsCommon.gTab(6) & "sLine[lLineCnt] = sShikaku[3];" & vbCrLf
		ShikakuScript = ShikakuScript & clsCommon.gTab(6) & "lLineCnt++;" & vbCrLf
		ShikakuScript = ShikakuScript & clsCommon.gTab(5) & "}" & vbCrLf
		ShikakuScript = ShikakuScript & clsCommon.gTab(4) & "}" & vbCrLf
		ShikakuScript = ShikakuScript & clsCommon.gTab(4) & "catch (e) {" & vbCrLf
		ShikakuScript = ShikakuScript & clsCommon.gTab(4) & "}" & vbCrLf
		ShikakuScript = ShikakuScript & clsCommon.gTab(3) & "}" & vbCrLf
		ShikakuScript = ShikakuScript & clsCommon.gTab(2) & "}" & vbCrLf
		' Both checks run after every select has been read. More than one empty one-line choice is
		' rejected first, then a total above iMax. Either alert returns false and leaves the text
		' fields untouched.
		ShikakuScript = ShikakuScript & clsCommon.gTab(2) & "if (lBikoCnt > 1) {" & vbCrLf
		ShikakuScript = ShikakuScript & clsCommon.gTab(3) & "sMsg = '(備考指定欄)は１個しか選択出来ません。\n選択し直して下さい。';" & vbCrLf
		ShikakuScript = ShikakuScript & clsCommon.gTab(3) & "alert(sMsg);" & vbCrLf
		ShikakuScript = ShikakuScript & clsCommon.gTab(3) & "return false;" & vbCrLf
		ShikakuScript = ShikakuScript & clsCommon.gTab(2) & "}" & vbCrLf
		' iMax is written into the script as a literal, both in the comparison and in the message.
		' For example, iMax 4 with choices of 2, 2 and 1 lines gives 5 > 4 and an alert.
		ShikakuScript = ShikakuScript & clsCommon.gTab(2) & "if (lLineTotal > " & iMax & ") {" & vbCrLf
		ShikakuScript = ShikakuScript & clsCommon.gTab(3) & "sMsg = '選択されたデータの合計行数「' + lLineTotal + '」が上限の" & iMax & "行を超えています。\n上限を超えないよう選択し直して下さい。';" & vbCrLf
		ShikakuScript = ShikakuScript & clsCommon.gTab(3) & "alert(sMsg);" & vbCrLf
		ShikakuScript = ShikakuScript & clsCommon.gTab(3) & "return false;" & vbCrLf
		ShikakuScript = ShikakuScript & clsCommon.gTab(2) & "} else {" & vbCrLf
		' On success each field takes the sLine slot of its own position. Lines beyond the field
		' count are not written, and fields past the last filled slot get the empty string set by
		' the first loop. This path has no return statement, so the function returns undefined.
		For i = 2 To sColumn.Count - 1
			ShikakuScript = ShikakuScript & clsCommon.gTab(3) & "document.frm." & sColumn(i) & ".value = sLine[" & i - 2 & "];" & vbCrLf
		Next
		ShikakuScript = ShikakuScript & clsCommon.gTab(2) & "}" & vbCrLf
		ShikakuScript = ShikakuScript & clsCommon.gTab(1) & "}" & vbCrLf
		ShikakuScript = ShikakuScript & clsCommon.gTab(1) & "function ShikakuClearProc() {" & vbCrLf
		' ShikakuClearProc resets every select to its first option and empties every target field.
		' Each statement has its own try, so a missing element only skips that one reset.
		For i = 2 To sColumn.Count - 1
			ShikakuScript = ShikakuScript & clsCommon.gTab(2) & "try { document.frm.combo_" & sColumn(i) & "_1.selectedIndex = 0; }catch(e){}" & vbCrLf
			ShikakuScript = ShikakuScript & clsCommon.gTab(2) & "try { document.frm." & sColumn(i) & ".value = ''; }catch(e){}" & vbCrLf
		Next
		ShikakuScript = ShikakuScript & clsCommon.gTab(1) & "}" & vbCrLf
	End Function
#End Region

#Region "DispSet"
	''' <summary>
	''' DispSet
	''' </summary>
	''' <param name="lstMSDDisp"></param>
	''' <param name="sOrgaID"></param>
	''' <remarks></remarks>
	Public Shared Sub DispSet_Dratatia(ByVal lstMSDDisp As List(Of List(Of String)), ByVal sOrgaID As String, ByVal iGaikinFlg As Integer)
		clsLog.Debug("iGaikinFlg=" & iGaikinFlg)
		' Flags 1, 2, 3 and 4 go to their own builders; any other value, including 0, uses
		' DispSet_Dratatia_Naikin. Builders append to lstMSDDisp without clearing it, so rows
		' already present stay ahead of the new ones.
		Select Case iGaikinFlg
			Case 1
				Call DispSet_Dratatia_Gaikin(lstMSDDisp, sOrgaID, iGaikinFlg)
			Case 2
				Call DispSet_Dratatia_Gaikin_MDRT(lstMSDDisp, sOrgaID, iGaikinFlg)
			Case 3
				Call DispSet_Dratatia_Dairiten(lstMSDDisp, sOrgaID, iGaikinFlg)
			Case 4
				Call DispSet_Dratatia_Futo(lstMSDDisp, sOrgaID, iGaikinFlg)
			Case Else
				Call DispSet_Dratatia_Naikin(lstMSDDisp, sOrgaID, iGaikinFlg)
		End Select
	End Sub
#End Region

#Region "DispSet_Dratatia"
	''' <summary>
	''' 20180621
	''' DispSet_Dratatia 内勤者
	''' </summary>
	''' <param name="lstMSDDisp"></param>
	''' <param name="sOrgaID"></param>
	''' <remarks></remarks>
	Private Shared Sub DispSet_Dratatia_Naikin(ByVal lstMSDDisp As List(Of List(Of String)), ByVal sOrgaID As String, ByVal iGaikinFlg As Integer)
		' Each row holds four strings in fixed order: data key, label placeholder, ListFlg mode
		' and htmlPosition alignment. Rows enter lstMSDDisp in the order of the Add calls, so
		' moving a call moves its entry.
		Dim dispLst As List(Of String) = New List(Of String)
		dispLst.Clear()
		dispLst.AddRange({MSD.sSyainNo, "%Order_str_SyainNo%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
		' A copy is added because dispLst is cleared and refilled for the next row. Adding dispLst
		' itself would leave every row pointing at one list holding only the last row's values.
		lstMSDDisp.Add(New List(Of String)(dispLst))

		dispLst.Clear()
		dispLst.AddRange({MSD.sMeishiNo, "%Order_str_MeishiNo%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
		lstMSDDisp.Add(New List(Of String)(dispLst))

		dispLst.Clear()
		dispLst.AddRange({MSD.sNameSei, "%Order_str_Name%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
		lstMSDDisp.Add(New List(Of String)(dispLst))

		dispLst.Clear()
		dispLst.AddRange({"action_change", "%Order_str_Change%", clsCommon.ListFlg.hidden_noAction, clsCommon.htmlPosition.center})
		lstMSDDisp.Add(New List(Of String)(dispLst))

		dispLst.Clear()
		dispLst.AddRange({"lPrintSide", "%Order_str_PrintSide%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.center})
		lstMSDDisp.Add(New List(Of String)(dispLst))

		dispLst.Clear()
		dispLst.AddRange({MSD.lOrderStatus, "%Order_str_Status%", clsCommon.ListFlg.view, clsCommon.htmlPosition.center})
		lstMSDDisp.Add(New List(Of String)(dispLst))

		dispLst.Clear()
		dispLst.AddRange({"action_Preview", "%Order_Button_Preview%", clsCommon.ListFlg.noAction, clsCommon.htmlPosition.center})
		lstMSDDisp.Add(New List(Of String)(dispLst))

		dispLst.Clear()
		dispLst.AddRange({"action_Edit", "%Common_Button_Edit%", clsCommon.ListFlg.hidden_noAction, clsCommon.htmlPosition.center})
		lstMSDDisp.Add(New List(Of String)(dispLst))

		dispLst.Clear()
		dispLst.AddRange({MSD.lMoskmNum, "%Order_str_MoskmNum%", clsCommon.ListFlg.view, clsCommon.htmlPosition.right})
		lstMSDDisp.Add(New List(Of String)(dispLst))

		dispLst.Clear()
		dispLst.AddRange({"action_HaisoType", "%Order_str_HaisoType%", clsCommon.ListFlg.view, clsCommon.htmlPosition.center})
		lstMSDDisp.Add(New List(Of String)(dispLst))
		' The online mode entry is added only when Online is "ON" and Online_OnlineMode is "1".
		' And reads both settings in every case. String.Equals is case-sensitive, so "on" does not
		' enable the entry.
		If clsSettingXML._dcXMLValue(ConfigKeys.Online).Equals("ON") And clsSettingXML._dcXMLValue(ConfigKeys.Online_OnlineMode).Equals("1") Then
			dispLst.Clear()
			dispLst.AddRange({"action_OnlineMode", "%OnlineMode_Title%", clsCommon.ListFlg.view, clsCommon.htmlPosition.center})
			lstMSDDisp.Add(New List(Of String)(dispLst))
		End If
		dispLst.Clear()
		' sBikoHacchu is always the last entry of this list, whether or not the online entry was
		' added.
		dispLst.AddRange({MSD.sBikoHacchu, "%Edit_ListMSD_str_Biko%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
		lstMSDDisp.Add(New List(Of String)(dispLst))
	End Sub
	''' <summary>
	'''　20190603 TKMP2020対応
	''' 金融：金先
	''' </summary>
	''' <param name="lstMSDDisp"></param>
	''' <param name="sOrgaID"></param>
	''' <remarks></remarks>
	Private Shared Sub DispSet_Dratatia_Gaikin(ByVal lstMSDDisp As List(Of List(Of String)), ByVal sOrgaID As String, ByVal iGaikinFlg As Integer)
		' Same row format as the Naikin list, but without the action_change entry, and with
		' lMoskmNum placed after the haiso type and optional online mode entries instead of before
		' them.
		Dim dispLst As List(Of String) = New List(Of String)
		dispLst.Clear()
		dispLst.AddRange({MSD.sSyainNo, "%Order_str_SyainNo%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
		lstMSDDisp.Add(New List(Of String)(dispLst))

		dispLst.Clear()
		dispLst.AddRange({MSD.sMeishiNo, "%Order_str_MeishiNo%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
		lstMSDDisp.Add(New List(Of String)(dispLst))

		dispLst.Clear()
		dispLst.AddRange({MSD.sNameSei, "%Order_str_Name%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
		lstMSDDisp.Add(New List(Of String)(dispLst))

		dispLst.Clear()
		dispLst.AddRange({"lPrintSide", "%Order_str_PrintSide%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.center})
		lstMSDDisp.Add(New List(Of String)(dispLst))

		dispLst.Clear()
		dispLst.AddRange({MSD.lOrderStatus, "%Order_str_Status%", clsCommon.ListFlg.view, clsCommon.htmlPosition.center})
		lstMSDDisp.Add(New List(Of String)(dispLst))

		dispLst.Clear()
		dispLst.AddRange({"action_Preview", "%Order_Button_Preview%", clsCommon.ListFlg.noAction, clsCommon.htmlPosition.center})
		lstMSDDisp.Add(New List(Of String)(dispLst))

		dispLst.Clear()
		dispLst.AddRange({"action_Edit", "%Common_Button_Edit%", clsCommon.ListFlg.hidden_noAction, clsCommon.htmlPosition.center})
		lstMSDDisp.Add(New List(Of String)(dispLst))

		dispLst.Clear()
		dispLst.AddRange({"action_HaisoType", "%Order_str_HaisoType%", clsCommon.ListFlg.view, clsCommon.htmlPosition.center})
		lstMSDDisp.Add(New List(Of String)(dispLst))
		If clsSettingXML._dcXMLValue(ConfigKeys.Online).Equals("ON") And clsSettingXML._dcXMLValue(ConfigKeys.Online_OnlineMode).Equals("1") Then
			dispLst.Clear()
			dispLst.AddRange({"action_OnlineMode", "%OnlineMode_Title%", clsCommon.ListFlg.view, clsCommon.htmlPosition.center})
			lstMSDDisp.Add(New List(Of String)(dispLst))
		End If

		' Appended after the optional online entry, so its index in lstMSDDisp depends on whether
		' that entry was added.
		dispLst.Clear()
		dispLst.AddRange({MSD.lMoskmNum, "%Order_str_MoskmNum%", clsCommon.ListFlg.view, clsCommon.htmlPosition.right})
		lstMSDDisp.Add(New List(Of String)(dispLst))

		dispLst.Clear()
		dispLst.AddRange({MSD.sBikoHacchu, "%Edit_ListMSD_str_Biko%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
		lstMSDDisp.Add(New List(Of String)(dispLst))
	End Sub
	''' <summary>
	''' 20190603 TKMP2020対応
	''' 金融ＭＤＲＴ
	''' </summary>
	''' <param name="lstMSDDisp"></param>
	''' <param name="sOrgaID"></param>
	''' <remarks></remarks>
	Private Shared Sub DispSet_Dratatia_Gaikin_MDRT(ByVal lstMSDDisp As List(Of List(Of String)), ByVal sOrgaID As String, ByVal iGaikinFlg As Integer)
		' Differs from the Gaikin list in two rows. action_lPatternMDRT takes the place of
		' lPrintSide with the same spHidden mode, and sVmail with label %Order_str_Daishi% is
		' inserted just before lMoskmNum.
		Dim dispLst As List(Of String) = New List(Of String)
		dispLst.Clear()
		dispLst.AddRange({MSD.sSyainNo, "%Order_str_SyainNo%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
		lstMSDDisp.Add(New List(Of String)(dispLst))

		dispLst.Clear()
		dispLst.AddRange({MSD.sMeishiNo, "%Order_str_MeishiNo%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
		lstMSDDisp.Add(New List(Of String)(dispLst))

		dispLst.Clear()
		dispLst.AddRange({MSD.sNameSei, "%Order_str_Name%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
		lstMSDDisp.Add(New List(Of String)(dispLst))

		dispLst.Clear()
		dispLst.AddRange({"action_lPatternMDRT", "%Order_str_PatternMDRT%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.center})
		lstMSDDisp.Add(New List(Of String)(dispLst))

		dispLst.Clear()
		dispLst.AddRange({MSD.lOrderStatus, "%Order_str_Status%", clsCommon.ListFlg.view, clsCommon.htmlPosition.center})
		lstMSDDisp.Add(New List(Of String)(dispLst))

		dispLst.Clear()
		dispLst.AddRange({"action_Preview", "%Order_Button_Preview%", clsCommon.ListFlg.noAction, clsCommon.htmlPosition.center})
		lstMSDDisp.Add(New List(Of String)(dispLst))

		dispLst.Clear()
		dispLst.AddRange({"action_Edit", "%Common_Button_Edit%", clsCommon.ListFlg.hidden_noAction, clsCommon.htmlPosition.center})
		lstMSDDisp.Add(New List(Of String)(dispLst))

		dispLst.Clear()
		dispLst.AddRange({"action_HaisoType", "%Order_str_HaisoType%", clsCommon.ListFlg.view, clsCommon.htmlPosition.center})
		lstMSDDisp.Add(New List(Of String)(dispLst))
		If clsSettingXML._dcXMLValue(ConfigKeys.Online).Equals("ON") And clsSettingXML._dcXMLValue(ConfigKeys.Online_OnlineMode).Equals("1") Then
			dispLst.Clear()
			dispLst.AddRange({"action_OnlineMode", "%OnlineMode_Title%", clsCommon.ListFlg.view, clsCommon.htmlPosition.center})
			lstMSDDisp.Add(New List(Of String)(dispLst))
		End If
		dispLst.Clear()
		' Comes after the optional online entry, so its position shifts by one with the Online
		' settings, as does lMoskmNum after it.
		dispLst.AddRange({MSD.sVmail, "%Order_str_Daishi%", clsCommon.ListFlg.view, clsCommon.htmlPosition.center})
		lstMSDDisp.Add(New List(Of String)(dispLst))

		dispLst.Clear()
		dispLst.AddRange({MSD.lMoskmNum, "%Order_str_MoskmNum%", clsCommon.ListFlg.view, clsCommon.htmlPosition.right})
		lstMSDDisp.Add(New List(Of String)(dispLst))

		dispLst.Clear()
		dispLst.AddRange({MSD.sBikoHacchu, "%Edit_ListMSD_str_Biko%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
		lstMSDDisp.Add(New List(Of String)(dispLst))
	End Sub
	''' <summary>
	''' 20190607 TKMP2020対応
	''' DispSet_Dratatia 代理店
	''' </summary>
	''' <param name="lstMSDDisp"></param>
	''' <param name="sOrgaID"></param>
	''' <remarks></remarks>
	Private Shared Sub DispSet_Dratatia_Dairiten(ByVal lstMSDDisp As List(Of List(Of String)), ByVal sOrgaID As String, ByVal iGaikinFlg As Integer)
		' Matches the Naikin list except for an extra spHidden sFree4 entry, labelled
		' %Edit_ListMSD_str_BoshuniCode%, placed between sMeishiNo and sNameSei.
		Dim dispLst As List(Of String) = New List(Of String)
		dispLst.Clear()
		dispLst.AddRange({MSD.sSyainNo, "%Order_str_SyainNo%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
		lstMSDDisp.Add(New List(Of String)(dispLst))

		dispLst.Clear()
		dispLst.AddRange({MSD.sMeishiNo, "%Order_str_MeishiNo%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
		lstMSDDisp.Add(New List(Of String)(dispLst))

		dispLst.Clear()
		dispLst.AddRange({MSD.sFree4, "%Edit_ListMSD_str_BoshuniCode%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
		lstMSDDisp.Add(New List(Of String)(dispLst))

		dispLst.Clear()
		dispLst.AddRange({MSD.sNameSei, "%Order_str_Name%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
		lstMSDDisp.Add(New List(Of String)(dispLst))

		dispLst.Clear()
		dispLst.AddRange({"action_change", "%Order_str_Change%", clsCommon.ListFlg.hidden_noAction, clsCommon.htmlPosition.center})
		lstMSDDisp.Add(New List(Of String)(dispLst))

		dispLst.Clear()
		dispLst.AddRange({"lPrintSide", "%Order_str_PrintSide%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.center})
		lstMSDDisp.Add(New List(Of String)(dispLst))

		dispLst.Clear()
		dispLst.AddRange({MSD.lOrderStatus, "%Order_str_Status%", clsCommon.ListFlg.view, clsCommon.htmlPosition.center})
		lstMSDDisp.Add(New List(Of String)(dispLst))

		dispLst.Clear()
		dispLst.AddRange({"action_Preview", "%Order_Button_Preview%", clsCommon.ListFlg.noAction, clsCommon.htmlPosition.center})
		lstMSDDisp.Add(New List(Of String)(dispLst))

		dispLst.Clear()
		dispLst.AddRange({"action_Edit", "%Common_Button_Edit%", clsCommon.ListFlg.hidden_noAction, clsCommon.htmlPosition.center})
		lstMSDDisp.Add(New List(Of String)(dispLst))

		dispLst.Clear()
		dispLst.AddRange({MSD.lMoskmNum, "%Order_str_MoskmNum%", clsCommon.ListFlg.view, clsCommon.htmlPosition.right})
		lstMSDDisp.Add(New List(Of String)(dispLst))

		dispLst.Clear()
		dispLst.AddRange({"action_HaisoType", "%Order_str_HaisoType%", clsCommon.ListFlg.view, clsCommon.htmlPosition.center})
		lstMSDDisp.Add(New List(Of String)(dispLst))
		If clsSettingXML._dcXMLValue(ConfigKeys.Online).Equals("ON") And clsSettingXML._dcXMLValue(ConfigKeys.Online_OnlineMode).Equals("1") Then
			dispLst.Clear()
			dispLst.AddRange({"action_OnlineMode", "%OnlineMode_Title%", clsCommon.ListFlg.view, clsCommon.htmlPosition.center})
			lstMSDDisp.Add(New List(Of String)(dispLst))
		End If

		dispLst.Clear()
		dispLst.AddRange({MSD.sBikoHacchu, "%Edit_ListMSD_str_Biko%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
		lstMSDDisp.Add(New List(Of String)(dispLst))
	End Sub
	''' <summary>
	''' 20190607 TKMP2020対応
	''' DispSet_Dratatia　付箋のみ
	''' </summary>
	''' <param name="lstMSDDisp"></param>
	''' <param name="sOrgaID"></param>
	''' <remarks></remarks>
	Private Shared Sub DispSet_Dratatia_Futo(ByVal lstMSDDisp As List(Of List(Of String)), ByVal sOrgaID As String, ByVal iGaikinFlg As Integer)
		' Shortest list, with seven entries and no configuration check. It has no staff number,
		' name, print side, haiso type or online mode entries, and it starts with
		' action_PatternName.
		Dim dispLst As List(Of String) = New List(Of String)
		dispLst.Clear()
		dispLst.AddRange({"action_PatternName", "%Order_str_FormNo%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
		lstMSDDisp.Add(New List(Of String)(dispLst))

		dispLst.Clear()
		dispLst.AddRange({"action_change", "%Order_str_Change%", clsCommon.ListFlg.hidden_noAction, clsCommon.htmlPosition.center})
		lstMSDDisp.Add(New List(Of String)(dispLst))

		dispLst.Clear()
		dispLst.AddRange({MSD.lOrderStatus, "%Order_str_Status%", clsCommon.ListFlg.view, clsCommon.htmlPosition.center})
		lstMSDDisp.Add(New List(Of String)(dispLst))

		dispLst.Clear()
		dispLst.AddRange({"action_Preview", "%Order_Button_Preview%", clsCommon.ListFlg.noAction, clsCommon.htmlPosition.center})
		lstMSDDisp.Add(New List(Of String)(dispLst))

		dispLst.Clear()
		dispLst.AddRange({"action_Edit", "%Common_Button_Edit%", clsCommon.ListFlg.hidden_noAction, clsCommon.htmlPosition.center})
		lstMSDDisp.Add(New List(Of String)(dispLst))

		dispLst.Clear()
		dispLst.AddRange({MSD.lMoskmNum, "%Order_str_MoskmNum%", clsCommon.ListFlg.view, clsCommon.htmlPosition.right})
		lstMSDDisp.Add(New List(Of String)(dispLst))

		dispLst.Clear()
		dispLst.AddRange({MSD.sBikoHacchu, "%Edit_ListMSD_str_Biko%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
		lstMSDDisp.Add(New List(Of String)(dispLst))
	End Sub

#End Region

End Class
