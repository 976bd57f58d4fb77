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

-- J2: an employee whose password the forgotten-password test has mailed anew (password User1234 until then).
INSERT INTO `ADM` (`sOrgaID`, `sSyainNo`, `sPassword`, `salt`, `iCompetence`, `sBusho`, `sNameSei`, `sNameMei`,
  `sEMail`, `sKanriID`, `sHiKanriID`, `iRecvAplyMail`, `changePass`, `notLogin`, `password_mistake`,
  `accountLock_Time`, `lastLoginDate`, `changePassDate`)
VALUES
  ('demo', 'pwmail01', 'c0a9694b5723891f128d3e7a0098065d7fe2279031d26017d9e0df87a1539061', 'W2nH8cJd', 0, '営業部', '再発行', '一郎',
   'pwmail01@localhost', '0', '0', 0, 0, 0, 0, '1990-01-01 00:00:00', '1990-01-01 00:00:00', NOW());

-- J5: SAML sign-on (Saml.WindowsIDMode 1: the identity provider's NameID is ADM.sWindowsID).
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

-- J4: approvers the approver search (ApplyADM_Search / ApplyADM_List) offers to the applicant
-- apply01 (sHiKanriID K1): shonin01 (approver of K1) and shonin02 (iCompetence 2); shonin03
-- approves K2 only. Passwords are User1234.
INSERT INTO `ADM` (`sOrgaID`, `sSyainNo`, `sPassword`, `salt`, `iCompetence`, `sBusho`, `sNameSei`, `sNameMei`,
  `sEMail`, `sKanriID`, `sHiKanriID`, `iRecvAplyMail`, `changePass`, `notLogin`, `password_mistake`,
  `accountLock_Time`, `lastLoginDate`, `changePassDate`)
VALUES
  ('demo', 'apply01', 'c0a9694b5723891f128d3e7a0098065d7fe2279031d26017d9e0df87a1539061', 'W2nH8cJd', 0, '営業部', '申請', '一郎',
   'apply01@localhost', 'K1', 'K1', 0, 0, 0, 0, '1990-01-01 00:00:00', '1990-01-01 00:00:00', NOW()),
  ('demo', 'shonin01', 'c0a9694b5723891f128d3e7a0098065d7fe2279031d26017d9e0df87a1539061', 'W2nH8cJd', 1, '営業部', '承認', '一郎',
   'shonin01@localhost', 'K1', 'K1', 1, 0, 0, 0, '1990-01-01 00:00:00', '1990-01-01 00:00:00', NOW()),
  ('demo', 'shonin02', 'c0a9694b5723891f128d3e7a0098065d7fe2279031d26017d9e0df87a1539061', 'W2nH8cJd', 2, '本社', '承認', '二郎',
   'shonin02@localhost', 'K9', 'K9', 1, 0, 0, 0, '1990-01-01 00:00:00', '1990-01-01 00:00:00', NOW()),
  ('demo', 'shonin03', 'c0a9694b5723891f128d3e7a0098065d7fe2279031d26017d9e0df87a1539061', 'W2nH8cJd', 1, '企画部', '承認', '三郎',
   'shonin03@localhost', 'K2', 'K2', 1, 0, 0, 0, '1990-01-01 00:00:00', '1990-01-01 00:00:00', NOW());
-- J4: a sign-up whose confirmation link (id expired0000000000000000000000001) is past Option.ExpirationDate.
INSERT INTO `tblADMTmpRegist` (`sOrgaID`, `sSyainNo`, `sPassword`, `salt`, `iCompetence`, `sBusho`, `sNameSei`, `sNameMei`,
  `sEMail`, `sKanriID`, `sHiKanriID`, `registDate`, `sGUID`)
VALUES ('demo', 'expired01', 'c0a9694b5723891f128d3e7a0098065d7fe2279031d26017d9e0df87a1539061', 'W2nH8cJd', 0, '営業部', '期限', '切れ',
  'expired01@example.com', '0', '0', '2020-01-01 00:00:00', 'expired0000000000000000000000001');
