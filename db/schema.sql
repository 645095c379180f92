-- SK5006 のデータベース (PostgreSQL)。元の Oracle の表のうち、このプログラムが読み書きするものだけ。
-- 日付は整数 yyyymmdd、コードは整数、商品CD (JAN) は bigint。
-- psql -v ON_ERROR_STOP=1 -d sk5006 -f db/schema.sql

-- システム・マスタ類
CREATE TABLE systm  (kaisya int PRIMARY KEY, hajime smallint NOT NULL, sime smallint NOT NULL);   -- 期首月 / 締日
CREATE TABLE tenpo_grup (kaisya int, grup int, nm varchar(40) NOT NULL, PRIMARY KEY (kaisya, grup)); -- 店舗グループ
CREATE TABLE tenpo  (kaisya int, cd int, nm varchar(40) NOT NULL, grup int NOT NULL DEFAULT 0,
                     bukacd smallint NOT NULL DEFAULT 0,               -- 1 = 本部, 0 = 店舗
                     PRIMARY KEY (kaisya, cd));
CREATE TABLE bumon  (kaisya int, cd int, nm varchar(40) NOT NULL, PRIMARY KEY (kaisya, cd));
CREATE TABLE maker  (kaisya int, cd int, nm varchar(40) NOT NULL, PRIMARY KEY (kaisya, cd));
CREATE TABLE tanto  (kaisya int, cd int, nm varchar(40) NOT NULL, PRIMARY KEY (kaisya, cd));
CREATE TABLE sname  (kaisya int, main smallint, cd int, nm varchar(40) NOT NULL,  -- main 8 カラー, 6 サイズ, 3 シーズン
                     PRIMARY KEY (kaisya, main, cd));
CREATE TABLE syohn  (kaisya int, cd bigint,                            -- cd = 商品CD = JAN
                     hinban varchar(15) NOT NULL, nm varchar(40) NOT NULL,
                     colono int NOT NULL DEFAULT 0, sizeno int NOT NULL DEFAULT 0,
                     bumon int NOT NULL, maker int NOT NULL DEFAULT 0, kisetu int NOT NULL DEFAULT 0,
                     ukin numeric(11,0) NOT NULL DEFAULT 0, dkin numeric(11,2) NOT NULL DEFAULT 0,
                     ssdate int NOT NULL DEFAULT 0, esdate int NOT NULL DEFAULT 0,
                     PRIMARY KEY (kaisya, cd));
CREATE INDEX syohn_hinban ON syohn (kaisya, hinban);

-- 売上・仕入・移動・在庫
CREATE TABLE uriage (kaisya int, tenpo int, udate int, cd bigint,      -- 売上 (返品はマイナス)
                     kosu int NOT NULL, urkin numeric(13,2) NOT NULL, nebiki numeric(13,2) NOT NULL DEFAULT 0);
CREATE TABLE siire  (kaisya int, tenpo int, sdate int, cd bigint,      -- 仕入
                     kbn smallint NOT NULL DEFAULT 0,                  -- 0 仕入, 1 仕入先への返品
                     kosu int NOT NULL);
CREATE TABLE idou   (kaisya int, idate int, from_tenpo int, to_tenpo int, cd bigint, kosu int NOT NULL); -- 店間移動
CREATE TABLE zaiko  (kaisya int, tenpo int, zdate int, cd bigint,      -- 在庫の増減
                     kbn smallint NOT NULL DEFAULT 0,                  -- 0 在庫登録, 1 ロス
                     kosu int NOT NULL);
CREATE INDEX uriage_k ON uriage (kaisya, cd, udate);  CREATE INDEX siire_k ON siire (kaisya, cd, sdate);
CREATE INDEX idou_k   ON idou   (kaisya, cd, idate);  CREATE INDEX zaiko_k ON zaiko (kaisya, cd, zdate);

-- 分配・移動指示 (BFLAG 3 本部在庫フォロー, 4 店間移動)
CREATE TABLE bunpai (kaisya int, bflag smallint, denp int, mgyo int, gyo int,
                     sdate int NOT NULL, tenpo int NOT NULL, outtenpo int NOT NULL,
                     hinban varchar(15) NOT NULL, colono int NOT NULL, sizeno int NOT NULL,
                     jan bigint NOT NULL DEFAULT 0, kosu int NOT NULL, prdate int NOT NULL DEFAULT 0,
                     tnmtno int, pgmid varchar(10),
                     PRIMARY KEY (kaisya, bflag, denp, mgyo, gyo));
CREATE SEQUENCE bunpai_denp_seq MINVALUE 1;                            -- 移動連番

-- メッセージ
CREATE TABLE msg    (no int PRIMARY KEY, msg varchar(200) NOT NULL);
-- FncGET_MSG(a, b) の文言。a → mstrMsg_1, b → mstrMsg_2 (b = 0 は "")。
-- 157 は配分・移動の件名で、14/38/20/84 が続く (157 & n & 84 は件数をはさむ)。
-- 103/111 は項目名で 60 が続く。103 & 17 は 17 だけが表示される。18 の後に 62 & "10" & 63 が続く。
INSERT INTO msg (no, msg) VALUES
  (0,   ''),
  (14,  '更新します。よろしいですか？'),
  (15,  '該当するデータがありません。'),
  (17,  '選択に誤りがあります。'),
  (18,  '出力する列数が帳票の印字できる列数を超えています。'),
  (20,  '書き込み中にエラーが発生しました。'),
  (21,  '書出しを中止しました。'),
  (22,  'ＣＳＶファイルの上書きを中止しました。'),
  (23,  'ＰＤＦファイルの上書きを中止しました。'),
  (24,  '印刷中です。しばらくお待ち下さい。'),
  (25,  '印刷が終了しました。'),
  (26,  'ＣＳＶファイルの書出し先を指定して下さい。'),
  (27,  'ＣＳＶファイルの書出しが終了しました。'),
  (28,  'ＰＤＦファイルの書出し先を指定して下さい。'),
  (29,  'ＰＤＦファイルを作成中です。しばらくお待ち下さい。'),
  (37,  '集計中です。しばらくお待ち下さい。'),
  (38,  '更新中です。しばらくお待ち下さい。'),
  (60,  'を入力して下さい。'),
  (62,  '印字されるのは先頭から '),
  (63,  ' 件目までです。'),
  (84,  ' 件を更新しました。'),
  (90,  '画面定義ファイル (INI\SK5006_ｱｲﾃﾑ別ﾍﾞｽﾄ品番.xml) を読み込めませんでした。'),
  (103, '店舗コード'),
  (111, 'アイテム区分'),
  (157, '配分・移動データ：');
