// 代理店マスタ(tblDratatiaAgency)の共通コードで選んだ代理店を名刺編集画面(おもて面)の欄へ写す。
// DratatiaAgencyADM_Import が企業ごとの代理店を switch の case に埋めて、js/<企業ID>/<企業ID>_DratatiaAgency0.js に書き出す。
// 共通コードの欄(Dratatia.DratatiaAgency_ShareCode)は入力のたびに OnChangeShareCode を呼び、
// 代理店の sCol1～sCol6 は設定 DratatiaAgency_Col1～Col6 が名指す欄へ入る(設定のない列と、代理店が0件のときは写さない)。
function setAgencyField(name, value) {
	var f = document.getElementById("ID_" + name);
	if (f) { f.value = value; }
}
function OnChangeShareCode() {
	var code = document.getElementById("ID_%SHARE_CODE%");
	var sCol1 = "", sCol2 = "", sCol3 = "", sCol4 = "", sCol5 = "", sCol6 = "";
	if (!code) { return; }
	switch (code.value) {
%SWITH_LIST%
		default:
			return;
	}
	%COL1_DEL%setAgencyField("%COL1%", sCol1);
	%COL2_DEL%setAgencyField("%COL2%", sCol2);
	%COL3_DEL%setAgencyField("%COL3%", sCol3);
	%COL4_DEL%setAgencyField("%COL4%", sCol4);
	%COL5_DEL%setAgencyField("%COL5%", sCol5);
	%COL6_DEL%setAgencyField("%COL6%", sCol6);
}
