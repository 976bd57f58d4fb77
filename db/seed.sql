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

-- J1: the organization that Authentication.aspx signs directory users into (web.config OrgaID / OrgaPass
-- "LdapOrga1"), and its employee ldapuser (web.config SyainPass "LdapSyain1"), who is uid=ldapuser in the
-- test directory (db/directory.ldif).
INSERT INTO `OGM` (`sOrgaID`, `sPassword`, `salt`, `sName`, `Password_Length_min`, `Password_Length_max`)
VALUES ('ldap', '745676db3f7504c2324dc265b12890b39972451571b0267e9ff58ebc5e10041f', 'Qa7Zc4Vb', 'ディレクトリ株式会社', 8, 20);
INSERT INTO `ADM` (`sOrgaID`, `sSyainNo`, `sPassword`, `salt`, `iCompetence`, `sBusho`, `sNameSei`, `sNameMei`,
  `sEMail`, `sKanriID`, `sHiKanriID`, `lastLoginDate`, `changePassDate`)
VALUES ('ldap', 'ldapuser', 'c4b7c4f29d1c3a004c4c2698a79c285fc7e80b22bc93d840969092aea5bc47a3', 'Hj6Kd9Ps', 0, '', 'ディレクトリ', '利用者',
  'ldapuser@localhost', '0', '0', '1990-01-01 00:00:00', NOW());

-- J1: an organization under maintenance (iMaintenanceFlg 1; organization password Mente1234) and its
-- employee m01 / Mente5678, whom every signed-in page sends to the maintenance notice.
INSERT INTO `OGM` (`sOrgaID`, `sPassword`, `salt`, `sName`, `iMaintenanceFlg`, `Password_Length_min`, `Password_Length_max`)
VALUES ('mente', '6f1631589afd7b32c8344e2ea4cf85bf4998e331458e22ec5367df3d1ae51228', 'Rb8Nw3Kc', 'メンテナンス株式会社', 1, 8, 20);
INSERT INTO `ADM` (`sOrgaID`, `sSyainNo`, `sPassword`, `salt`, `iCompetence`, `sBusho`, `sNameSei`, `sNameMei`,
  `sEMail`, `sKanriID`, `sHiKanriID`, `lastLoginDate`, `changePassDate`)
VALUES ('mente', 'm01', '91497b7594d8aa588257296fcf513aefe39d66964a2a09ccb8fadefdc713e13f', 'Fs4Jm7Ud', 0, '', 'メンテ', '太郎',
  'm01@localhost', '0', '0', '1990-01-01 00:00:00', NOW());

-- J10, J11, J12: an organization of its own, hanbai (organization password "demo": demo's hash and salt),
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
