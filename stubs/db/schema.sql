-- Replacement for the maker's database: the tables that the replacement libraries read and write.
SET client_min_messages = warning;
DROP TABLE IF EXISTS msg, tenpo, regmf, bumon, tanto, siire, maker, bunrui, hinban, sname, syohn,
    taxmf, systm, kmf, mixmt, urtzh, urtzm, urtzt;

CREATE TABLE msg    (no int PRIMARY KEY, msg text NOT NULL);
CREATE TABLE tenpo  (kaisya int, cd int, name text NOT NULL, PRIMARY KEY (kaisya, cd));
CREATE TABLE regmf  (kaisya int, tenpo int, regno int, name text NOT NULL, PRIMARY KEY (kaisya, tenpo, regno));
CREATE TABLE bumon  (kaisya int, cd int, name text NOT NULL, uritax int NOT NULL DEFAULT 0, sirtax int NOT NULL DEFAULT 0,
                     taxno int NOT NULL DEFAULT 0, taxno_d int NOT NULL DEFAULT 0, PRIMARY KEY (kaisya, cd));
CREATE TABLE tanto  (kaisya int, cd bigint, name text NOT NULL, password int NOT NULL DEFAULT 0, level int NOT NULL DEFAULT 0,
                     PRIMARY KEY (kaisya, cd));
CREATE TABLE siire  (kaisya int, cd int, name text NOT NULL, PRIMARY KEY (kaisya, cd));
CREATE TABLE maker  (kaisya int, cd int, name text NOT NULL, PRIMARY KEY (kaisya, cd));
CREATE TABLE bunrui (kaisya int, cd int, name text NOT NULL, PRIMARY KEY (kaisya, cd));
CREATE TABLE hinban (kaisya int, maker int, hinban text, name text NOT NULL, PRIMARY KEY (kaisya, maker, hinban));
CREATE TABLE sname  (kaisya int, main int, sub int, name text NOT NULL, value1 numeric NOT NULL DEFAULT 0,
                     PRIMARY KEY (kaisya, main, sub));
CREATE TABLE syohn  (kaisya int, tenpo int, cd bigint, name text NOT NULL, bumon int NOT NULL DEFAULT 0,
                     siire int NOT NULL DEFAULT 0, maker int NOT NULL DEFAULT 0, tanto bigint NOT NULL DEFAULT 0,
                     itak int NOT NULL DEFAULT 0, hinban text NOT NULL DEFAULT '', colono int NOT NULL DEFAULT 0,
                     sizeno int NOT NULL DEFAULT 0, kisetu int NOT NULL DEFAULT 0, color text NOT NULL DEFAULT '',
                     ssize text NOT NULL DEFAULT '', uritax int NOT NULL DEFAULT 0, taxno1 int NOT NULL DEFAULT 0,
                     taxno2 int NOT NULL DEFAULT 0, taxno_d int NOT NULL DEFAULT 0, dkin numeric NOT NULL DEFAULT 0,
                     dkins numeric NOT NULL DEFAULT 0, ukin numeric NOT NULL DEFAULT 0, ukins numeric NOT NULL DEFAULT 0,
                     ukins_k2 numeric NOT NULL DEFAULT 0, PRIMARY KEY (kaisya, tenpo, cd));
CREATE TABLE taxmf  (kaisya int, cd int, name text NOT NULL, zdate int NOT NULL DEFAULT 0,
                     ritu1 numeric NOT NULL, ritu2 numeric NOT NULL, PRIMARY KEY (kaisya, cd));
CREATE TABLE systm  (kaisya int PRIMARY KEY, hasu int NOT NULL DEFAULT 0, urdengyo int NOT NULL DEFAULT 0);
CREATE TABLE kmf    (kaisya int, cd bigint, ccd bigint NOT NULL DEFAULT 0, name text NOT NULL, PRIMARY KEY (kaisya, cd));
CREATE TABLE mixmt  (kaisya int, tenpo int, cd int, name text NOT NULL, PRIMARY KEY (kaisya, tenpo, cd));

-- 売上：伝票ヘッダー、明細、集計（支払・税）
CREATE TABLE urtzh  (kaisya int, s_date int, tenpo int, regno int, kubn int, denp int, kyaku bigint, ccd bigint,
                     ddate int, tanto bigint, tnmtno int, pgmid text, created timestamp NOT NULL DEFAULT now(),
                     PRIMARY KEY (kaisya, s_date, tenpo, regno, kubn, denp));
CREATE TABLE urtzm  (kaisya int, s_date int, tenpo int, regno int, kubn int, denp int, gyo int,
                     line int, mkubn int, tanto bigint, siire int, maker int, bumon int, jan bigint, mix int, itak int,
                     taxkubn int, kosu numeric, dkin numeric, dkins numeric, urkin numeric, urkins numeric,
                     ukin numeric, ukins numeric, dkei numeric, dkeis numeric, ukei numeric, ukeis numeric,
                     urken numeric, urkes numeric, nkubn int, nebk numeric, nebks numeric, skeianbn numeric,
                     mixanbn numeric, taxanbn numeric, kykso int, kykso1 int, utime int, zkosin int, hinban text,
                     colono int, sizeno int, kisetu int, coloname text, sizename text, taxno int, taxrate numeric,
                     taxno_d int, taxrate_d numeric,
                     PRIMARY KEY (kaisya, s_date, tenpo, regno, kubn, denp, gyo));
CREATE TABLE urtzt  (kaisya int, s_date int, tenpo int, regno int, kubn int, denp int, gyo int,
                     tanto bigint, kykso int, utime int, dkubn int,
                     data1 numeric, data2 numeric, data3 numeric, data4 numeric, data5 numeric, data6 numeric,
                     data7 numeric, data8 numeric, data9 numeric, data10 numeric, data11 numeric,
                     PRIMARY KEY (kaisya, s_date, tenpo, regno, kubn, denp, gyo));
