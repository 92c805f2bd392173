-- 選挙人名簿抄本閲覧システム データベース定義（T-SQL）
-- 共通データベース SENCOM と台帳データベース SENDAI<n>（台帳番号 n ごと）の表とビューを作成する。
-- データベースは作成済みであること。各 USE 節のあとに、その中のバッチを GO 行で区切る。
--
-- SENCOM 表（コード表）: [c_hd]+[c_id] で区分、[c_key] がコード、[c_data] が名称、[c_sb1] が補助値。
--   c_hd='50' c_id='14' 詳細設定（c_key 設定番号、c_sb1 設定値）    … 共通データベース
--   c_hd='10' c_id='01' 性別、'02' 続柄、'03' 町丁目、'04' 投票区、'05' 選挙人属性、'06' 異動事由（c_sb1 表示順）
-- コードはすべて数字の文字列で、同じ区分の中では同じ桁数にそろえる（並び順と一覧の照合のため）。

USE [SENCOM]
GO

-- コード表
CREATE TABLE [SENCOM] (
    [c_hd] nvarchar(2) NOT NULL,
    [c_id] nvarchar(2) NOT NULL,
    [c_key] nvarchar(10) NOT NULL,
    [c_data] nvarchar(100) NULL,
    [c_sb1] nvarchar(200) NULL,
    PRIMARY KEY ([c_hd], [c_id], [c_key])
)
GO

-- 詳細設定: 設定番号は数値で返す（ORDER BY [c_key] を数値順にするため）
CREATE VIEW [vSENCOM_詳細設定] AS
SELECT [c_hd], [c_id], CAST([c_key] AS int) AS [c_key], [c_data], [c_sb1] FROM [SENCOM] WHERE [c_hd] = '50' AND [c_id] = '14'
GO

-- レイアウト表示（layout.aspx）は共通データベースで変換表を読む
CREATE VIEW [vSENCOM_性別] AS
SELECT [c_hd], [c_id], [c_key], [c_data], [c_sb1] FROM [SENCOM] WHERE [c_hd] = '10' AND [c_id] = '01'
GO

CREATE VIEW [vSENCOM_続柄] AS
SELECT [c_hd], [c_id], [c_key], [c_data], [c_sb1] FROM [SENCOM] WHERE [c_hd] = '10' AND [c_id] = '02'
GO

CREATE VIEW [vSENCOM_選挙人属性] AS
SELECT [c_hd], [c_id], [c_key], [c_data], [c_sb1] FROM [SENCOM] WHERE [c_hd] = '10' AND [c_id] = '05'
GO

CREATE VIEW [vSENCOM_異動事由] AS
SELECT [c_hd], [c_id], [c_key], [c_data], [c_sb1] FROM [SENCOM] WHERE [c_hd] = '10' AND [c_id] = '06'
GO

-- 台帳一覧: 台帳番号 n（データはデータベース SENDAI<n>）と登録日 yyyyMMdd
CREATE TABLE [E_SENDAI_LIST] (
    [t_no] int NOT NULL PRIMARY KEY,
    [t_day] nvarchar(8) NOT NULL
)
GO

-- 一覧レイアウト: 1 行が 1 項目。l_row/l_col は 1 から、l_itemcd は項目コード（1 行番号、101 カナ氏名 …）
-- l_haba 列幅、l_takasa 行の高さ（px）、l_fsize 文字サイズ、l_bold 太字 1、l_align 0 中央 1 左 2 右
CREATE TABLE [E_SENLAY] (
    [l_row] int NOT NULL,
    [l_col] int NOT NULL,
    [l_itemcd] nvarchar(4) NULL,
    [l_itemdna] nvarchar(20) NULL,
    [l_haba] int NULL,
    [l_takasa] int NULL,
    [l_fsize] int NULL,
    [l_bold] int NULL,
    [l_font] nvarchar(40) NULL,
    [l_align] int NULL,
    PRIMARY KEY ([l_row], [l_col])
)
GO

