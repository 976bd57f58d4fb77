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

-- Departments of its own for the export and the picker tests.
INSERT INTO `tblBushoMaster` (`sOrgaID`, `sID`, `sOmoteData1`, `sOmoteData2`, `sUpSyainNo`)
VALUES ('demo', '1909', '出力部T19', '千代田区9-9', 'admin'),
  ('demo', '1908', '選択用T19', '横浜市西区5-5', 'admin');

-- An office-code address of its own for the export test (office's employees below link to it).
INSERT INTO `tblADMlinkADR` (`sOrgaID`, `sOfficeCode`, `sAddressNm1`, `sYubin1`, `sAddressA1`)
VALUES ('office', 'T17X', '出力T17', '105-0001', '東京都港区');
-- Card patterns (front std/simple, back std) with their layout files under src/cgi/patternstd/demo/
-- (std_omote carries a contact QR code),
-- and the input form rows the edit page is built from (src/cgi/FGENTPL/Edit_Form_<side>.html;
-- sFree4 is the agency share code, Dratatia.DratatiaAgency_ShareCode).
INSERT INTO `PTM` (`sOrgaID`, `lID`, `iSide`, `lIDSeisaku`, `lSort`, `T`, `F`, `lPatternType`, `dUpdate`, `sQR1`) VALUES
  ('demo', 1, 0, 1, 1, '標準（おもて）', 'std_omote', 1, '2024-01-01 00:00:00', '連絡先'),
  ('demo', 2, 0, 2, 2, 'シンプル（おもて）', 'simple_omote', 1, '2024-01-01 00:00:00', ''),
  ('demo', 3, 1, 3, 3, '標準（うら）', 'std_ura', 1, '2024-01-01 00:00:00', '');

INSERT INTO `MakeInputForm` (`sOrgaID`, `lPrintSide`, `isHidden`, `lID`, `lSort`, `sColumn`, `ItemType`, `InputType`,
  `sViewName`, `dispSize`, `minStrCount`, `iNeed`, `genkoType`) VALUES
  ('demo', 0, 0, 1, 10, 'lPatternID', 5, 2, 'パターン', 0, 0, 0, 5),
  ('demo', 0, 0, 2, 20, 'sKaisyaNm', 0, 2, '会社名', 40, 0, 0, 0),
  ('demo', 0, 0, 3, 30, 'sBusyoNm1', 0, 2, '部署名', 40, 0, 0, 0),
  ('demo', 0, 0, 4, 40, 'sYakuNm1', 0, 2, '役職', 40, 0, 0, 0),
  ('demo', 0, 0, 5, 50, 'Name', 0, 2, '氏名', 20, 0, 1, 0),
  ('demo', 0, 0, 11, 55, 'sGaiji', 3, 2, '外字', 0, 0, 0, 3),
  ('demo', 0, 0, 6, 60, 'Rubi', 2, 2, 'ふりがな', 20, 0, 0, 2),
  ('demo', 0, 0, 7, 70, 'sYubin1', 0, 0, '郵便番号', 8, 0, 0, 0),
  ('demo', 0, 0, 8, 80, 'sAddressA1', 0, 2, '住所', 60, 0, 0, 0),
  ('demo', 0, 0, 9, 90, 'sTelA1', 0, 1, '電話番号', 20, 0, 0, 0),
  ('demo', 0, 0, 10, 100, 'sEmail', 0, 0, 'E-mail', 60, 0, 0, 0),
  ('demo', 0, 0, 12, 110, 'sFree4', 0, 0, '募集人コード', 20, 0, 0, 0),
  ('demo', 1, 0, 1, 10, 'lPatternID', 5, 2, 'パターン', 0, 0, 0, 5),
  ('demo', 1, 0, 2, 20, 'sFree1', 0, 2, 'メッセージ1', 60, 0, 0, 0),
  ('demo', 1, 0, 3, 30, 'sFree2', 0, 2, 'メッセージ2', 60, 0, 0, 0);

-- An approver of demo for applications (demo / kacho01, password Shonin1234, iCompetence 1), and the
-- order quantities (boxes) an order chooses from.
INSERT INTO `ADM` (`sOrgaID`, `sSyainNo`, `sPassword`, `salt`, `iCompetence`, `sBusho`, `sNameSei`, `sNameMei`,
  `sEMail`, `sKanriID`, `sHiKanriID`, `iRecvAplyMail`, `lApproval`, `changePass`, `notLogin`, `password_mistake`,
  `accountLock_Time`, `lastLoginDate`, `changePassDate`)
VALUES
  ('demo', 'kacho01', 'fa51edac9a1116db547a20a3a8dcb67f9652899e596b4383b8a58291582dad92', 'S5pQ7rTz', 1, '営業部', '課長', '一郎',
   'kacho01@localhost', '0', '0', 1, 1, 0, 0, 0, '1990-01-01 00:00:00', '1990-01-01 00:00:00', NOW());
INSERT INTO `KGM` (`sOrgaID`, `lHakoNum`, `iSort`) VALUES ('demo', 1, 1), ('demo', 2, 2), ('demo', 3, 3);
-- Cards to find and edit, the external characters to put into them, and an organization
-- (gaikin, password "demo") whose manager edits employees' cards one after another (continuous edit).
-- Employees yamada01 and yamazaki01 sign in with User1234, gaikin's mgr01 with Admin1234 (same salts
-- and hashes as user01 and admin). yamazaki01's card is the one the external-character test changes.
INSERT INTO `ADM` (`sOrgaID`, `sSyainNo`, `sPassword`, `salt`, `iCompetence`, `sBusho`, `sNameSei`, `sNameMei`,
  `sEMail`, `sKanriID`, `sHiKanriID`, `iRecvAplyMail`, `changePass`, `notLogin`, `password_mistake`,
  `accountLock_Time`, `lastLoginDate`, `changePassDate`)
VALUES
  ('demo', 'yamada01', 'c0a9694b5723891f128d3e7a0098065d7fe2279031d26017d9e0df87a1539061', 'W2nH8cJd', 0, '総務部', '山田', '花子',
   'yamada01@localhost', '0', '0', 0, 0, 0, 0, '1990-01-01 00:00:00', '1990-01-01 00:00:00', NOW()),
  ('demo', 'yamazaki01', 'c0a9694b5723891f128d3e7a0098065d7fe2279031d26017d9e0df87a1539061', 'W2nH8cJd', 0, '開発部', '山崎', '一郎',
   'yamazaki01@localhost', '0', '0', 0, 0, 0, 0, '1990-01-01 00:00:00', '1990-01-01 00:00:00', NOW());

INSERT INTO `MSK` (`sOrgaID`, `sSyainNo`, `sMeishiNo`, `lKigawari`, `lOrderStatus`, `sBusho`, `dSCDAY`) VALUES
  ('demo', 'user01', '1', 0, 0, '営業部', '2024-04-01 09:00:00'),
  ('demo', 'yamada01', '1', 0, 0, '総務部', '2024-04-01 09:00:00'),
  ('demo', 'yamazaki01', '1', 0, 0, '開発部', '2024-04-01 09:00:00');
INSERT INTO `GNK` (`sOrgaID`, `sSyainNo`, `sMeishiNo`, `lPrintSide`, `lKigawari`, `lPatternID`, `sKaisyaNm`, `sBusyoNm1`,
  `sYakuNm1`, `sNameSei`, `sNameMei`, `sRubiSei`, `sRubiMei`, `sEmail`, `sFree1`) VALUES
  ('demo', 'user01', '1', 0, 0, 1, 'デモ株式会社', '営業部', '課長', '社員', '太郎', 'しゃいん', 'たろう', 'user01@localhost', ''),
  ('demo', 'user01', '1', 1, 0, 3, '', '', '', '', '', '', '', '', 'いつもありがとうございます'),
  ('demo', 'yamada01', '1', 0, 0, 1, 'デモ株式会社', '総務部', '主任', '山田', '花子', 'やまだ', 'はなこ', 'yamada01@localhost', ''),
  ('demo', 'yamazaki01', '1', 0, 0, 1, 'デモ株式会社', '開発部', '', '山崎', '一郎', 'やまざき', 'いちろう', 'yamazaki01@localhost', '');
INSERT INTO `ADR` (`sOrgaID`, `sSyainNo`, `sMeishiNo`, `lPrintSide`, `lKigawari`, `sYubin1`, `sAddressA1`, `sTelA1`) VALUES
  ('demo', 'user01', '1', 0, 0, '100-0001', '東京都千代田区千代田1-1', '03-0000-0001'),
  ('demo', 'yamada01', '1', 0, 0, '100-0001', '東京都千代田区千代田1-1', '03-0000-0002'),
  ('demo', 'yamazaki01', '1', 0, 0, '100-0001', '東京都千代田区千代田1-1', '03-0000-0003');

-- External characters of font type 0 (髙 﨑 德 邊 邉); their pictures are src/GaijiImg/0/F0/<code>.jpg.
INSERT INTO `tblGaiji` (`sFontCode`, `sYomi`, `sOyamoji`, `lKakuNum`, `lGaijiType`, `sConvFontCode`) VALUES
  ('F040', 'たか', '高', 10, 0, 'F040'),
  ('F041', 'さき', '崎', 11, 0, 'F041'),
  ('F042', 'とく', '徳', 15, 0, 'F042'),
  ('F043', 'なべ', '辺', 19, 0, 'F043'),
  ('F044', 'なべ', '辺', 17, 0, 'F044');

INSERT INTO `OGM` (`sOrgaID`, `sPassword`, `salt`, `sName`, `sEMailForOrder`, `iModeOfRubi`,
  `Password_Length_min`, `Password_Length_max`, `AccountLock_count`, `AccountLock_minutes`,
  `sMenuStringA`, `sInfoStringA`, `lEditChangeSyain`, `iGaikinFlg`)
VALUES ('gaikin', '96411bd1268ffe5223c70e593265714699fd0c9282d5d9de1efde8a892e8d1e1', 'k7Qm2xPa', '外勤デモ株式会社', 'order@localhost', 3,
  8, 20, 5, 30, '名刺の作成・修正', '名刺データを作成・修正して申請します。', 1, 1);
