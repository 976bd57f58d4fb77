// 引用マスタ(QuotationTable)の一覧と階層: 名刺の編集画面が読む。
// clsCommon.MakeQuotationScript が組織・刷面ごとに下の二つの一覧を埋めて
// js/<組織ID>/<組織ID>_GenkoMaster<刷面>.js に書き出す。
// 各項目: [lID, sType, sDisplay, sText, lParentID, lLevel]
var QuotationMasterData = [
%MASTERDATALIST%
];
// 種別ごとの階層: [[sType, lLevel], ...]
var QuotationTreeLayer = [
%TREELAYER%
];