-- サインイン（login.aspx）: ユーザー、閲覧申出、閲覧者、確認書類の種類
-- ユーザー（レベル 1: 抄本検索、2: 特定個人まで、4: 抽出一覧まで、8: 抽出一覧のファイル出力まで）
CREATE TABLE [E_SENUSR] (
    [u_id] nvarchar(20) NOT NULL PRIMARY KEY,
    [u_name] nvarchar(40) NOT NULL,
    [u_level] int NOT NULL
)
GO
-- 閲覧申出（閲覧番号 = a_day + a_count の3桁、例 20261201001）
-- a_tou / a_maticd: 対象者の範囲（投票区・町丁目コードのカンマ区切り、NULL = 指定なし）
-- a_way: 閲覧方法（1 抄本検索、2 特定個人、3 抽出一覧）、a_approved: 承認（1 = 承認済み）
CREATE TABLE [E_SENAPL] (
    [a_day] nvarchar(8) NOT NULL,
    [a_count] int NOT NULL,
    [a_name] nvarchar(60) NOT NULL,
    [a_address] nvarchar(200) NULL,
    [a_activities] nvarchar(200) NULL,
    [a_purpose] nvarchar(200) NULL,
    [a_tou] nvarchar(200) NULL,
    [a_maticd] nvarchar(200) NULL,
    [a_way] int NOT NULL,
    [a_approved] int NOT NULL,
    PRIMARY KEY ([a_day], [a_count])
)
GO
-- 閲覧者（申出ごとの番号 i_count、i_matters: 閲覧者に関する事項）
CREATE TABLE [E_SENINS] (
    [a_day] nvarchar(8) NOT NULL,
    [a_count] int NOT NULL,
    [i_count] int NOT NULL,
    [i_name] nvarchar(60) NOT NULL,
    [i_address] nvarchar(200) NULL,
    [i_matters] nvarchar(200) NULL,
    PRIMARY KEY ([a_day], [a_count], [i_count])
)
GO
-- 確認書類の種類（k_order の順に表示）
CREATE TABLE [E_SENIDF] (
    [k_key] nvarchar(4) NOT NULL PRIMARY KEY,
    [k_name] nvarchar(40) NOT NULL,
    [k_order] int NOT NULL
)
GO

USE [SENDAI1]
GO

CREATE TABLE [SENCOM] (
    [c_hd] nvarchar(2) NOT NULL,
    [c_id] nvarchar(2) NOT NULL,
    [c_key] nvarchar(10) NOT NULL,
    [c_data] nvarchar(100) NULL,
    [c_sb1] nvarchar(200) NULL,
    PRIMARY KEY ([c_hd], [c_id], [c_key])
)
GO

CREATE VIEW [vSENCOM_性別] AS
SELECT [c_hd], [c_id], [c_key], [c_data], [c_sb1] FROM [SENCOM] WHERE [c_hd] = '10' AND [c_id] = '01'
GO

CREATE VIEW [vSENCOM_続柄] AS
SELECT [c_hd], [c_id], [c_key], [c_data], [c_sb1] FROM [SENCOM] WHERE [c_hd] = '10' AND [c_id] = '02'
GO

CREATE VIEW [vSENCOM_町丁目] AS
SELECT [c_hd], [c_id], [c_key], [c_data], [c_sb1] FROM [SENCOM] WHERE [c_hd] = '10' AND [c_id] = '03'
GO

CREATE VIEW [vSENCOM_投票区] AS
SELECT [c_hd], [c_id], [c_key], [c_data], [c_sb1] FROM [SENCOM] WHERE [c_hd] = '10' AND [c_id] = '04'
GO

CREATE VIEW [vSENCOM_選挙人属性] AS
SELECT [c_hd], [c_id], [c_key], [c_data], [c_sb1] FROM [SENCOM] WHERE [c_hd] = '10' AND [c_id] = '05'
GO

CREATE VIEW [vSENCOM_異動事由] AS
SELECT [c_hd], [c_id], [c_key], [c_data], [c_sb1] FROM [SENCOM] WHERE [c_hd] = '10' AND [c_id] = '06'
GO

-- 選挙人名簿: 投票区・簿冊・頁・行は 0 詰めの数字（CAST して数値順に並べる）、日付は yyyyMMdd
-- d_kanasei は d_kana から濁点・半濁点・長音を除き、小書きを大書きにした清音カナ
-- 異動: 転出（d_outjiu 11-13, d_outmday, d_mjcd, d_mad1, d_mad2）、選管 1（d_sjiu1 21 など）、
-- 選管 2（d_sjiu2 31, 33 など）、住基（d_jjiu 41-43 など）。d_dv, d_syokai は '1' で該当
CREATE TABLE [E_SENDAI] (
    [d_kojin] nvarchar(15) NOT NULL PRIMARY KEY,
    [d_gjcd] nvarchar(6) NULL,
    [d_tou] nvarchar(4) NULL,
    [d_bo] nvarchar(4) NULL,
    [d_pj] nvarchar(4) NULL,
    [d_gyo] nvarchar(4) NULL,
    [d_kana] nvarchar(60) NULL,
    [d_kanasei] nvarchar(60) NULL,
    [d_kanji] nvarchar(60) NULL,
    [d_sex] nvarchar(1) NULL,
    [d_bday] nvarchar(8) NULL,
    [d_setai] nvarchar(15) NULL,
    [d_zokugaracd] nvarchar(4) NULL,
    [d_maticd] nvarchar(6) NULL,
    [d_gad1] nvarchar(100) NULL,
    [d_gad2] nvarchar(100) NULL,
    [d_gad_banti] nvarchar(4) NULL,
    [d_gad_gou] nvarchar(4) NULL,
    [d_gad_edaban] nvarchar(3) NULL,
    [d_zok] nvarchar(2) NULL,
    [d_outmday] nvarchar(8) NULL,
    [d_outjiu] nvarchar(2) NULL,
    [d_smday1] nvarchar(8) NULL,
    [d_sjiu1] nvarchar(2) NULL,
    [d_smday2] nvarchar(8) NULL,
    [d_sjiu2] nvarchar(2) NULL,
    [d_jmday] nvarchar(8) NULL,
    [d_jjiu] nvarchar(2) NULL,
    [d_mjcd] nvarchar(6) NULL,
    [d_mad1] nvarchar(100) NULL,
    [d_mad2] nvarchar(100) NULL,
    [d_dv] nvarchar(1) NULL,
    [d_syokai] nvarchar(1) NULL
)
GO

