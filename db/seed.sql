-- BizCardWEB: the least data to sign in. Loaded after schema.sql.
-- Organization demo (organization password "demo"), administrator admin / Admin1234 (iCompetence 3),
-- employee user01 / User1234 (iCompetence 0).
-- sPassword holds clsCipher_Decording.HashPassword(password, salt) with the row's salt, the form
-- ChangePassword_Register and SendPass compare with; the values were made by running that class.
SET NAMES utf8mb4;

INSERT INTO `OGM` (`sOrgaID`, `sPassword`, `salt`, `sName`, `sEMailForOrder`, `iModeOfRubi`,
  `Password_Length_min`, `Password_Length_max`, `AccountLock_count`, `AccountLock_minutes`,
  `sMenuStringA`, `sInfoStringA`, `sMenuStringB`, `sInfoStringB`, `sMenuStringC`, `sInfoStringC`,
  `sMenuStringD`, `sInfoStringD`, `sMenuStringE`, `sInfoStringE`, `sMenuStringF`, `sInfoStringF`,
  `sMenuStringG`, `sInfoStringG`, `sMenuStringH`, `sInfoStringH`, `sMenuStringI`, `sInfoStringI`,
  `sMenuStringJ`, `sInfoStringJ`, `sMenuStringK`, `sInfoStringK`, `sMenuStringL`, `sInfoStringL`,
  `sMenuStringM`, `sInfoStringM`, `sMenuStringN`, `sInfoStringN`, `sMenuStringO`, `sInfoStringO`)
VALUES ('demo', '96411bd1268ffe5223c70e593265714699fd0c9282d5d9de1efde8a892e8d1e1', 'k7Qm2xPa', 'デモ株式会社', 'order@localhost', 3,
  8, 20, 5, 30,
  '名刺の作成・修正', '名刺データを作成・修正して申請します。', '名刺の注文・承認', '申請された名刺を承認・注文します。',
  '注文履歴', '注文した名刺の履歴を確認します。', '名刺データの削除', '不要になった名刺データを削除します。',
  '社員マスタ', 'ログインする社員を管理します。', 'パターンマスタ', '名刺のパターンを管理します。',
  '商品マスタ', '商品と価格を管理します。', '住所マスタ', '訪問先・住所を管理します。',
  '商品変更', '名刺の商品を一括で変更します。', '期替わり', '期替わりの名刺データを管理します。',
  'パスワード変更', 'ログインパスワードを変更します。', '引用マスタ', '見積・引用項目を管理します。',
  '自動入力マスタ', '注文時の自動入力を管理します。', '拠点マスタ', '拠点を管理します。',
  'オフィスコードマスタ', 'オフィスコードと住所の紐付けを管理します。');

INSERT INTO `ADM` (`sOrgaID`, `sSyainNo`, `sPassword`, `salt`, `iCompetence`, `sBusho`, `sNameSei`, `sNameMei`,
  `sEMail`, `sKanriID`, `sHiKanriID`, `iRecvAplyMail`, `changePass`, `notLogin`, `password_mistake`,
  `accountLock_Time`, `lastLoginDate`, `changePassDate`)
VALUES
  ('demo', 'admin', 'e0bb819fa54aa660f2152ff1953d619339f73340dca9647e06a04397bd2b84cb', 'R4vT9sLe', 3, '総務部', '管理', '花子',
   'admin@localhost', '0', '0', 1, 0, 0, 0, '1990-01-01 00:00:00', '1990-01-01 00:00:00', NOW()),
  ('demo', 'user01', 'c0a9694b5723891f128d3e7a0098065d7fe2279031d26017d9e0df87a1539061', 'W2nH8cJd', 0, '営業部', '社員', '太郎',
   'user01@localhost', '0', '0', 0, 0, 0, 0, '1990-01-01 00:00:00', '1990-01-01 00:00:00', NOW());

