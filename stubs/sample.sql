-- Sample data for company 1: three stores, 180 products with figures in each store.
-- Loaded by stubs/mariadb-start.sh (MariaDB, ORACLE sql_mode; seq_* tables are MariaDB's).
INSERT INTO TENPO (KAISYA, TENPOCD, TENPONM) VALUES (1, 101, '本店'), (1, 102, '駅前店'), (1, 103, '郊外店');

INSERT INTO IDX005_M2 (KAISYA, MAKER, HINBAN, TENPO, ARARI, KOSU, URKEI)
SELECT 1, 10 + MOD(p.seq, 7), 'A' || LPAD(p.seq, 4, '0'), 100 + t.seq,
       MOD(p.seq * 7919 + t.seq * 3571, 300000), MOD(p.seq * 37 + t.seq * 11, 200),
       MOD(p.seq * 6151 + t.seq * 2713, 900000) + 10000
  FROM seq_1_to_180 p, seq_1_to_3 t;

INSERT INTO SNAME (KAISYA, MAIN, SUB, NM2, VALUE1) VALUES
  (1, 999, 48, 'JANコード頭文字', 49),
  (1, 999, 329, @IMGURL, 0),
  (1, 999, 330, 'メーカー・仕入先切替', 0);

INSERT INTO SYSTM (KAISYA, HAJIME, SIME, IDDENGYO) VALUES (1, 4, 31, 0);

INSERT INTO MSG (KAISYA, MSGNO, MSG) VALUES
  (1, 20, '選択されませんでした。'),
  (1, 21, 'ファイル名を入力してください。'),
  (1, 23, 'ファイルは既に存在します。'),
  (1, 26, '準備中です。'),
  (1, 27, '書き出しました。');