-- 抽出一覧（sampling.aspx）が件数を数える名簿
CREATE VIEW [E_ELNOLIO] AS
SELECT * FROM [E_SENDAI]
GO

-- 台帳 2 も同じ定義
USE [SENDAI2]
GO

CREATE TABLE [SENCOM] (
    [c_hd] nvarchar(2) NOT NULL,
    [c_id] nvarchar(2) NOT NULL,
    [c_key] nvarchar(10) NOT NULL,
    [c_data] nvarchar(100) NULL,
    [c_sb1] nvarchar(200) NULL,
    PRIMARY KEY ([c_hd], [c_id], [c_key])
)
GO

CREATE VIEW [vSENCOM_性別] AS
SELECT [c_hd], [c_id], [c_key], [c_data], [c_sb1] FROM [SENCOM] WHERE [c_hd] = '10' AND [c_id] = '01'
GO

CREATE VIEW [vSENCOM_続柄] AS
SELECT [c_hd], [c_id], [c_key], [c_data], [c_sb1] FROM [SENCOM] WHERE [c_hd] = '10' AND [c_id] = '02'
GO

CREATE VIEW [vSENCOM_町丁目] AS
SELECT [c_hd], [c_id], [c_key], [c_data], [c_sb1] FROM [SENCOM] WHERE [c_hd] = '10' AND [c_id] = '03'
GO

CREATE VIEW [vSENCOM_投票区] AS
SELECT [c_hd], [c_id], [c_key], [c_data], [c_sb1] FROM [SENCOM] WHERE [c_hd] = '10' AND [c_id] = '04'
GO

CREATE VIEW [vSENCOM_選挙人属性] AS
SELECT [c_hd], [c_id], [c_key], [c_data], [c_sb1] FROM [SENCOM] WHERE [c_hd] = '10' AND [c_id] = '05'
GO

CREATE VIEW [vSENCOM_異動事由] AS
SELECT [c_hd], [c_id], [c_key], [c_data], [c_sb1] FROM [SENCOM] WHERE [c_hd] = '10' AND [c_id] = '06'
GO

CREATE TABLE [E_SENDAI] (
    [d_kojin] nvarchar(15) NOT NULL PRIMARY KEY,
    [d_gjcd] nvarchar(6) NULL,
    [d_tou] nvarchar(4) NULL,
    [d_bo] nvarchar(4) NULL,
    [d_pj] nvarchar(4) NULL,
    [d_gyo] nvarchar(4) NULL,
    [d_kana] nvarchar(60) NULL,
    [d_kanasei] nvarchar(60) NULL,
    [d_kanji] nvarchar(60) NULL,
    [d_sex] nvarchar(1) NULL,
    [d_bday] nvarchar(8) NULL,
    [d_setai] nvarchar(15) NULL,
    [d_zokugaracd] nvarchar(4) NULL,
    [d_maticd] nvarchar(6) NULL,
    [d_gad1] nvarchar(100) NULL,
    [d_gad2] nvarchar(100) NULL,
    [d_gad_banti] nvarchar(4) NULL,
    [d_gad_gou] nvarchar(4) NULL,
    [d_gad_edaban] nvarchar(3) NULL,
    [d_zok] nvarchar(2) NULL,
    [d_outmday] nvarchar(8) NULL,
    [d_outjiu] nvarchar(2) NULL,
    [d_smday1] nvarchar(8) NULL,
    [d_sjiu1] nvarchar(2) NULL,
    [d_smday2] nvarchar(8) NULL,
    [d_sjiu2] nvarchar(2) NULL,
    [d_jmday] nvarchar(8) NULL,
    [d_jjiu] nvarchar(2) NULL,
    [d_mjcd] nvarchar(6) NULL,
    [d_mad1] nvarchar(100) NULL,
    [d_mad2] nvarchar(100) NULL,
    [d_dv] nvarchar(1) NULL,
    [d_syokai] nvarchar(1) NULL
)
GO

CREATE VIEW [E_ELNOLIO] AS
SELECT * FROM [E_SENDAI]
GO