INSERT INTO `ADM` (`sOrgaID`, `sSyainNo`, `sPassword`, `salt`, `iCompetence`, `sBusho`, `sNameSei`, `sNameMei`,
  `sEMail`, `sKanriID`, `sHiKanriID`, `iRecvAplyMail`, `changePass`, `notLogin`, `password_mistake`,
  `accountLock_Time`, `lastLoginDate`, `changePassDate`)
VALUES
  ('gaikin', 'mgr01', 'e0bb819fa54aa660f2152ff1953d619339f73340dca9647e06a04397bd2b84cb', 'R4vT9sLe', 3, '管理部', '外勤', '管理',
   'mgr01@localhost', '0', '0', 0, 0, 0, 0, '1990-01-01 00:00:00', '1990-01-01 00:00:00', NOW()),
  ('gaikin', 'g001', 'c0a9694b5723891f128d3e7a0098065d7fe2279031d26017d9e0df87a1539061', 'W2nH8cJd', 0, '東京支社', '佐藤', '次郎',
   'g001@localhost', '0', '0', 0, 0, 0, 0, '1990-01-01 00:00:00', '1990-01-01 00:00:00', NOW()),
  ('gaikin', 'g002', 'c0a9694b5723891f128d3e7a0098065d7fe2279031d26017d9e0df87a1539061', 'W2nH8cJd', 0, '大阪支社', '鈴木', '三郎',
   'g002@localhost', '0', '0', 0, 0, 0, 0, '1990-01-01 00:00:00', '1990-01-01 00:00:00', NOW());
INSERT INTO `MSK` (`sOrgaID`, `sSyainNo`, `sMeishiNo`, `lKigawari`, `lOrderStatus`, `sBusho`, `dSCDAY`) VALUES
  ('gaikin', 'g001', '1', 0, 0, '東京支社', '2024-04-01 09:00:00'),
  ('gaikin', 'g002', '1', 0, 0, '大阪支社', '2024-04-01 09:00:00');
INSERT INTO `GNK` (`sOrgaID`, `sSyainNo`, `sMeishiNo`, `lPrintSide`, `lKigawari`, `lPatternID`, `sKaisyaNm`, `sBusyoNm1`,
  `sNameSei`, `sNameMei`) VALUES
  ('gaikin', 'g001', '1', 0, 0, 1, '外勤デモ株式会社', '東京支社', '佐藤', '次郎'),
  ('gaikin', 'g002', '1', 0, 0, 1, '外勤デモ株式会社', '大阪支社', '鈴木', '三郎');
-- gaikin's front pattern (layout src/cgi/patternstd/gaikin/std_omote.lof) and the input form rows of its edit page.
INSERT INTO `PTM` (`sOrgaID`, `lID`, `iSide`, `lIDSeisaku`, `lSort`, `T`, `F`, `lPatternType`, `dUpdate`) VALUES
  ('gaikin', 1, 0, 1, 1, '標準（おもて）', 'std_omote', 1, '2024-01-01 00:00:00');
INSERT INTO `MakeInputForm` (`sOrgaID`, `lPrintSide`, `isHidden`, `lID`, `lSort`, `sColumn`, `ItemType`, `InputType`,
  `sViewName`, `dispSize`, `minStrCount`, `iNeed`, `genkoType`) VALUES
  ('gaikin', 0, 0, 1, 1, 'lPatternID', 5, 2, 'パターン', 0, 0, 0, 5),
  ('gaikin', 0, 0, 2, 2, 'sKaisyaNm', 0, 2, '会社名', 40, 0, 0, 0),
  ('gaikin', 0, 0, 3, 3, 'sBusyoNm1', 0, 2, '部署名', 40, 0, 0, 0),
  ('gaikin', 0, 0, 4, 4, 'Name', 0, 2, '氏名', 20, 0, 1, 0);
-- mgr01 has already edited g001's card in this round of continuous editing.
INSERT INTO `tblEditChangeSyainList` (`sOrgaID`, `sSyainNo`, `lNo`, `sEdit_OrgaID`, `sEdit_SyainNo`, `sEdit_MeishiNo`) VALUES
  ('gaikin', 'mgr01', 1, 'gaikin', 'g001', '1');
-- The production side, organization "0" (organization password "Seisaku0"), whose administrator
-- seisaku / Seisaku1234 (iCompetence 3) lands on the master menu (MenuMakeSide.html).
INSERT INTO `OGM` (`sOrgaID`, `sPassword`, `salt`, `sName`, `Password_Length_min`, `Password_Length_max`)
VALUES ('0', '9a1a9aca9ad82f9da674c2834c6bd981caeaa35f0ea051c1e2d16e8e70d42f69', 'Xp3Lk8Qz', '制作サイド', 8, 20);
INSERT INTO `ADM` (`sOrgaID`, `sSyainNo`, `sPassword`, `salt`, `iCompetence`, `sBusho`, `sNameSei`, `sNameMei`,
  `sEMail`, `sKanriID`, `sHiKanriID`, `lastLoginDate`, `changePassDate`)
VALUES ('0', 'seisaku', '7e2386451543d0bfdb5feafce186d05e8300a59a76c9095185b28a83da951ce2', 'Mn5Rt2Wy', 3, '制作部', '制作', '一郎',
  'seisaku@localhost', '0', '0', '1990-01-01 00:00:00', NOW());

-- A user of its own for the password change (demo / pwuser, password Pwchange1, iCompetence 0).
INSERT INTO `ADM` (`sOrgaID`, `sSyainNo`, `sPassword`, `salt`, `iCompetence`, `sBusho`, `sNameSei`, `sNameMei`,
  `sEMail`, `sKanriID`, `sHiKanriID`, `lastLoginDate`, `changePassDate`)
VALUES ('demo', 'pwuser', 'ee5ded87834bec97e413c272388a7cb1d876a4221daa3495f639c2eee16b519e', 'Tg2Yn5Ex', 0, '営業部', '変更', '次郎',
  'pwuser@localhost', '0', '0', '1990-01-01 00:00:00', NOW());

-- An organization with the account lock on (3 wrong passwords lock an employee for 30 minutes)
-- and a password limit of 90 days (organization password "demo"): lock01 / User1234 for the lock, and
-- old01 / User1234, whose password was last changed in 2020.
INSERT INTO `OGM` (`sOrgaID`, `sPassword`, `salt`, `sName`, `Password_Length_min`, `Password_Length_max`,
  `Password_Limit_Date`, `AccountLock`, `AccountLock_count`, `AccountLock_minutes`, `sMenuStringA`, `sMenuStringC`, `sMenuStringK`)
VALUES ('acclock', '96411bd1268ffe5223c70e593265714699fd0c9282d5d9de1efde8a892e8d1e1', 'k7Qm2xPa', 'ロック株式会社', 8, 20, 90, 1, 3, 30,
  '名刺の作成・修正', '注文履歴', 'パスワード変更');
INSERT INTO `ADM` (`sOrgaID`, `sSyainNo`, `sPassword`, `salt`, `iCompetence`, `sBusho`, `sNameSei`, `sNameMei`,
  `sEMail`, `sKanriID`, `sHiKanriID`, `changePassDate`)
VALUES
  ('acclock', 'lock01', 'c0a9694b5723891f128d3e7a0098065d7fe2279031d26017d9e0df87a1539061', 'W2nH8cJd', 0, '営業部', '施錠', '一郎',
   'lock01@localhost', '0', '0', NOW()),
  ('acclock', 'old01', 'c0a9694b5723891f128d3e7a0098065d7fe2279031d26017d9e0df87a1539061', 'W2nH8cJd', 0, '営業部', '期限', '二郎',
   'old01@localhost', '0', '0', '2020-01-01 00:00:00');
-- stop01 / User1234, whom the users master marks ログイン不可 (notLogin).
INSERT INTO `ADM` (`sOrgaID`, `sSyainNo`, `sPassword`, `salt`, `iCompetence`, `sNameSei`, `sNameMei`, `sEMail`,
  `sKanriID`, `sHiKanriID`, `changePassDate`, `notLogin`)
VALUES ('acclock', 'stop01', 'c0a9694b5723891f128d3e7a0098065d7fe2279031d26017d9e0df87a1539061', 'W2nH8cJd', 0, '停止', '三郎',
  'stop01@localhost', '0', '0', NOW(), 1);

-- The organization that Authentication.aspx signs directory users into (web.config OrgaID / OrgaPass
-- "LdapOrga1"), and its employee ldapuser (web.config SyainPass "LdapSyain1"), who is uid=ldapuser in the
-- test directory (db/directory.ldif).
INSERT INTO `OGM` (`sOrgaID`, `sPassword`, `salt`, `sName`, `Password_Length_min`, `Password_Length_max`,
  `sMenuStringA`, `sMenuStringC`, `sMenuStringK`)
VALUES ('ldap', '745676db3f7504c2324dc265b12890b39972451571b0267e9ff58ebc5e10041f', 'Qa7Zc4Vb', 'ディレクトリ株式会社', 8, 20,
  '名刺の作成・修正', '注文履歴', 'パスワード変更');
INSERT INTO `ADM` (`sOrgaID`, `sSyainNo`, `sPassword`, `salt`, `iCompetence`, `sBusho`, `sNameSei`, `sNameMei`,
  `sEMail`, `sKanriID`, `sHiKanriID`, `lastLoginDate`, `changePassDate`)
VALUES ('ldap', 'ldapuser', 'c4b7c4f29d1c3a004c4c2698a79c285fc7e80b22bc93d840969092aea5bc47a3', 'Hj6Kd9Ps', 0, '', 'ディレクトリ', '利用者',
  'ldapuser@localhost', '0', '0', '1990-01-01 00:00:00', NOW());

-- An organization under maintenance (iMaintenanceFlg 1; organization password Mente1234) and its
-- employee m01 / Mente5678, whom every signed-in page sends to the maintenance notice.
INSERT INTO `OGM` (`sOrgaID`, `sPassword`, `salt`, `sName`, `iMaintenanceFlg`, `Password_Length_min`, `Password_Length_max`)
VALUES ('mente', '6f1631589afd7b32c8344e2ea4cf85bf4998e331458e22ec5367df3d1ae51228', 'Rb8Nw3Kc', 'メンテナンス株式会社', 1, 8, 20);
INSERT INTO `ADM` (`sOrgaID`, `sSyainNo`, `sPassword`, `salt`, `iCompetence`, `sBusho`, `sNameSei`, `sNameMei`,
  `sEMail`, `sKanriID`, `sHiKanriID`, `lastLoginDate`, `changePassDate`)
