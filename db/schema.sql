-- MT2302 部門別仕入詳細表: the tables the program reads, and the rows it needs to start.
-- PostgreSQL; load with: psql -h 127.0.0.1 -U postgres -d mt2302 -f db/schema.sql

DROP TABLE IF EXISTS SYSTM, TENPO, DBNRI, BUNRI, BUMON, TANTO, MSGMF, URTZM, YOSAN, PRTSEQ;

-- HAJIME: first month of the fiscal year; SIME: closing day, 0 = month end
CREATE TABLE SYSTM (
    KAISYA integer PRIMARY KEY,
    HAJIME integer NOT NULL,
    SIME   integer NOT NULL
);

CREATE TABLE TENPO (KAISYA integer, TENPO integer, NAME varchar(40) NOT NULL, PRIMARY KEY (KAISYA, TENPO));
CREATE TABLE DBNRI (KAISYA integer, DBNRI integer, NAME varchar(40) NOT NULL, PRIMARY KEY (KAISYA, DBNRI));
CREATE TABLE BUNRI (KAISYA integer, BUNRI integer, NAME varchar(40) NOT NULL, PRIMARY KEY (KAISYA, BUNRI));
CREATE TABLE BUMON (
    KAISYA integer,
    BUMON  integer,
    DBNRI  integer NOT NULL,
    BUNRI  integer NOT NULL,
    NAME   varchar(40) NOT NULL,
    PRIMARY KEY (KAISYA, BUMON)
);
CREATE TABLE TANTO (KAISYA integer, TANTO integer, NAME varchar(40) NOT NULL, PRIMARY KEY (KAISYA, TANTO));

CREATE TABLE MSGMF (MSGNO integer PRIMARY KEY, MSG varchar(200) NOT NULL);

-- Daily purchase totals. SIR_: purchases, SIR_H_: returns, SIR_B_: selling-price changes,
-- SIR_N_: discounts; _KOSU quantity, _UKEI selling price, _DKEI cost.
CREATE TABLE URTZM (
    KAISYA integer NOT NULL,
    TENPO  integer NOT NULL,
    HIDUKE integer NOT NULL,
    DBNRI  integer NOT NULL DEFAULT 0,
    BUNRI  integer NOT NULL DEFAULT 0,
    BUMON  integer NOT NULL DEFAULT 0,
    SIIRE  integer NOT NULL DEFAULT 0,
    MAKER  bigint  NOT NULL DEFAULT 0,
    CLASS  integer NOT NULL DEFAULT 0,
    SYOHN  bigint  NOT NULL DEFAULT 0,
    TANTO  integer NOT NULL DEFAULT 0,
    TOKUI  bigint  NOT NULL DEFAULT 0,
    ITAKU  integer NOT NULL DEFAULT 0,
    REPORT integer NOT NULL DEFAULT 0,
    REGNO  integer NOT NULL DEFAULT 0,
    SIR_KOSU   numeric(13) NOT NULL DEFAULT 0,
    SIR_UKEI   numeric(13) NOT NULL DEFAULT 0,
    SIR_DKEI   numeric(13) NOT NULL DEFAULT 0,
    SIR_H_KOSU numeric(13) NOT NULL DEFAULT 0,
    SIR_H_UKEI numeric(13) NOT NULL DEFAULT 0,
    SIR_H_DKEI numeric(13) NOT NULL DEFAULT 0,
    SIR_B_KOSU numeric(13) NOT NULL DEFAULT 0,
    SIR_B_UKEI numeric(13) NOT NULL DEFAULT 0,
    SIR_B_DKEI numeric(13) NOT NULL DEFAULT 0,
    SIR_N_KOSU numeric(13) NOT NULL DEFAULT 0,
    SIR_N_UKEI numeric(13) NOT NULL DEFAULT 0,
    SIR_N_DKEI numeric(13) NOT NULL DEFAULT 0
);
CREATE INDEX urtzm_idx_1 ON URTZM (KAISYA, HIDUKE, TENPO, BUMON);

-- Budget (cost) per store and department and day
CREATE TABLE YOSAN (
    KAISYA integer NOT NULL,
    TENPO  integer NOT NULL,
    HIDUKE integer NOT NULL,
    DBNRI  integer NOT NULL DEFAULT 0,
    BUNRI  integer NOT NULL DEFAULT 0,
    BUMON  integer NOT NULL DEFAULT 0,
    B_DKEI numeric(13) NOT NULL DEFAULT 0
);

-- The last print sequence number (1 to 999) of a company
CREATE TABLE PRTSEQ (KAISYA integer PRIMARY KEY, SEQ integer NOT NULL);

INSERT INTO SYSTM (KAISYA, HAJIME, SIME) VALUES (1, 4, 0);

INSERT INTO MSGMF (MSGNO, MSG) VALUES
 (11, '入力された担当者は登録されていません。'),
 (12, '入力に誤りがあります。'),
 (15, '該当するデータがありません。'),
 (17, '実行条件が正しくありません。'),
 (20, 'ファイルに書き込めませんでした。'),
 (21, '処理を取り消しました。'),
 (22, 'ＣＳＶファイルが使用中です。'),
 (23, 'ＰＤＦファイルが使用中です。'),
 (24, '印刷中です。'),
 (25, '印刷が終了しました。'),
 (26, 'ＣＳＶ書出し中です。'),
 (27, 'ＣＳＶ書出しが終了しました。'),
 (28, 'ＰＤＦ書出し中です。'),
 (29, 'ＰＤＦ書出しが終了しました。'),
 (37, '抽出処理中です。'),
 (90, '画面定義ファイルが読み込めません。');
