// 配送先マスタの選択欄(selHaiso)で選んだ配送先を注文入力画面の配送先欄へ写す。
// clsWebCommon.create_js_Haiso が企業ごとの配送先を switch の case に埋めて、js/<企業ID>/<企業ID>_Haiso.js に書き出す。
function haisoField(name, index) {
	var f = document.frm[name];
	if (f && f.length != undefined && f.tagName == undefined) { f = f[index]; }
	return f;
}
function setHaisoField(name, index, value, withText) {
	try { haisoField(name, index).value = value; } catch (e) {}
	if (withText) { try { haisoField(name + "_text", index).value = value; } catch (e) {} }
}
function setHaisoValue(index, withText) {
	var sel = haisoField("selHaiso", index);
	var haisoCode = "", haisoName = "", sendName = "", yubin = "", add1 = "", add2 = "", add3 = "", tel = "", haisoType = "";
	switch (sel.value) {
%HAISO_CASE%
	}
	setHaisoField("sHaisoCode", index, haisoCode, withText);
	%HaisoName%setHaisoField("sHaisoName", index, haisoName, withText);
	setHaisoField("sHaisoSendName", index, sendName, withText);
	setHaisoField("sHaisoYubin", index, yubin, withText);
	setHaisoField("sHaisoAdd1", index, add1, withText);
	setHaisoField("sHaisoAdd2", index, add2, withText);
	setHaisoField("sHaisoAdd3", index, add3, withText);
	setHaisoField("sHaisoTel", index, tel, withText);
	return haisoType;
}
// 行ごとの選択欄(Edit_InputApply1)
function HaisoChange(index) {
	var haisoType = setHaisoValue(index, true);
%HaisoType_arr%
}
// 配送先の入力欄を書き換えない選択欄(部署マスタを使う注文入力)
function HaisoChangeNoTextChange() {
	var haisoType = setHaisoValue(0, false);
%HaisoType%
}