-- J24-J31: a manager of demo (iCompetence 2), whom the payment master admits alongside the administrator:
-- kanri01 / Kanri1234 (sPassword made with clsCipher_Decording.HashPassword and the row's salt).
INSERT INTO `ADM` (`sOrgaID`, `sSyainNo`, `sPassword`, `salt`, `iCompetence`, `sBusho`, `sNameSei`, `sNameMei`,
  `sEMail`, `sKanriID`, `sHiKanriID`, `iRecvAplyMail`, `changePass`, `notLogin`, `password_mistake`,
  `accountLock_Time`, `lastLoginDate`, `changePassDate`)
VALUES
  ('demo', 'kanri01', '67ed5692be58249864dc6cff512080e088e3724785c5474dc84e0d2ab32fba10', 'K8mP3qZw', 2, '総務部', '管理', '次郎',
   'kanri01@localhost', '0', '0', 0, 0, 0, 0, '1990-01-01 00:00:00', '1990-01-01 00:00:00', NOW());

-- J29: payment numbers of demo.
INSERT INTO `tblPaymentMaster` (`sOrgaID`, `sID`, `sPaymentNumber`) VALUES
  ('demo', 'P001', 'PAY-1001'),
  ('demo', 'P002', 'PAY-1002');
-- J6: the production side, organization "0" (organization password "Seisaku0"), whose administrator
-- seisaku / Seisaku1234 (iCompetence 3) lands on the master menu (MenuMakeSide.html).
INSERT INTO `OGM` (`sOrgaID`, `sPassword`, `salt`, `sName`, `Password_Length_min`, `Password_Length_max`)
VALUES ('0', '9a1a9aca9ad82f9da674c2834c6bd981caeaa35f0ea051c1e2d16e8e70d42f69', 'Xp3Lk8Qz', '制作サイド', 8, 20);
INSERT INTO `ADM` (`sOrgaID`, `sSyainNo`, `sPassword`, `salt`, `iCompetence`, `sBusho`, `sNameSei`, `sNameMei`,
  `sEMail`, `sKanriID`, `sHiKanriID`, `lastLoginDate`, `changePassDate`)
VALUES ('0', 'seisaku', '7e2386451543d0bfdb5feafce186d05e8300a59a76c9095185b28a83da951ce2', 'Mn5Rt2Wy', 3, '制作部', '制作', '一郎',
  'seisaku@localhost', '0', '0', '1990-01-01 00:00:00', NOW());

-- J3: a user of its own for the password change (demo / pwuser, password Pwchange1, iCompetence 0).
INSERT INTO `ADM` (`sOrgaID`, `sSyainNo`, `sPassword`, `salt`, `iCompetence`, `sBusho`, `sNameSei`, `sNameMei`,
  `sEMail`, `sKanriID`, `sHiKanriID`, `lastLoginDate`, `changePassDate`)
VALUES ('demo', 'pwuser', 'ee5ded87834bec97e413c272388a7cb1d876a4221daa3495f639c2eee16b519e', 'Tg2Yn5Ex', 0, '営業部', '変更', '次郎',
  'pwuser@localhost', '0', '0', '1990-01-01 00:00:00', NOW());

-- J24-J31: organization mst (organization password Mst12345), whose masters these jobs keep apart from demo's
-- (its card input forms are rebuilt when its sites change), with the site, product, item change and period
-- change flags on; its administrator mstadmin / Mstadmin1 (iCompetence 3) and manager mstkanri / Mstkanri1 (2).
INSERT INTO `OGM` (`sOrgaID`, `sPassword`, `salt`, `sName`, `sEMailForOrder`, `iModeOfRubi`,
  `Password_Length_min`, `Password_Length_max`, `AccountLock_count`, `AccountLock_minutes`,
  `iKyotenMasterFlg`, `iProductMasterFlg`, `iItemChangeFlg`, `iKigawariFlg`, `iPatternFlg`,
  `sMenuStringA`, `sMenuStringB`, `sMenuStringC`, `sMenuStringD`, `sMenuStringE`, `sMenuStringF`, `sMenuStringG`,
  `sMenuStringH`, `sMenuStringI`, `sMenuStringJ`, `sMenuStringK`, `sMenuStringL`, `sMenuStringM`, `sMenuStringN`, `sMenuStringO`)
VALUES ('mst', 'fa58c86803349b6a4015e910d0aebb5fd1b8bedef6f707b78b7863d44a879d8f', 'Vq7Bn3Ks', 'マスタ検証株式会社', 'order@localhost', 3,
  8, 20, 5, 30,
  1, 1, 1, 1, 1,
  '名刺の作成・修正', '名刺の注文・承認', '注文履歴', '名刺データの削除', '社員マスタ', 'パターンマスタ', '商品マスタ',
  '住所マスタ', '商品変更', '期替わり', 'パスワード変更', '引用マスタ', '自動入力マスタ', '拠点マスタ', 'オフィスコードマスタ');
INSERT INTO `ADM` (`sOrgaID`, `sSyainNo`, `sPassword`, `salt`, `iCompetence`, `sBusho`, `sNameSei`, `sNameMei`,
  `sEMail`, `sKanriID`, `sHiKanriID`, `lastLoginDate`, `changePassDate`)
VALUES
  ('mst', 'mstadmin', 'a418b2c45846318b60e01149886a476617f4eb962f54c2594a13fca025e2a030', 'Hd4Wz8Rf', 3, '総務部', '検証', '一子',
   'mstadmin@localhost', '0', '0', '1990-01-01 00:00:00', NOW()),
  ('mst', 'mstkanri', 'c7653b421838fbde07db19a84adc5c6edf345cbfbeab4a432304013ff8b7e0e1', 'Jc6Tp2Lm', 2, '総務部', '検証', '二郎',
   'mstkanri@localhost', '0', '0', '1990-01-01 00:00:00', NOW());

-- J26: sites of mst: a department with a section under it (front side), and one on the back side.
INSERT INTO `KyotenMaster` (`sOrgaID`, `sID`, `iSide`, `lSort`, `sParentID`, `lLevel`, `sType`, `sDisplay`, `sText`,
  `sAddressNm1`, `sYubin1`, `sAddressA1`, `sTelA1`) VALUES
  ('mst', 'K01', 0, 1, '', 1, 'sBusyoNm1', '営業本部', '営業本部', '本社', '100-0001', '東京都千代田区1-1', '03-0000-0001'),
  ('mst', 'K02', 0, 2, 'K01', 2, 'sBusyoNm1', '第一営業部', '第一営業部', '', '', '', ''),
  ('mst', 'K03', 1, 1, '', 1, 'sBusyoNm2', '大阪支店', '大阪支店', '大阪', '530-0001', '大阪府大阪市北区1-1', '06-0000-0001');

-- J27: site codes of mst.
INSERT INTO `tblKyoten` (`sOrgaID`, `sKyotenCode`, `sKyotenName`) VALUES
  ('mst', 'T100', '東京本社'),
  ('mst', 'O200', '大阪支店');

-- J30: patterns, box quantities and a product of mst: product MP01 (both sides) offers front pattern 101
-- only and every back pattern, at 1000 yen for 100 cards and 1800 yen for 200.
INSERT INTO `PTM` (`sOrgaID`, `lID`, `iSide`, `lIDSeisaku`, `lSort`, `T`, `F`, `lPatternType`, `dUpdate`) VALUES
  ('mst', 101, 0, 101, 1, '標準A（表）', 'mst_a_omote', 1, '2024-01-01 00:00:00'),
  ('mst', 102, 0, 102, 2, '標準B（表）', 'mst_b_omote', 1, '2024-01-01 00:00:00'),
  ('mst', 201, 1, 201, 3, '標準（裏）', 'mst_ura', 1, '2024-01-01 00:00:00');
INSERT INTO `KGM` (`sOrgaID`, `lHakoNum`, `iSort`) VALUES ('mst', 100, 1), ('mst', 200, 2);
INSERT INTO `tblProduct` (`sOrgaID`, `sProductCode`, `sName`, `lPrintSide`) VALUES ('mst', 'MP01', '名刺両面', 1);
INSERT INTO `tblProductPTM` (`sOrgaID`, `sProductCode`, `lPrintSide`, `lID`) VALUES ('mst', 'MP01', 0, 101);
INSERT INTO `tblPriceTable` (`sOrgaID`, `sProductCode`, `lHakoNum`, `lPrice`) VALUES ('mst', 'MP01', 100, 1000), ('mst', 'MP01', 200, 1800);
