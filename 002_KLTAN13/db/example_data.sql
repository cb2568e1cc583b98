-- A small example for trying the program: one prefecture and three insurers. Not loaded by
-- scripts/db (the name starts with no digit); the web start command loads it into a new database.
--
-- Login values that fit (cookie klparam = "userid,tcd,hcd,yyyy/MM/dd,nendo,div,ken,gap,dbno"):
--   tcd 13, hcd 1, 2 or 301 (0 is the prefecture's own row), any month as yyyy/MM/01,
--   nendo = January 1 of its year (of the year before for January to May, as TMENU works it out),
--   div 0, ken 0, gap 0, dbno 1 (Session("DSN") = "kl001", a DSN in db/odbc.ini), e.g.
--   klparam=user01,13,1,2024/04/01,2023/01/01,0,0,0,1
-- The insurer names are made up.

-- TMENU/TKMENU/TGMENU/TNMENU show TNM by TCD.
INSERT INTO 都道府県ﾏｽﾀ (TCD, TNM) VALUES (13, '東京都');

-- TMENU and the menus show HNM by HCD. HCD 0 is the prefecture's own row (GSK集/NSK集 read
-- HCD = 0); 1-299 are the insurers whose reports start three months back, 300-887 those that
-- start two months back (ClsPrint's 事V/事N prints) and that the 'B' status rows cover (LanvotroClass.HT作).
-- SEL = 1: chosen for the batch runs (CHKOK, NanClass). OLDHCD 0: the prints show HCD.
-- DIV: the one-digit code the exchange files carry for an insurer.
INSERT INTO 保険者マスタ (TCD, HCD, OLDHCD, DIV, SEL, TNM, HNM) VALUES
  (13,   0, 0, 0, 0, '東京都', '東京都'),
  (13,   1, 0, 1, 1, '東京都', '見本市'),
  (13,   2, 0, 1, 1, '東京都', '見本町'),
  (13, 301, 0, 2, 1, '東京都', '見本国民健康保険組合');

-- Every example insurer reports monthly and annually (G_FPD/N_FPD = 1 puts its rows into the
-- exchange files) and counts in the prefecture's status (G_ADD/N_ADD <> 0).
INSERT INTO 報告マスタ (TCD, HCD, G_FPD, N_FPD, G_ADD, N_ADD) VALUES
  (13,   1, 1, 1, 1, 1),
  (13,   2, 1, 1, 1, 1),
  (13, 301, 1, 1, 1, 1);
