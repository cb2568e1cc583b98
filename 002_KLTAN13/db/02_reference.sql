-- Reference rows the code reads before it can run at all. Loaded by scripts/db after
-- 01_schema_*.sql into a new database. Each value says where in the code it comes from.

-- Eras. ClsCommon2.GetWareki/GetWarekiR/GetGengou (and the same-shaped copies in ClsSumm, ClsSummn,
-- ClsKousin, ClsGTenki, FPDCLASSg, FPDCLASSnH30, NanClass, LanvotroClass) pick the row with
-- SDATE <= date <= EDATE, show GENGO and count the era year as year - year(SDATE) + 1; the prints
-- left-join GENGO the same way. The ranges must not overlap (one row per date) and must cover every
-- date the menus show (TMENU: GetWareki(gﾈﾝﾄﾞ), GetWarekiR(DateAdd("yyyy", -5 .. 5, gﾈﾝﾄﾞ))).
-- Start dates are the eras' official first days; each EDATE is the day before the next era.
INSERT INTO GENGO (GENGO, SDATE, EDATE) VALUES
  ('明治', '1868-01-25', '1912-07-29'),
  ('大正', '1912-07-30', '1926-12-24'),
  ('昭和', '1926-12-25', '1989-01-07'),
  ('平成', '1989-01-08', '2019-04-30'),
  ('令和', '2019-05-01', '9999-12-31');

-- GetSeireki (ClsCommon2, ClsKousin, ClsGTenki): SDATE <= 'yyMMdd' <= EDATE on the era-relative
-- date, western year = era year + ADDNEN ("050401" with ADDNEN 2018 gives 2023, its comment). Only
-- one era fits this form, since two-digit era dates of different eras overlap: 令和, from its
-- first day (01/05/01).
INSERT INTO GENGO2 (SDATE, EDATE, ADDNEN) VALUES ('010501', '991231', 2018);

-- Settings (FDGTMENU/FDNTMENU4 MIENAI_SET_FIRST, FPDCLASSg): SYSTEM 1 is the insurer-side
-- operation (運用 = "1" shows the 市町村 upload FileUp市; 2 and 3 are the prefecture's), which is
-- what a login with an insurer's HCD uses. NETREPORT/NETWORK left empty: no reporting over the
-- network ("1" turns it on), so the compressed-file option stays hidden. NETSELECT is only carried
-- from page to page.
INSERT INTO 運用環境 (SYSTEM, NETSELECT, NETREPORT, NETWORK) VALUES (1, NULL, NULL, NULL);

-- Offsets from era years/months in exchange files to western ones.
--   和暦西暦変換変数 1988: era years of 20 and above are 平成 (NanClass.NANFD作: "平成だと1988"; 20 + 1988 = 2008)
--   和暦西暦変数年   2018: era years below 20 are 令和 (NanClass: used when NENDO < 20; 5 + 2018 = 2023)
--   和暦西暦変数月用 198800: yyMM of 2104 and above are 平成 (FDGTMENU3/LanvotroClass: 3104 + 198800 = 201904)
--   和暦西暦変数月   201800: yyMM below 2104 are 令和 (0105 + 201800 = 201905)
INSERT INTO WORK変数 (和暦西暦変換変数, 和暦西暦変数年, 和暦西暦変数月用, 和暦西暦変数月)
  VALUES (1988, 2018, 198800, 201800);

-- 大区分M/中区分M: no rows. Only the 一覧表 prints read them, through left joins for the group
-- names (ClsPrint's 事V/事N prints), so a missing name prints empty; the code fixes no names for the groups.
-- 報告マスタ rows belong to each insurer (TCD, HCD): see example_data.sql.
