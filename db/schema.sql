-- MT2106: schema and fixed rows of the database that replaces the suite's Oracle server.
-- Codes are integers, dates integer yyyyMMdd (ymd), amounts numeric.
DROP TABLE IF EXISTS systm, msg, tenpo, bumon, siire, maker, kisetu, tenki, urtzm, kyaku, yosan;

CREATE TABLE systm (kaisya integer PRIMARY KEY, hajime integer NOT NULL, sime integer NOT NULL);
CREATE TABLE msg (msg_no integer PRIMARY KEY, msg text NOT NULL);
CREATE TABLE tenpo (kaisya integer, tenpo integer, tenpo_nm text, PRIMARY KEY (kaisya, tenpo));
CREATE TABLE bumon (kaisya integer, bumon integer, bumon_nm text, PRIMARY KEY (kaisya, bumon));
CREATE TABLE siire (siire integer PRIMARY KEY, siire_nm text);
CREATE TABLE maker (maker integer PRIMARY KEY, maker_nm text);
CREATE TABLE kisetu (kisetu integer PRIMARY KEY, kisetu_nm text);
CREATE TABLE tenki (tenpo integer, ymd integer, tenki text, PRIMARY KEY (tenpo, ymd));
CREATE TABLE urtzm (
  tenpo integer, bumon integer, daibunrui integer, bunrui integer, class integer, syohn bigint,
  siire integer, maker bigint, tanto integer, tokui integer, itaku integer, report integer,
  reji integer, hinban text, color integer, size integer, kisetu integer, ymd integer,
  kosu numeric DEFAULT 0, urkei numeric DEFAULT 0, dkei numeric DEFAULT 0, sori numeric DEFAULT 0);
CREATE INDEX urtzm_idx_1 ON urtzm (ymd, tenpo, bumon);
CREATE TABLE kyaku (tenpo integer, bumon integer, ymd integer, ksuu numeric DEFAULT 0);
CREATE TABLE yosan (tenpo integer, bumon integer, ymd integer, b_urkei numeric DEFAULT 0, b_sori numeric DEFAULT 0);

-- 期首月 4, 締日 31 (month end)
INSERT INTO systm VALUES (1, 4, 31);

INSERT INTO msg VALUES
  (15, '該当データがありません'),
  (17, 'エラーがあります'),
  (20, '書込ができません'),
  (21, '指定されたファイル名での書込ができません'),
  (22, '書込をキャンセルしました'),
  (23, '書込を中止しました'),
  (24, 'データを取得中です'),
  (25, 'データを取得しました'),
  (26, 'ログファイル書出中です'),
  (27, 'ログファイル書出が完了しました'),
  (28, 'PDFファイルを作成しています'),
  (29, 'ファイル書込完了です'),
  (37, 'データを取得中です'),
  (90, '画面定義ファイルが読めません');