VALUES ('mente', 'm01', '91497b7594d8aa588257296fcf513aefe39d66964a2a09ccb8fadefdc713e13f', 'Fs4Jm7Ud', 0, '', 'メンテ', '太郎',
  'm01@localhost', '0', '0', '1990-01-01 00:00:00', NOW());

-- An external character of its own for the export test.
INSERT INTO `tblGaiji` (`lID`, `sFontCode`, `sYomi`, `sOyamoji`, `lKakuNum`, `lGaijiType`, `sConvFontCode`)
VALUES (900, '', 'しゅつ', '出', 5, 1, 'E900');

-- A delivery address of demo of its own for the export test.
INSERT INTO `tblHaiso` (`sOrgaID`, `sHaisoCode`, `sHaisoName`, `sAdd1`, `lSort`)
VALUES ('demo', 'T22X', '出力倉庫T22', '港区9-9', 9);
-- Users of demo that the users-master tests edit, delete and delete-import (password T13pass01).
INSERT INTO `ADM` (`sOrgaID`, `sSyainNo`, `sPassword`, `salt`, `iCompetence`, `sBusho`, `sNameSei`, `sNameMei`,
  `sEMail`, `sKanriID`, `sHiKanriID`, `lastLoginDate`, `changePassDate`)
VALUES
  ('demo', 't13edit', 'd8c9a064f643bac33e3f630da349c32235948a47c96bf76f854b9271f6283b88', 'Tk3Lm9Qa', 0, '営業部', '編集', '前',
   't13edit@localhost', 'K13', '0', '1990-01-01 00:00:00', NOW()),
  ('demo', 't13del', 'd8c9a064f643bac33e3f630da349c32235948a47c96bf76f854b9271f6283b88', 'Tk3Lm9Qa', 0, '営業部', '削除', '予定',
   't13del@localhost', 'K13', '0', '1990-01-01 00:00:00', NOW()),
  ('demo', 't13delimp', 'd8c9a064f643bac33e3f630da349c32235948a47c96bf76f854b9271f6283b88', 'Tk3Lm9Qa', 0, '営業部', '一括', '削除',
   't13delimp@localhost', 'K13', '0', '1990-01-01 00:00:00', NOW());

-- An organization of its own for the card data tests (w6msd, organization password W6msd123), its
-- administrator w6admin / W6Admin12 (iCompetence 3) and a front pattern (layout src/cgi/patternstd/w6msd/w6_omote.lof).
INSERT INTO `OGM` (`sOrgaID`, `sPassword`, `salt`, `sName`, `sEMailForOrder`, `Password_Length_min`, `Password_Length_max`)
VALUES ('w6msd', '30f873b051b93d348643da14be0c6d6a53492aa5058aa028845a0cdd9946c456', 'Q7wE3rTy', 'カードデータ検証', 'order@localhost', 8, 20);
INSERT INTO `ADM` (`sOrgaID`, `sSyainNo`, `sPassword`, `salt`, `iCompetence`, `sBusho`, `sNameSei`, `sNameMei`,
  `sEMail`, `sKanriID`, `sHiKanriID`, `lastLoginDate`, `changePassDate`)
VALUES ('w6msd', 'w6admin', 'ea4a73113ca99df381771c23d8ff4abf80a464227f322f337a9056419646abe8', 'Zx8Cv2Bn', 3, '管理部', '検証', '管理',
  'w6admin@localhost', '0', '0', '1990-01-01 00:00:00', NOW());
INSERT INTO `PTM` (`sOrgaID`, `lID`, `iSide`, `lIDSeisaku`, `lSort`, `T`, `F`, `lPatternType`, `dUpdate`)
VALUES ('w6msd', 1, 0, 1, 1, '検証（おもて）', 'w6_omote', 1, '2024-01-01 00:00:00');
-- A visit destination of its own for the export test.
INSERT INTO `tblAddMaster` (`sOrgaID`, `sOfficeID`, `sOfficeName`, `lPrintSide`, `lSort`, `sAddressNm1`, `lType`)
VALUES ('demo', 'T16X', '出力用T16', 0, 0, '東京都港区', 1);

-- An automatic input rule of its own for the export test.
INSERT INTO `tblAutoInsert` (`sOrgaID`, `lNo`, `lMode`, `sDBName`, `sBeforeConvert`, `sUpdateDBName`, `sAfterConvert`)
VALUES ('demo', 800, 1, 'sBusyoNm1', '出力T18', 'sYakuNm1', '出力担当T18');

-- A manager of demo (iCompetence 2, the competence the logo selection permission pages let in),
-- ppuser / Parts1234, and one permission row that the list and export show.
INSERT INTO `ADM` (`sOrgaID`, `sSyainNo`, `sPassword`, `salt`, `iCompetence`, `sBusho`, `sNameSei`, `sNameMei`,
  `sEMail`, `sKanriID`, `sHiKanriID`, `lastLoginDate`, `changePassDate`)
VALUES ('demo', 'ppuser', 'daef26be744c9f57e94e0a03648cceda0102b66cc729a792ac3c510196db086a', 'Pp4Kd8Wq', 2, '総務部', '部品', '管理',
  'ppuser@localhost', '0', '0', '1990-01-01 00:00:00', NOW());
INSERT INTO `tblSelPrtPermission` (`sOrgaID`, `sPartsID`, `sKyotenCode`, `sFile`)
VALUES ('demo', 'P35X', 'K35X', 'logo_x.png');

-- The notice that LoginInfo_Edit edits (row 1) and writes to cgi/html/Login_Info.htm for the sign-in pages.
INSERT INTO `tblOshirase` (`lID`, `lMode`, `sInfo`) VALUES (1, 0, 'システムからのお知らせはありません。');

-- Two organizations of their own for the quotation master tests, each with an administrator
-- (iCompetence 3): q32 (items registered through the pages, starting from none) and q32x (export and
-- import, with one item that the export finds); organization password Quot3232, q32admin / Quot1234.
INSERT INTO `OGM` (`sOrgaID`, `sPassword`, `salt`, `sName`, `Password_Length_min`, `Password_Length_max`,
  `sMenuStringL`, `sInfoStringL`)
VALUES ('q32', 'e7fafa1b766ddf8766194f9c0051d9ae9923739b0206a09171f91e2e39ef079e', 'Qt3Rg5Lm', '引用試験株式会社', 8, 20,
  '引用マスタ', '見積・引用項目を管理します。'),
  ('q32x', 'e7fafa1b766ddf8766194f9c0051d9ae9923739b0206a09171f91e2e39ef079e', 'Qt3Rg5Lm', '引用取込試験株式会社', 8, 20,
  '引用マスタ', '見積・引用項目を管理します。');
INSERT INTO `ADM` (`sOrgaID`, `sSyainNo`, `sPassword`, `salt`, `iCompetence`, `sBusho`, `sNameSei`, `sNameMei`,
  `sEMail`, `sKanriID`, `sHiKanriID`, `lastLoginDate`, `changePassDate`)
VALUES ('q32', 'q32admin', '0d60530b6a682558f59ec5082fca43eee7b3022f78cdfe41717d4c7d9014b9fa', 'Qa8Wn2Zs', 3, '総務部', '引用', '管理',
  'q32admin@localhost', '0', '0', '1990-01-01 00:00:00', NOW()),
  ('q32x', 'q32admin', '0d60530b6a682558f59ec5082fca43eee7b3022f78cdfe41717d4c7d9014b9fa', 'Qa8Wn2Zs', 3, '総務部', '引用', '取込',
  'q32admin@localhost', '0', '0', '1990-01-01 00:00:00', NOW());
INSERT INTO `QuotationTable` (`sOrgaID`, `lID`, `iSide`, `lSort`, `lParentID`, `lLevel`, `sType`, `sDisplay`, `sText`)
VALUES ('q32x', 500, 1, 9, 0, 1, 'sSikakuNm2', '出力T32', '出力用T32');

-- The billing code of demo that the SAP users' corporate code T33法人A names, and a SAP user that the
-- export finds.
INSERT INTO `tblSeikyu` (`sOrgaID`, `sSeikyuCode`, `sSeikyuName`, `lSort`) VALUES ('demo', 'S33', 'T33法人A', 0);
INSERT INTO `tblSAPUser` (`sOrgaID`, `sCorporateCode`, `sSeikyuCode`, `sSyainNo`, `sName`)
VALUES ('demo', 'T33出力', '', 'U33X', '出力T33');

