// Site master of one organization and print side, written out as <sOrgaID>_KyotenMaster<side>.js by
// clsCommon.MakeKyotenMasterScript when the sites change, for the card input form's site lists
// (select combo_<column>_<level>, onChange OnChangeKyoten, the chosen site's text in ID_<column>).
// Each site: [sID, sType, sDisplay, sText, sParentID, lLevel]
var KyotenMasterList = [
%MASTERDATALIST%
];
// The levels of each tree of sites: [sType, lLevel]
var KyotenMasterTreeLayer = [
%TREELAYER%
];
// The address values of each site: [sID, column, value]
var KyotenMasterAddData = [
%ADDDATA%
];

function KyotenMasterFind(sID) {
	for (var i = 0; i < KyotenMasterList.length; i++) {
		if (KyotenMasterList[i][0] == sID) { return KyotenMasterList[i]; }
	}
	return null;
}

// A site chosen at a level: its text goes into the column, the lists below it offer its children,
// and the form's address fields take the site's address values.
function OnChangeKyoten(sColumn, iLevel) {
	var combo = document.getElementById("combo_" + sColumn + "_" + iLevel);
	var site = KyotenMasterFind(combo.value);
	var hidden = document.getElementById("ID_" + sColumn);
	if (hidden) { hidden.value = site ? site[3] : ""; }
	for (var level = iLevel + 1; document.getElementById("combo_" + sColumn + "_" + level); level++) {
		var lower = document.getElementById("combo_" + sColumn + "_" + level);
		lower.options.length = 1;
		lower.options[0].value = "";
		lower.options[0].text = "";
		if (level == iLevel + 1 && site) {
			for (var i = 0; i < KyotenMasterList.length; i++) {
				if (KyotenMasterList[i][4] == site[0]) { lower.options[lower.options.length] = new Option(KyotenMasterList[i][2], KyotenMasterList[i][0]); }
			}
		}
	}
	if (!site) { return; }
	for (var j = 0; j < KyotenMasterAddData.length; j++) {
		if (KyotenMasterAddData[j][0] == site[0] && document.frm && document.frm.elements[KyotenMasterAddData[j][1]]) {
			document.frm.elements[KyotenMasterAddData[j][1]].value = KyotenMasterAddData[j][2];
		}
	}
}
