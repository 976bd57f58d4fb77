// 注文入力画面(Edit_InputApply)の請求先ごとの原価コードと請求担当者(SAPユーザー)の欄。
// Seikyu.SAPUserSelectMode が ON で企業の iSeikyu が 1 のとき、Edit_InputApply.make_SAPInputForm がこのファイルを読み込む。

// 請求先の選択欄が変わった行(表示時は全行): 前の請求先で入れた原価コードと請求担当者を消し、
// 請求先が選ばれていれば原価コードの入力と請求担当者の検索ボタン(SAPUserADM_Search)を使えるようにする。
// 原価コードは求める桁数(txtGenkaCodeMax)まで入力できる。表示時は、この後で画面が前の値を入れ直す。
function SeikyuChange(objSeikyu, objGenkaCode, objSeikyuTantoCode, objSeikyuTantoName, objGenkaCodeMax, objSAPButton) {
	if (objSeikyu == null) return;
	var selected = (objSeikyu.value != "");
	objGenkaCode.value = "";
	objGenkaCode.maxLength = parseInt(objGenkaCodeMax.value, 10);
	objGenkaCode.readOnly = !selected;
	objSeikyuTantoCode.value = "";
	objSeikyuTantoName.value = "";
	objSAPButton.disabled = !selected;
}

// 原価コードの入力欄: 半角の英数字と記号のほかは入らない
function InputRejectZenkaku(obj) {
	var value = obj.value.replace(/[^\x20-\x7e]/g, "");
	if (value != obj.value) obj.value = value;
}
