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
