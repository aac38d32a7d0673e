-- QM1272 database (PostgreSQL): masters, product master, send table, messages, and the seed that
-- lets the program start as shipped.
DROP TABLE IF EXISTS qm_message, system_mst, tanto_mst, tenpo_mst, bumon_mst, maker_mst, class_mst,
    siire_mst, hinban_mst, sname_mst, tax_mst, syohn, syohn_send;

CREATE TABLE qm_message (no integer PRIMARY KEY, msg varchar(200) NOT NULL);
CREATE TABLE system_mst (kaisya integer PRIMARY KEY, hasu integer NOT NULL DEFAULT 0);
CREATE TABLE tanto_mst (kaisya integer, cd bigint, name varchar(40) NOT NULL,
    password integer NOT NULL DEFAULT 0, level integer NOT NULL DEFAULT 0, PRIMARY KEY (kaisya, cd));
CREATE TABLE tenpo_mst (kaisya integer, cd integer, name varchar(40) NOT NULL, PRIMARY KEY (kaisya, cd));
CREATE TABLE bumon_mst (kaisya integer, cd integer, name varchar(40) NOT NULL,
    taxno integer NOT NULL DEFAULT 0, uritax integer NOT NULL DEFAULT 0, PRIMARY KEY (kaisya, cd));
CREATE TABLE maker_mst (kaisya integer, cd integer, name varchar(40) NOT NULL, PRIMARY KEY (kaisya, cd));
CREATE TABLE class_mst (kaisya integer, cd integer, name varchar(40) NOT NULL, PRIMARY KEY (kaisya, cd));
CREATE TABLE siire_mst (kaisya integer, cd integer, name varchar(40) NOT NULL, PRIMARY KEY (kaisya, cd));
CREATE TABLE hinban_mst (kaisya integer, maker integer, hinban varchar(15), PRIMARY KEY (kaisya, maker, hinban));
CREATE TABLE sname_mst (kaisya integer, main integer, sub integer, name varchar(40) NOT NULL,
    PRIMARY KEY (kaisya, main, sub));
CREATE TABLE tax_mst (kaisya integer, cd integer, zdate integer NOT NULL DEFAULT 0,
    ritu1 numeric(5,2) NOT NULL, ritu2 numeric(5,2) NOT NULL, PRIMARY KEY (kaisya, cd));

CREATE TABLE syohn (
    kaisya integer, tenpo integer, cd bigint, scd bigint, nm varchar(50), kana varchar(32), kikaku varchar(16),
    bumon integer, maker integer, class integer, repot integer, hinban varchar(15), color varchar(10), ssize varchar(10),
    uritax integer, sirtax integer, itak integer, setkub integer, nkubn1 integer, nkubn2 integer, pbaisu integer,
    mix integer, tanaban integer, tanto bigint, syukyu integer, dosuu numeric(13,2), youryou numeric(13,2),
    irisuu numeric(13,2), tani integer, teika numeric(13,2), idkin numeric(13,2), siire integer,
    ukins numeric(13,2), ukin numeric(13,2), dkins numeric(13,2), dkin numeric(13,2),
    tukins numeric(13,2), tukin numeric(13,2), tdkins numeric(13,2), tdkin numeric(13,2), siire1 integer,
    ukins1 numeric(13,2), ukin1 numeric(13,2), dkins1 numeric(13,2), dkin1 numeric(13,2), siire2 integer,
    ukins2 numeric(13,2), ukin2 numeric(13,2), dkins2 numeric(13,2), dkin2 numeric(13,2),
    kukin1 numeric(13,2), kukin2 numeric(13,2), kukin3 numeric(13,2), udate integer, setdate integer,
    hendate integer, deldate integer, kosdate integer, kostime integer, tnmtno integer, pgmid varchar(10),
    ssdate integer, esdate integer, colono integer, sizeno integer, kisetu integer, genka integer, pres integer,
    kikakcd1 integer, kikakcd2 integer, kikakcd3 integer, kikakcd4 integer, kikakcd5 integer, kikakcd6 integer,
    hinkubn1 integer, hinkubn2 integer, zkosu numeric(13,2), zdkei numeric(13,2), zukei numeric(13,2),
    open1 varchar(10), kinkyu integer,
    PRIMARY KEY (kaisya, tenpo, cd));

-- Products waiting to be sent to the store's registers (sent = 0).
CREATE TABLE syohn_send (
    kaisya integer, tenpo integer, cd bigint, nm varchar(50), bumon integer, uritax integer,
    ukin numeric(13,2), ukins numeric(13,2), send_date integer, send_time integer, sent integer NOT NULL DEFAULT 0);

INSERT INTO qm_message VALUES
    (20, 'ＣＳＶ書出し処理を中止します。'),
    (21, 'ＣＳＶファイルはもう開かれているので中止します。'),
    (22, 'ＣＳＶファイルが存在しないため中止します。'),
    (23, 'ＰＤＦファイルが存在しないため中止します。'),
    (24, '印刷中です。'),
    (25, '印刷が終了しました。'),
    (26, 'ＣＳＶ書出し処理中です。'),
    (27, 'ＣＳＶ書出し処理が終了しました。'),
    (28, 'ＰＤＦ書出し処理中です。'),
    (29, 'ＰＤＦ書出し処理が終了しました。'),
    (90, '定義ファイルが読み込めません。');

INSERT INTO system_mst VALUES (1, 0);
INSERT INTO tanto_mst VALUES (1, 1, '本部 担当', 0, 1);