-- A billing code of demo that the export finds.
INSERT INTO `tblSeikyu` (`sOrgaID`, `sSeikyuCode`, `sSeikyuName`, `lSort`) VALUES ('demo', 'S34X', '出力T34', 9);
-- An employee of demo whose cards the edit tests make (demo / edit01, password User1234: user01's hash and salt).
INSERT INTO `ADM` (`sOrgaID`, `sSyainNo`, `sPassword`, `salt`, `iCompetence`, `sBusho`, `sNameSei`, `sNameMei`,
  `sEMail`, `sKanriID`, `sHiKanriID`, `iRecvAplyMail`, `changePass`, `notLogin`, `password_mistake`,
  `accountLock_Time`, `lastLoginDate`, `changePassDate`)
VALUES
  ('demo', 'edit01', 'c0a9694b5723891f128d3e7a0098065d7fe2279031d26017d9e0df87a1539061', 'W2nH8cJd', 0, '企画部', '編集', '次郎',
   'edit01@localhost', '0', '0', 0, 0, 0, 0, '1990-01-01 00:00:00', '1990-01-01 00:00:00', NOW());

-- An organization of its own, hanbai (organization password "demo": demo's hash and salt),
-- whose approvers approve, reject and cancel pending orders and whose order history is searched and
-- exported. Approvers boss01 (group K1) and boss02 (group K2, the tests' group) and the administrator
-- hadmin sign in with Admin1234, employees with User1234 (admin's and user01's hashes and salts); the
-- production side's seisaku05 (organization "0", organization password Seisaku0) with Seisaku1234
-- (seisaku's hash and salt). Pending cards are MSK rows with
-- lOrderStatus 1 and an applicant (sShinseiSyainNo); lOrderStatus 0 is a draft. Order history rows
-- (RRK_EX) carry lState 0 (not yet printed), 3 (ordered) or 6 (delivered).
INSERT INTO `OGM` (`sOrgaID`, `sPassword`, `salt`, `sName`, `sEMailForOrder`, `iModeOfRubi`,
  `Password_Length_min`, `Password_Length_max`, `AccountLock_count`, `AccountLock_minutes`,
  `sMenuStringA`, `sInfoStringA`, `sMenuStringB`, `sInfoStringB`, `sMenuStringC`, `sInfoStringC`)
VALUES ('hanbai', '96411bd1268ffe5223c70e593265714699fd0c9282d5d9de1efde8a892e8d1e1', 'k7Qm2xPa', '販売株式会社', 'order-hanbai@localhost', 3,
  8, 20, 5, 30,
  '名刺の作成・修正', '名刺データを作成・修正して申請します。', '名刺の注文・承認', '申請された名刺を承認・注文します。',
  '注文履歴', '注文した名刺の履歴を確認します。');

INSERT INTO `ADM` (`sOrgaID`, `sSyainNo`, `sPassword`, `salt`, `iCompetence`, `sBusho`, `sNameSei`, `sNameMei`,
  `sEMail`, `sKanriID`, `sHiKanriID`, `iRecvAplyMail`, `changePass`, `notLogin`, `password_mistake`,
  `accountLock_Time`, `lastLoginDate`, `changePassDate`)
VALUES
  ('hanbai', 'hadmin', 'e0bb819fa54aa660f2152ff1953d619339f73340dca9647e06a04397bd2b84cb', 'R4vT9sLe', 3, '総務部', '販売', '管理者',
   'hadmin@localhost', '0', '0', 1, 0, 0, 0, '1990-01-01 00:00:00', '1990-01-01 00:00:00', NOW()),
  ('hanbai', 'boss01', 'e0bb819fa54aa660f2152ff1953d619339f73340dca9647e06a04397bd2b84cb', 'R4vT9sLe', 1, '営業一課', '上田', '課長',
   'boss01@localhost', 'K1', 'K1', 1, 0, 0, 0, '1990-01-01 00:00:00', '1990-01-01 00:00:00', NOW()),
  ('hanbai', 'sato01', 'c0a9694b5723891f128d3e7a0098065d7fe2279031d26017d9e0df87a1539061', 'W2nH8cJd', 0, '営業一課', '佐藤', '一郎',
   'sato01@localhost', '', 'K1', 1, 0, 0, 0, '1990-01-01 00:00:00', '1990-01-01 00:00:00', NOW()),
  ('hanbai', 'suzuki01', 'c0a9694b5723891f128d3e7a0098065d7fe2279031d26017d9e0df87a1539061', 'W2nH8cJd', 0, '営業一課', '鈴木', '花子',
   'suzuki01@localhost', '', 'K1', 1, 0, 0, 0, '1990-01-01 00:00:00', '1990-01-01 00:00:00', NOW()),
  ('hanbai', 'boss02', 'e0bb819fa54aa660f2152ff1953d619339f73340dca9647e06a04397bd2b84cb', 'R4vT9sLe', 1, '営業二課', '大野', '部長',
   'boss02@localhost', 'K2', 'K2', 1, 0, 0, 0, '1990-01-01 00:00:00', '1990-01-01 00:00:00', NOW()),
  ('hanbai', 'tanaka01', 'c0a9694b5723891f128d3e7a0098065d7fe2279031d26017d9e0df87a1539061', 'W2nH8cJd', 0, '営業二課', '田中', '次郎',
   'tanaka01@localhost', '', 'K2', 1, 0, 0, 0, '1990-01-01 00:00:00', '1990-01-01 00:00:00', NOW()),
  ('hanbai', 'ito01', 'c0a9694b5723891f128d3e7a0098065d7fe2279031d26017d9e0df87a1539061', 'W2nH8cJd', 0, '営業二課', '伊藤', '三郎',
   'ito01@localhost', '', 'K2', 1, 0, 0, 0, '1990-01-01 00:00:00', '1990-01-01 00:00:00', NOW());

INSERT INTO `ADM` (`sOrgaID`, `sSyainNo`, `sPassword`, `salt`, `iCompetence`, `sBusho`, `sNameSei`, `sNameMei`,
  `sEMail`, `sKanriID`, `sHiKanriID`, `lastLoginDate`, `changePassDate`)
VALUES ('0', 'seisaku05', '7e2386451543d0bfdb5feafce186d05e8300a59a76c9095185b28a83da951ce2', 'Mn5Rt2Wy', 3, '制作部', '制作', '五郎',
  'seisaku05@localhost', '0', '0', '1990-01-01 00:00:00', NOW());

INSERT INTO `PTM` (`sOrgaID`, `lID`, `iSide`, `lIDSeisaku`, `lSort`, `T`, `F`, `lPatternType`, `dUpdate`) VALUES
  ('hanbai', 1, 0, 101, 1, '販売標準（おもて）', 'hanbai_omote', 1, '2024-01-01 00:00:00'),
  ('hanbai', 2, 1, 102, 2, '販売標準（うら）', 'hanbai_ura', 1, '2024-01-01 00:00:00');

INSERT INTO `MSK` (`sOrgaID`, `sSyainNo`, `sMeishiNo`, `lKigawari`, `lOrderStatus`, `lMoskmNum`, `lPAPR_MODE`, `sBusho`,
  `sBikoHacchu`, `sShinseiSyainNo`, `dShinseiDate`, `dSCDAY`, `dMoskmDate`) VALUES
  ('hanbai', 'sato01', '1', 0, 1, 100, 0, '営業一課', '至急', 'sato01', '2024-05-01 10:00:00', '2024-04-30 09:00:00', '1900-01-01 00:00:00'),
  ('hanbai', 'sato01', '2', 0, 1, 200, 0, '営業一課', '', 'sato01', '2024-05-02 10:00:00', '2024-05-02 09:00:00', '2024-03-01 10:00:00'),
  ('hanbai', 'suzuki01', '1', 0, 1, 100, 1, '営業一課', '', 'suzuki01', '2024-05-03 10:00:00', '2024-05-03 09:00:00', '1900-01-01 00:00:00'),
  ('hanbai', 'suzuki01', '2', 0, 0, 0, 0, '営業一課', '', '', '1900-01-01 00:00:00', '2024-05-03 09:00:00', '1900-01-01 00:00:00'),
  ('hanbai', 'tanaka01', '1', 0, 1, 100, 0, '営業二課', '', 'tanaka01', '2024-05-04 10:00:00', '2024-05-04 09:00:00', '1900-01-01 00:00:00'),
  ('hanbai', 'tanaka01', '2', 0, 1, 100, 0, '営業二課', '', 'tanaka01', '2024-05-04 11:00:00', '2024-05-04 09:00:00', '1900-01-01 00:00:00'),
  ('hanbai', 'ito01', '1', 0, 1, 100, 0, '営業二課', '', 'ito01', '2024-05-05 10:00:00', '2024-05-05 09:00:00', '1900-01-01 00:00:00');
INSERT INTO `GNK` (`sOrgaID`, `sSyainNo`, `sMeishiNo`, `lPrintSide`, `lKigawari`, `lPatternID`, `sKaisyaNm`, `sBusyoNm1`,
  `sYakuNm1`, `sNameSei`, `sNameMei`, `sRubiSei`, `sRubiMei`, `sEmail`, `sFree1`) VALUES
  ('hanbai', 'sato01', '1', 0, 0, 1, '販売株式会社', '営業一課', '主任', '佐藤', '一郎', 'さとう', 'いちろう', 'sato01@localhost', ''),
  ('hanbai', 'sato01', '2', 0, 0, 1, '販売株式会社', '営業一課', '係長', '佐藤', '一郎', 'さとう', 'いちろう', 'sato01@localhost', ''),
  ('hanbai', 'suzuki01', '1', 0, 0, 1, '販売株式会社', '営業一課', '', '鈴木', '花子', 'すずき', 'はなこ', 'suzuki01@localhost', ''),
  ('hanbai', 'suzuki01', '1', 1, 0, 2, '', '', '', '', '', '', '', '', 'いつもありがとうございます'),
  ('hanbai', 'suzuki01', '2', 0, 0, 1, '販売株式会社', '営業一課', '', '鈴木', '花子', 'すずき', 'はなこ', 'suzuki01@localhost', ''),
  ('hanbai', 'tanaka01', '1', 0, 0, 1, '販売株式会社', '営業二課', '', '田中', '次郎', 'たなか', 'じろう', 'tanaka01@localhost', ''),
  ('hanbai', 'tanaka01', '2', 0, 0, 1, '販売株式会社', '営業二課', '課長代理', '田中', '次郎', 'たなか', 'じろう', 'tanaka01@localhost', ''),
  ('hanbai', 'ito01', '1', 0, 0, 1, '販売株式会社', '営業二課', '', '伊藤', '三郎', 'いとう', 'さぶろう', 'ito01@localhost', '');
INSERT INTO `PRT` (`sOrgaID`, `sSyainNo`, `sMeishiNo`, `lPrintSide`, `lKigawari`) VALUES
  ('hanbai', 'sato01', '1', 0, 0), ('hanbai', 'sato01', '2', 0, 0), ('hanbai', 'suzuki01', '1', 0, 0),
  ('hanbai', 'suzuki01', '1', 1, 0), ('hanbai', 'suzuki01', '2', 0, 0), ('hanbai', 'tanaka01', '1', 0, 0),
  ('hanbai', 'tanaka01', '2', 0, 0), ('hanbai', 'ito01', '1', 0, 0);
INSERT INTO `ADR` (`sOrgaID`, `sSyainNo`, `sMeishiNo`, `lPrintSide`, `lKigawari`, `sYubin1`, `sAddressA1`, `sTelA1`) VALUES
  ('hanbai', 'sato01', '1', 0, 0, '530-0001', '大阪府大阪市北区梅田1-1', '06-0000-0001'),
  ('hanbai', 'sato01', '2', 0, 0, '530-0001', '大阪府大阪市北区梅田1-1', '06-0000-0001'),
  ('hanbai', 'suzuki01', '1', 0, 0, '530-0001', '大阪府大阪市北区梅田1-1', '06-0000-0002'),
  ('hanbai', 'suzuki01', '1', 1, 0, '', '', ''),
  ('hanbai', 'suzuki01', '2', 0, 0, '530-0001', '大阪府大阪市北区梅田1-1', '06-0000-0002'),
  ('hanbai', 'tanaka01', '1', 0, 0, '530-0001', '大阪府大阪市北区梅田1-1', '06-0000-0003'),
  ('hanbai', 'tanaka01', '2', 0, 0, '530-0001', '大阪府大阪市北区梅田1-1', '06-0000-0003'),
  ('hanbai', 'ito01', '1', 0, 0, '530-0001', '大阪府大阪市北区梅田1-1', '06-0000-0004');

INSERT INTO `RRK_EX` (`nRowNo`, `sOrderNo`, `sOrgaID`, `sSyainNo`, `sMeishiNo`, `sOrgaName`, `sApp_OrgaID`, `sApp_SyainNo`,
  `iApp_Competence`, `sApp_Busho`, `sApp_NameSei`, `sApp_NameMei`, `sApp_EMail`, `iOwn_Competence`, `sOwn_Busho`,
  `sOwn_NameSei`, `sOwn_NameMei`, `sOwn_EMail`, `sOwn_HiKanriID`, `dMoskmDate`, `lMoskmNum`, `lPAPR_MODE`, `sBusho`, `dSCDAY`, `lPatternID`,
  `sPatternName`, `sPatternFile`, `sKaisyaNm`, `sBusyoNm1`, `sYakuNm1`, `sNameSei`, `sNameMei`, `sRubiSei`, `sRubiMei`,
  `sEmail`, `sYubin1`, `sAddressA1`, `sTelA1`, `sShinseiSyainNo`, `lState`, `sBikoHacchu`) VALUES
  (9001, 'hanbai_202403011000a1b2_9001', 'hanbai', 'sato01', '2', '販売株式会社', 'hanbai', 'boss01', 1, '営業一課', '上田', '課長',
   'boss01@localhost', 0, '営業一課', '佐藤', '一郎', 'sato01@localhost', 'K1', '2024-03-01 10:00:00', 100, 0, '営業一課',
   '2024-02-28 09:00:00', 1, '販売標準（おもて）', 'hanbai_omote', '販売株式会社', '営業一課', '主任', '佐藤', '一郎', 'さとう', 'いちろう',
   'sato01@localhost', '530-0001', '大阪府大阪市北区梅田1-1', '06-0000-0001', 'sato01', 0, ''),
  (9002, 'hanbai_202403051000c3d4_9002', 'hanbai', 'suzuki01', '1', '販売株式会社', 'hanbai', 'boss01', 1, '営業一課', '上田', '課長',
   'boss01@localhost', 0, '営業一課', '鈴木', '花子', 'suzuki01@localhost', 'K1', '2024-03-05 10:00:00', 200, 0, '営業一課',
   '2024-03-04 09:00:00', 1, '販売標準（おもて）', 'hanbai_omote', '販売株式会社', '営業一課', '', '鈴木', '花子', 'すずき', 'はなこ',
   'suzuki01@localhost', '530-0001', '大阪府大阪市北区梅田1-1', '06-0000-0002', 'suzuki01', 3, '午前着'),
  (9003, 'hanbai_202404011000e5f6_9003', 'hanbai', 'tanaka01', '1', '販売株式会社', 'hanbai', 'boss02', 1, '営業二課', '大野', '部長',
   'boss02@localhost', 0, '営業二課', '田中', '次郎', 'tanaka01@localhost', 'K2', '2024-04-01 10:00:00', 100, 0, '営業二課',
   '2024-03-30 09:00:00', 1, '販売標準（おもて）', 'hanbai_omote', '販売株式会社', '営業二課', '', '田中', '次郎', 'たなか', 'じろう',
   'tanaka01@localhost', '530-0001', '大阪府大阪市北区梅田1-1', '06-0000-0003', 'tanaka01', 0, ''),
  (9004, 'hanbai_202404021000a7b8_9004', 'hanbai', 'ito01', '1', '販売株式会社', 'hanbai', 'boss02', 1, '営業二課', '大野', '部長',
   'boss02@localhost', 0, '営業二課', '伊藤', '三郎', 'ito01@localhost', 'K2', '2024-04-02 10:00:00', 100, 0, '営業二課',
   '2024-03-31 09:00:00', 1, '販売標準（おもて）', 'hanbai_omote', '販売株式会社', '営業二課', '', '伊藤', '三郎', 'いとう', 'さぶろう',
   'ito01@localhost', '530-0001', '大阪府大阪市北区梅田1-1', '06-0000-0004', 'ito01', 6, '');
-- The order history rows the order history and order export tests change: copies of tanaka01's order 9003 under their own
-- numbers (9011 registered, 9012 cancelled, 9013 deleted, 9021 downloaded, 9022 exported, 9023 delivered).
INSERT INTO `RRK_EX` (`nRowNo`, `sOrderNo`, `sOrgaID`, `sSyainNo`, `sMeishiNo`, `sOrgaName`, `sApp_OrgaID`, `sApp_SyainNo`,
  `iApp_Competence`, `sApp_Busho`, `sApp_NameSei`, `sApp_NameMei`, `sApp_EMail`, `iOwn_Competence`, `sOwn_Busho`,
  `sOwn_NameSei`, `sOwn_NameMei`, `sOwn_EMail`, `sOwn_HiKanriID`, `dMoskmDate`, `lMoskmNum`, `lPAPR_MODE`, `sBusho`, `dSCDAY`,
  `lPatternID`, `sPatternName`, `sPatternFile`, `sKaisyaNm`, `sBusyoNm1`, `sNameSei`, `sNameMei`, `sRubiSei`, `sRubiMei`,
  `sEmail`, `sShinseiSyainNo`, `lState`)
SELECT n.`nRowNo`, CONCAT('hanbai_202405011000t', n.`nRowNo`, '_', n.`nRowNo`), r.`sOrgaID`, r.`sSyainNo`, r.`sMeishiNo`,
  r.`sOrgaName`, r.`sApp_OrgaID`, r.`sApp_SyainNo`, r.`iApp_Competence`, r.`sApp_Busho`, r.`sApp_NameSei`, r.`sApp_NameMei`,
  r.`sApp_EMail`, r.`iOwn_Competence`, r.`sOwn_Busho`, r.`sOwn_NameSei`, r.`sOwn_NameMei`, r.`sOwn_EMail`, r.`sOwn_HiKanriID`,
  '2024-05-01 10:00:00', r.`lMoskmNum`, r.`lPAPR_MODE`, r.`sBusho`, r.`dSCDAY`, r.`lPatternID`, r.`sPatternName`, r.`sPatternFile`,
  r.`sKaisyaNm`, r.`sBusyoNm1`, r.`sNameSei`, r.`sNameMei`, r.`sRubiSei`, r.`sRubiMei`, r.`sEmail`, r.`sShinseiSyainNo`, 0
FROM `RRK_EX` r
  JOIN (SELECT 9011 AS `nRowNo` UNION SELECT 9012 UNION SELECT 9013 UNION SELECT 9021 UNION SELECT 9022 UNION SELECT 9023) n
WHERE r.`nRowNo` = 9003;
-- Database text: a user of demo whose texts hold characters whose UTF-16 low byte is 0xD8-0xDB (務 U+52D9,
-- 勘 U+52D8), which the ODBC driver once read back short (see db/odbc-driver.sh); password T13pass01.
INSERT INTO `ADM` (`sOrgaID`, `sSyainNo`, `sPassword`, `salt`, `iCompetence`, `sBusho`, `sNameSei`, `sNameMei`,
  `sEMail`, `sKanriID`, `sHiKanriID`, `lastLoginDate`, `changePassDate`)
VALUES ('demo', 'text01', 'd8c9a064f643bac33e3f630da349c32235948a47c96bf76f854b9271f6283b88', 'Tk3Lm9Qa', 0, '総務部', '勘定', '務',
  'text01@localhost', 'K13', '0', '1990-01-01 00:00:00', NOW());
-- An employee of demo with two cards, the second of which the reference test takes over into the first
-- (demo / ref01, password User1234: user01's hash and salt).
INSERT INTO `ADM` (`sOrgaID`, `sSyainNo`, `sPassword`, `salt`, `iCompetence`, `sBusho`, `sNameSei`, `sNameMei`,
  `sEMail`, `sKanriID`, `sHiKanriID`, `iRecvAplyMail`, `changePass`, `notLogin`, `password_mistake`,
  `accountLock_Time`, `lastLoginDate`, `changePassDate`)
VALUES
  ('demo', 'ref01', 'c0a9694b5723891f128d3e7a0098065d7fe2279031d26017d9e0df87a1539061', 'W2nH8cJd', 0, '企画部', '参照', '三郎',
   'ref01@localhost', '0', '0', 0, 0, 0, 0, '1990-01-01 00:00:00', '1990-01-01 00:00:00', NOW());
INSERT INTO `MSK` (`sOrgaID`, `sSyainNo`, `sMeishiNo`, `lKigawari`, `lOrderStatus`, `sBusho`, `dSCDAY`) VALUES
  ('demo', 'ref01', '1', 0, 0, '企画部', '2024-04-01 09:00:00'),
  ('demo', 'ref01', '2', 0, 0, '海外事業部', '2024-04-01 09:00:00');
INSERT INTO `GNK` (`sOrgaID`, `sSyainNo`, `sMeishiNo`, `lPrintSide`, `lKigawari`, `lPatternID`, `sKaisyaNm`, `sBusyoNm1`,
  `sYakuNm1`, `sNameSei`, `sNameMei`, `sRubiSei`, `sRubiMei`, `sEmail`, `sFree1`) VALUES
  ('demo', 'ref01', '1', 0, 0, 1, 'デモ株式会社', '企画部', '主任', '参照', '三郎', 'さんしょう', 'さぶろう', 'ref01@localhost', ''),
  ('demo', 'ref01', '2', 0, 0, 2, 'デモ株式会社', '海外事業部', '部長', '参照', '三郎', 'さんしょう', 'さぶろう', 'ref01@localhost', '');
INSERT INTO `ADR` (`sOrgaID`, `sSyainNo`, `sMeishiNo`, `lPrintSide`, `lKigawari`, `sYubin1`, `sAddressA1`, `sTelA1`) VALUES
  ('demo', 'ref01', '1', 0, 0, '100-0001', '東京都千代田区千代田1-1', '03-0000-0101'),
  ('demo', 'ref01', '2', 0, 0, '530-0001', '大阪府大阪市北区梅田1-1', '06-0000-0102');

-- A manager of demo (iCompetence 2), whom the payment master admits alongside the administrator:
-- kanri01 / Kanri1234 (sPassword made with clsCipher_Decording.HashPassword and the row's salt).
INSERT INTO `ADM` (`sOrgaID`, `sSyainNo`, `sPassword`, `salt`, `iCompetence`, `sBusho`, `sNameSei`, `sNameMei`,
  `sEMail`, `sKanriID`, `sHiKanriID`, `iRecvAplyMail`, `changePass`, `notLogin`, `password_mistake`,
  `accountLock_Time`, `lastLoginDate`, `changePassDate`)
VALUES
  ('demo', 'kanri01', '67ed5692be58249864dc6cff512080e088e3724785c5474dc84e0d2ab32fba10', 'K8mP3qZw', 2, '総務部', '管理', '次郎',
   'kanri01@localhost', '0', '0', 0, 0, 0, 0, '1990-01-01 00:00:00', '1990-01-01 00:00:00', NOW());

-- Payment numbers of demo.
INSERT INTO `tblPaymentMaster` (`sOrgaID`, `sID`, `sPaymentNumber`) VALUES
  ('demo', 'P001', 'PAY-1001'),
  ('demo', 'P002', 'PAY-1002');

-- Organization mst (organization password Mst12345), whose masters the master tests keep apart from demo's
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

-- Sites of mst: a department with a section under it (front side), and one on the back side.
INSERT INTO `KyotenMaster` (`sOrgaID`, `sID`, `iSide`, `lSort`, `sParentID`, `lLevel`, `sType`, `sDisplay`, `sText`,
  `sAddressNm1`, `sYubin1`, `sAddressA1`, `sTelA1`) VALUES
  ('mst', 'K01', 0, 1, '', 1, 'sBusyoNm1', '営業本部', '営業本部', '本社', '100-0001', '東京都千代田区1-1', '03-0000-0001'),
  ('mst', 'K02', 0, 2, 'K01', 2, 'sBusyoNm1', '第一営業部', '第一営業部', '', '', '', ''),
  ('mst', 'K03', 1, 1, '', 1, 'sBusyoNm2', '大阪支店', '大阪支店', '大阪', '530-0001', '大阪府大阪市北区1-1', '06-0000-0001');

-- Site codes of mst.
INSERT INTO `tblKyoten` (`sOrgaID`, `sKyotenCode`, `sKyotenName`) VALUES
  ('mst', 'T100', '東京本社'),
  ('mst', 'O200', '大阪支店');

-- Patterns, box quantities and a product of mst: product MP01 (both sides) offers front pattern 101
-- only and every back pattern, at 1000 yen for 100 cards and 1800 yen for 200.
INSERT INTO `PTM` (`sOrgaID`, `lID`, `iSide`, `lIDSeisaku`, `lSort`, `T`, `F`, `lPatternType`, `dUpdate`) VALUES
  ('mst', 101, 0, 101, 1, '標準A（表）', 'mst_a_omote', 1, '2024-01-01 00:00:00'),
  ('mst', 102, 0, 102, 2, '標準B（表）', 'mst_b_omote', 1, '2024-01-01 00:00:00'),
  ('mst', 201, 1, 201, 3, '標準（裏）', 'mst_ura', 1, '2024-01-01 00:00:00');
INSERT INTO `KGM` (`sOrgaID`, `lHakoNum`, `iSort`) VALUES ('mst', 100, 1), ('mst', 200, 2);
INSERT INTO `tblProduct` (`sOrgaID`, `sProductCode`, `sName`, `lPrintSide`) VALUES ('mst', 'MP01', '名刺両面', 1);
INSERT INTO `tblProductPTM` (`sOrgaID`, `sProductCode`, `lPrintSide`, `lID`) VALUES ('mst', 'MP01', 0, 101);
INSERT INTO `tblPriceTable` (`sOrgaID`, `sProductCode`, `lHakoNum`, `lPrice`) VALUES ('mst', 'MP01', 100, 1000), ('mst', 'MP01', 200, 1800);

-- The input form rows of mst's card edit page (front: pattern, company, department, title, name;
-- back: pattern, message), and cards of two mst employees for the item change (mst01 has both sides).
INSERT INTO `MakeInputForm` (`sOrgaID`, `lPrintSide`, `isHidden`, `lID`, `lSort`, `sColumn`, `ItemType`, `InputType`,
  `sViewName`, `dispSize`, `minStrCount`, `iNeed`, `genkoType`) VALUES
  ('mst', 0, 0, 1, 10, 'lPatternID', 5, 2, 'パターン', 0, 0, 0, 5),
  ('mst', 0, 0, 2, 20, 'sKaisyaNm', 0, 2, '会社名', 40, 0, 0, 0),
  ('mst', 0, 0, 3, 30, 'sBusyoNm1', 0, 2, '部署名', 40, 0, 0, 0),
  ('mst', 0, 0, 4, 40, 'sYakuNm1', 0, 2, '役職', 40, 0, 0, 0),
  ('mst', 0, 0, 5, 50, 'Name', 0, 2, '氏名', 20, 0, 1, 0),
  ('mst', 1, 0, 1, 10, 'lPatternID', 5, 2, 'パターン', 0, 0, 0, 5),
  ('mst', 1, 0, 2, 20, 'sFree1', 0, 2, 'メッセージ', 60, 0, 0, 0);
INSERT INTO `ADM` (`sOrgaID`, `sSyainNo`, `sPassword`, `salt`, `iCompetence`, `sBusho`, `sNameSei`, `sNameMei`,
  `sEMail`, `sKanriID`, `sHiKanriID`, `lastLoginDate`, `changePassDate`)
VALUES
  ('mst', 'mst01', 'c7653b421838fbde07db19a84adc5c6edf345cbfbeab4a432304013ff8b7e0e1', 'Jc6Tp2Lm', 0, '営業部', '青木', '一郎',
   'mst01@localhost', '0', '0', '1990-01-01 00:00:00', NOW()),
  ('mst', 'mst02', 'c7653b421838fbde07db19a84adc5c6edf345cbfbeab4a432304013ff8b7e0e1', 'Jc6Tp2Lm', 0, '営業部', '石井', '二郎',
   'mst02@localhost', '0', '0', '1990-01-01 00:00:00', NOW());
INSERT INTO `MSK` (`sOrgaID`, `sSyainNo`, `sMeishiNo`, `lKigawari`, `lOrderStatus`, `sBusho`, `dSCDAY`) VALUES
  ('mst', 'mst01', '1', 0, 0, '営業部', '2024-04-01 09:00:00'),
  ('mst', 'mst02', '1', 0, 0, '営業部', '2024-04-01 09:00:00');
INSERT INTO `GNK` (`sOrgaID`, `sSyainNo`, `sMeishiNo`, `lPrintSide`, `lKigawari`, `lPatternID`, `sKaisyaNm`, `sBusyoNm1`,
  `sYakuNm1`, `sNameSei`, `sNameMei`, `sFree1`) VALUES
  ('mst', 'mst01', '1', 0, 0, 101, 'マスタ検証株式会社', '営業部', '主任', '青木', '一郎', ''),
  ('mst', 'mst01', '1', 1, 0, 201, '', '', '', '', '', 'よろしくお願いします'),
  ('mst', 'mst02', '1', 0, 0, 101, 'マスタ検証株式会社', '営業部', '', '石井', '二郎', '');

-- The common input form rows (organization "0"), whose labels the input form editor shows as
-- the standard label of each organization's field; one for each field the organizations above use.
INSERT INTO `MakeInputForm` (`sOrgaID`, `lPrintSide`, `isHidden`, `lID`, `lSort`, `sColumn`, `ItemType`, `InputType`,
  `sViewName`, `dispSize`, `minStrCount`, `iNeed`, `genkoType`) VALUES
  ('0', 0, 0, 1, 10, 'lPatternID', 5, 2, 'パターン', 0, 0, 0, 5),
  ('0', 0, 0, 2, 20, 'sKaisyaNm', 0, 2, '会社名', 40, 0, 0, 0),
  ('0', 0, 0, 3, 30, 'sBusyoNm1', 0, 2, '部署名１', 40, 0, 0, 0),
  ('0', 0, 0, 4, 40, 'sYakuNm1', 0, 2, '役職名１', 40, 0, 0, 0),
  ('0', 0, 0, 5, 50, 'Name', 0, 2, '氏名', 20, 0, 1, 0),
  ('0', 0, 0, 6, 55, 'sGaiji', 3, 2, '外字', 0, 0, 0, 3),
  ('0', 0, 0, 7, 60, 'Rubi', 2, 2, 'ふりがな', 20, 0, 0, 2),
  ('0', 0, 0, 8, 70, 'sYubin1', 0, 0, '郵便番号', 8, 0, 0, 0),
  ('0', 0, 0, 9, 80, 'sAddressA1', 0, 2, '住所', 60, 0, 0, 0),
  ('0', 0, 0, 10, 90, 'sTelA1', 0, 1, '電話番号', 20, 0, 0, 0),
  ('0', 0, 0, 11, 100, 'sEmail', 0, 0, 'E-mail', 60, 0, 0, 0),
  ('0', 0, 0, 12, 110, 'sFree4', 0, 0, '自由項目４', 20, 0, 0, 0),
  ('0', 1, 0, 1, 10, 'lPatternID', 5, 2, 'パターン', 0, 0, 0, 5),
  ('0', 1, 0, 2, 20, 'sFree1', 0, 2, '自由項目１', 60, 0, 0, 0),
  ('0', 1, 0, 3, 30, 'sFree2', 0, 2, '自由項目２', 60, 0, 0, 0);
-- The order the error data test delivers through Import_ErrorData after its refused import (a copy of 9003).
INSERT INTO `RRK_EX` (`nRowNo`, `sOrderNo`, `sOrgaID`, `sSyainNo`, `sMeishiNo`, `sOrgaName`, `dMoskmDate`, `lPatternID`, `lState`)
SELECT 9031, 'hanbai_202405011000t9031_9031', `sOrgaID`, `sSyainNo`, `sMeishiNo`, `sOrgaName`, '2024-05-01 10:00:00', `lPatternID`, 0
FROM `RRK_EX` WHERE `nRowNo` = 9003;

-- An employee whose password the forgotten-password test has mailed anew (password User1234 until then).
INSERT INTO `ADM` (`sOrgaID`, `sSyainNo`, `sPassword`, `salt`, `iCompetence`, `sBusho`, `sNameSei`, `sNameMei`,
  `sEMail`, `sKanriID`, `sHiKanriID`, `iRecvAplyMail`, `changePass`, `notLogin`, `password_mistake`,
  `accountLock_Time`, `lastLoginDate`, `changePassDate`)
VALUES
  ('demo', 'pwmail01', 'c0a9694b5723891f128d3e7a0098065d7fe2279031d26017d9e0df87a1539061', 'W2nH8cJd', 0, '営業部', '再発行', '一郎',
   'pwmail01@localhost', '0', '0', 0, 0, 0, 0, '1990-01-01 00:00:00', '1990-01-01 00:00:00', NOW());

-- SAML sign-on (Saml.WindowsIDMode 1: the identity provider's NameID is ADM.sWindowsID).
-- samltaro has one organization; samlhana is in demo and in a second organization saml2, so
-- Saml_Connect sends her to Saml_OrgaSelect. Their passwords are User1234 (saml2's is demo),
-- which a SAML sign-on does not need.
INSERT INTO `OGM` (`sOrgaID`, `sPassword`, `salt`, `sName`, `sEMailForOrder`, `iModeOfRubi`,
  `Password_Length_min`, `Password_Length_max`, `AccountLock_count`, `AccountLock_minutes`)
VALUES ('saml2', '96411bd1268ffe5223c70e593265714699fd0c9282d5d9de1efde8a892e8d1e1', 'k7Qm2xPa', 'SAML第二株式会社', 'order@localhost', 3,
  8, 20, 5, 30);
INSERT INTO `ADM` (`sOrgaID`, `sSyainNo`, `sPassword`, `salt`, `iCompetence`, `sBusho`, `sNameSei`, `sNameMei`,
  `sEMail`, `sWindowsID`, `sKanriID`, `sHiKanriID`, `iRecvAplyMail`, `changePass`, `notLogin`, `password_mistake`,
  `accountLock_Time`, `lastLoginDate`, `changePassDate`)
VALUES
  ('demo', 'samltaro', 'c0a9694b5723891f128d3e7a0098065d7fe2279031d26017d9e0df87a1539061', 'W2nH8cJd', 0, '営業部', '連携', '太郎',
   'samltaro@localhost', 'taro@idp', '0', '0', 0, 0, 0, 0, '1990-01-01 00:00:00', '1990-01-01 00:00:00', NOW()),
  ('demo', 'samlhana', 'c0a9694b5723891f128d3e7a0098065d7fe2279031d26017d9e0df87a1539061', 'W2nH8cJd', 0, '営業部', '連携', '花子',
   'samlhana@localhost', 'hana@idp', '0', '0', 0, 0, 0, 0, '1990-01-01 00:00:00', '1990-01-01 00:00:00', NOW()),
  ('saml2', 'samlhana', 'c0a9694b5723891f128d3e7a0098065d7fe2279031d26017d9e0df87a1539061', 'W2nH8cJd', 0, '企画部', '連携', '花子',
   'samlhana@localhost', 'hana@idp', '0', '0', 0, 0, 0, 0, '1990-01-01 00:00:00', '1990-01-01 00:00:00', NOW());

-- Approvers the approver search (ApplyADM_Search / ApplyADM_List) offers to the applicant
-- apply01 (sHiKanriID K1): shonin01 (approver of K1) and shonin02 (iCompetence 2); shonin03
-- approves K2 only. Passwords are User1234; none of them takes application mail (iRecvAplyMail 0).
INSERT INTO `ADM` (`sOrgaID`, `sSyainNo`, `sPassword`, `salt`, `iCompetence`, `sBusho`, `sNameSei`, `sNameMei`,
  `sEMail`, `sKanriID`, `sHiKanriID`, `iRecvAplyMail`, `changePass`, `notLogin`, `password_mistake`,
  `accountLock_Time`, `lastLoginDate`, `changePassDate`)
VALUES
  ('demo', 'apply01', 'c0a9694b5723891f128d3e7a0098065d7fe2279031d26017d9e0df87a1539061', 'W2nH8cJd', 0, '営業部', '申請', '一郎',
   'apply01@localhost', 'K1', 'K1', 0, 0, 0, 0, '1990-01-01 00:00:00', '1990-01-01 00:00:00', NOW()),
  ('demo', 'shonin01', 'c0a9694b5723891f128d3e7a0098065d7fe2279031d26017d9e0df87a1539061', 'W2nH8cJd', 1, '営業部', '承認', '一郎',
   'shonin01@localhost', 'K1', 'K1', 0, 0, 0, 0, '1990-01-01 00:00:00', '1990-01-01 00:00:00', NOW()),
  ('demo', 'shonin02', 'c0a9694b5723891f128d3e7a0098065d7fe2279031d26017d9e0df87a1539061', 'W2nH8cJd', 2, '本社', '承認', '二郎',
   'shonin02@localhost', 'K9', 'K9', 0, 0, 0, 0, '1990-01-01 00:00:00', '1990-01-01 00:00:00', NOW()),
  ('demo', 'shonin03', 'c0a9694b5723891f128d3e7a0098065d7fe2279031d26017d9e0df87a1539061', 'W2nH8cJd', 1, '企画部', '承認', '三郎',
   'shonin03@localhost', 'K2', 'K2', 0, 0, 0, 0, '1990-01-01 00:00:00', '1990-01-01 00:00:00', NOW());
-- A sign-up whose confirmation link (id expired0000000000000000000000001) is past Option.ExpirationDate.
INSERT INTO `tblADMTmpRegist` (`sOrgaID`, `sSyainNo`, `sPassword`, `salt`, `iCompetence`, `sBusho`, `sNameSei`, `sNameMei`,
  `sEMail`, `sKanriID`, `sHiKanriID`, `registDate`, `sGUID`)
VALUES ('demo', 'expired01', 'c0a9694b5723891f128d3e7a0098065d7fe2279031d26017d9e0df87a1539061', 'W2nH8cJd', 0, '営業部', '期限', '切れ',
  'expired01@example.com', '0', '0', '2020-01-01 00:00:00', 'expired0000000000000000000000001');
-- gaikin's other menu texts (as demo's), an approver (gaikin / kacho01, Admin1234) and box quantities for its applications;
-- hanbai's input form rows, from which its committed edit pages (src/cgi/html/hanbai/) were made.
UPDATE `OGM` SET `sMenuStringB` = '名刺の注文・承認', `sInfoStringB` = '申請された名刺を承認・注文します。',
  `sMenuStringC` = '注文履歴', `sInfoStringC` = '注文した名刺の履歴を確認します。', `sMenuStringD` = '名刺データの削除',
  `sInfoStringD` = '不要になった名刺データを削除します。', `sMenuStringE` = '社員マスタ', `sInfoStringE` = 'ログインする社員を管理します。',
  `sMenuStringF` = 'パターンマスタ', `sInfoStringF` = '名刺のパターンを管理します。', `sMenuStringG` = '商品マスタ',
  `sInfoStringG` = '商品と価格を管理します。', `sMenuStringH` = '住所マスタ', `sInfoStringH` = '訪問先・住所を管理します。',
  `sMenuStringI` = '商品変更', `sInfoStringI` = '名刺の商品を一括で変更します。', `sMenuStringJ` = '期替わり',
  `sInfoStringJ` = '期替わりの名刺データを管理します。', `sMenuStringK` = 'パスワード変更', `sInfoStringK` = 'ログインパスワードを変更します。',
  `sMenuStringL` = '引用マスタ', `sInfoStringL` = '見積・引用項目を管理します。', `sMenuStringM` = '自動入力マスタ',
  `sInfoStringM` = '注文時の自動入力を管理します。', `sMenuStringN` = '拠点マスタ', `sInfoStringN` = '拠点を管理します。',
  `sMenuStringO` = 'オフィスコードマスタ', `sInfoStringO` = 'オフィスコードと住所の紐付けを管理します。' WHERE `sOrgaID` = 'gaikin';
INSERT INTO `ADM` (`sOrgaID`, `sSyainNo`, `sPassword`, `salt`, `iCompetence`, `sBusho`, `sNameSei`, `sNameMei`,
  `sEMail`, `sKanriID`, `sHiKanriID`, `iRecvAplyMail`, `lApproval`, `lastLoginDate`, `changePassDate`)
VALUES ('gaikin', 'kacho01', 'e0bb819fa54aa660f2152ff1953d619339f73340dca9647e06a04397bd2b84cb', 'R4vT9sLe', 1, '管理部', '外勤', '課長',
  'kacho01-gaikin@localhost', '0', '0', 1, 1, '1990-01-01 00:00:00', NOW());
INSERT INTO `KGM` (`sOrgaID`, `lHakoNum`, `iSort`) VALUES ('gaikin', 1, 1), ('gaikin', 2, 2);
-- hanbai's other menu texts (as gaikin's) and the box quantities of its applications (those of its orders).
UPDATE `OGM` h JOIN `OGM` g ON g.`sOrgaID` = 'gaikin' SET h.`sMenuStringD` = g.`sMenuStringD`,
  h.`sInfoStringD` = g.`sInfoStringD`, h.`sMenuStringE` = g.`sMenuStringE`, h.`sInfoStringE` = g.`sInfoStringE`,
  h.`sMenuStringF` = g.`sMenuStringF`, h.`sInfoStringF` = g.`sInfoStringF`, h.`sMenuStringG` = g.`sMenuStringG`,
  h.`sInfoStringG` = g.`sInfoStringG`, h.`sMenuStringH` = g.`sMenuStringH`, h.`sInfoStringH` = g.`sInfoStringH`,
  h.`sMenuStringI` = g.`sMenuStringI`, h.`sInfoStringI` = g.`sInfoStringI`, h.`sMenuStringJ` = g.`sMenuStringJ`,
  h.`sInfoStringJ` = g.`sInfoStringJ`, h.`sMenuStringK` = g.`sMenuStringK`, h.`sInfoStringK` = g.`sInfoStringK`,
  h.`sMenuStringL` = g.`sMenuStringL`, h.`sInfoStringL` = g.`sInfoStringL`, h.`sMenuStringM` = g.`sMenuStringM`,
  h.`sInfoStringM` = g.`sInfoStringM`, h.`sMenuStringN` = g.`sMenuStringN`, h.`sInfoStringN` = g.`sInfoStringN`,
  h.`sMenuStringO` = g.`sMenuStringO`, h.`sInfoStringO` = g.`sInfoStringO` WHERE h.`sOrgaID` = 'hanbai';
INSERT INTO `KGM` (`sOrgaID`, `lHakoNum`, `iSort`) VALUES ('hanbai', 100, 1), ('hanbai', 200, 2);
INSERT INTO `MakeInputForm` (`sOrgaID`, `lPrintSide`, `isHidden`, `lID`, `lSort`, `sColumn`, `ItemType`, `InputType`,
  `sViewName`, `dispSize`, `minStrCount`, `iNeed`, `genkoType`) VALUES
  ('hanbai', 0, 0, 1, 10, 'lPatternID', 5, 2, 'パターン', 0, 0, 0, 5), ('hanbai', 0, 0, 2, 20, 'sKaisyaNm', 0, 2, '会社名', 40, 0, 0, 0),
  ('hanbai', 0, 0, 3, 30, 'sBusyoNm1', 0, 2, '部署名', 40, 0, 0, 0), ('hanbai', 0, 0, 4, 40, 'sYakuNm1', 0, 2, '役職', 40, 0, 0, 0),
  ('hanbai', 0, 0, 5, 50, 'Name', 0, 2, '氏名', 20, 0, 1, 0), ('hanbai', 0, 0, 6, 60, 'Rubi', 2, 2, 'ふりがな', 20, 0, 0, 2),
  ('hanbai', 0, 0, 7, 70, 'sYubin1', 0, 0, '郵便番号', 8, 0, 0, 0), ('hanbai', 0, 0, 8, 80, 'sAddressA1', 0, 2, '住所', 60, 0, 0, 0),
  ('hanbai', 0, 0, 9, 90, 'sTelA1', 0, 1, '電話番号', 20, 0, 0, 0), ('hanbai', 0, 0, 10, 100, 'sEmail', 0, 0, 'E-mail', 60, 0, 0, 0),
  ('hanbai', 1, 0, 1, 10, 'lPatternID', 5, 2, 'パターン', 0, 0, 0, 5), ('hanbai', 1, 0, 2, 20, 'sFree1', 0, 2, 'メッセージ', 60, 0, 0, 0);

-- Organization office (organization password "demo"), whose administrator ofcadmin (Admin1234) keeps
-- the office-code addresses (lADMNewADDLink 1) and applies for cards with a billing code and its SAP user
-- (iSeikyu 1): the cards of ofc01 (the approver) and ofc02 (User1234), on the front pattern whose layout is
-- src/cgi/patternstd/office/office_omote.lof. The SAP user ofc01 is an employee, sap99 is none.
INSERT INTO `OGM` (`sOrgaID`, `sPassword`, `salt`, `sName`, `sEMailForOrder`, `iModeOfRubi`, `Password_Length_min`,
  `Password_Length_max`, `lADMNewADDLink`, `iSeikyu`, `sMenuStringA`, `sInfoStringA`, `sMenuStringO`, `sInfoStringO`,
  `sMenuStringB`, `sMenuStringC`, `sMenuStringD`, `sMenuStringE`, `sMenuStringF`, `sMenuStringH`, `sMenuStringI`,
  `sMenuStringJ`, `sMenuStringK`, `sMenuStringL`, `sMenuStringN`)
VALUES ('office', '96411bd1268ffe5223c70e593265714699fd0c9282d5d9de1efde8a892e8d1e1', 'k7Qm2xPa', 'オフィス株式会社', 'order@localhost', 3,
  8, 20, 1, 1, '名刺の作成・修正', '名刺データを作成・修正して申請します。', 'オフィスコードマスタ', 'オフィスコードと住所の紐付けを管理します。',
  '名刺の注文・承認', '注文履歴', '名刺データの削除', '社員マスタ', 'パターンマスタ', '住所マスタ', '商品変更',
  '期替わり', 'パスワード変更', '引用マスタ', '拠点マスタ');
INSERT INTO `ADM` (`sOrgaID`, `sSyainNo`, `sPassword`, `salt`, `iCompetence`, `sBusho`, `sNameSei`, `sNameMei`,
  `sEMail`, `sKanriID`, `sHiKanriID`, `sOfficeCode`, `lastLoginDate`, `changePassDate`)
VALUES
  ('office', 'ofcadmin', 'e0bb819fa54aa660f2152ff1953d619339f73340dca9647e06a04397bd2b84cb', 'R4vT9sLe', 3, '総務部', 'オフィス', '管理',
   'ofcadmin@localhost', '0', '0', 'T17X', '1990-01-01 00:00:00', NOW()),
  ('office', 'ofc01', 'c0a9694b5723891f128d3e7a0098065d7fe2279031d26017d9e0df87a1539061', 'W2nH8cJd', 1, '経理部', '青山', '一郎',
   'ofc01@localhost', '0', '0', 'T17X', '1990-01-01 00:00:00', NOW()),
  ('office', 'ofc02', 'c0a9694b5723891f128d3e7a0098065d7fe2279031d26017d9e0df87a1539061', 'W2nH8cJd', 0, '営業部', '赤坂', '二郎',
   'ofc02@localhost', '0', '0', 'T17X', '1990-01-01 00:00:00', NOW());
INSERT INTO `MSK` (`sOrgaID`, `sSyainNo`, `sMeishiNo`, `lKigawari`, `lOrderStatus`, `sBusho`, `dSCDAY`) VALUES
  ('office', 'ofc01', '1', 0, 0, '経理部', '2024-04-01 09:00:00'), ('office', 'ofc02', '1', 0, 0, '営業部', '2024-04-01 09:00:00');
INSERT INTO `GNK` (`sOrgaID`, `sSyainNo`, `sMeishiNo`, `lPrintSide`, `lKigawari`, `lPatternID`, `sKaisyaNm`, `sNameSei`, `sNameMei`) VALUES
  ('office', 'ofc01', '1', 0, 0, 1, 'オフィス株式会社', '青山', '一郎'), ('office', 'ofc02', '1', 0, 0, 1, 'オフィス株式会社', '赤坂', '二郎');
INSERT INTO `KGM` (`sOrgaID`, `lHakoNum`, `iSort`) VALUES ('office', 1, 1), ('office', 2, 2);
INSERT INTO `PTM` (`sOrgaID`, `lID`, `iSide`, `lIDSeisaku`, `lSort`, `T`, `F`, `lPatternType`, `dUpdate`)
VALUES ('office', 1, 0, 1, 1, '標準（おもて）', 'office_omote', 1, '2024-01-01 00:00:00');
INSERT INTO `tblSeikyu` (`sOrgaID`, `sSeikyuCode`, `sSeikyuName`, `lSort`) VALUES ('office', 'S33O', '本社経理', 0);
INSERT INTO `tblSAPUser` (`sOrgaID`, `sCorporateCode`, `sSeikyuCode`, `sSyainNo`, `sName`)
VALUES ('office', '本社経理', 'S33O', 'ofc01', '青山一郎'), ('office', '本社経理', 'S33O', 'sap99', '外部九郎');
-- office's card input form: hanbai's fields (src/cgi/html/office/Edit_Form_* are made from them by the form builder).
INSERT INTO `MakeInputForm` (`sOrgaID`, `lPrintSide`, `isHidden`, `lID`, `lSort`, `sColumn`, `ItemType`, `InputType`,
  `sViewName`, `dispSize`, `minStrCount`, `iNeed`, `genkoType`)
SELECT 'office', `lPrintSide`, `isHidden`, `lID`, `lSort`, `sColumn`, `ItemType`, `InputType`, `sViewName`, `dispSize`,
  `minStrCount`, `iNeed`, `genkoType` FROM `MakeInputForm` WHERE `sOrgaID` = 'hanbai';

-- demo keeps automatic input rules, departments (the apply page's department choice) and
-- agency users (iGaikinFlg 4, one of the two flags the agency menu admits).
UPDATE `OGM` SET `iAutoInsertFlg` = 1, `iBushoMaster` = 1, `iHaiso` = 1, `iGaikinFlg` = 4 WHERE `sOrgaID` = 'demo';
-- An employee of demo who chooses the department on the apply page (busho01 / User1234, user01's hash
-- and salt), with the site code the apply page offers first.
INSERT INTO `ADM` (`sOrgaID`, `sSyainNo`, `sPassword`, `salt`, `iCompetence`, `sBusho`, `sNameSei`, `sNameMei`,
  `sEMail`, `sKanriID`, `sHiKanriID`, `sKyotenCode`, `lastLoginDate`, `changePassDate`)
VALUES ('demo', 'busho01', 'c0a9694b5723891f128d3e7a0098065d7fe2279031d26017d9e0df87a1539061', 'W2nH8cJd', 0, '営業部', '部署', '選子',
  'busho01@localhost', '0', '0', 'T1901', '1990-01-01 00:00:00', NOW());
