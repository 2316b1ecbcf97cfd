-- Sample masters and purchases for the tests and for trying the program (company 1).
-- Load after db/schema.sql: psql -h 127.0.0.1 -U postgres -d mt2302 -f tests/data/sample.sql

INSERT INTO TENPO (KAISYA, TENPO, NAME) VALUES (1, 1, '本店'), (1, 2, '駅前店'), (1, 3, '郊外店'), (2, 1, '別会社店');
INSERT INTO DBNRI (KAISYA, DBNRI, NAME) VALUES (1, 1, '食品'), (1, 2, '日用品');
INSERT INTO BUNRI (KAISYA, BUNRI, NAME) VALUES (1, 11, '生鮮'), (1, 12, '加工食品'), (1, 21, '洗剤');
INSERT INTO BUMON (KAISYA, BUMON, DBNRI, BUNRI, NAME) VALUES
 (1, 101, 1, 11, '青果'), (1, 102, 1, 11, '鮮魚'), (1, 121, 1, 12, '菓子'), (1, 211, 2, 21, '衣料用洗剤');
INSERT INTO TANTO (KAISYA, TANTO, NAME) VALUES (1, 1, '山田'), (1, 42, '佐藤');

-- This year (November 2026) and a year before (November 2025). Returns are negative.
INSERT INTO URTZM (KAISYA, TENPO, HIDUKE, DBNRI, BUNRI, BUMON, SIR_KOSU, SIR_UKEI, SIR_DKEI,
                   SIR_H_KOSU, SIR_H_UKEI, SIR_H_DKEI, SIR_B_KOSU, SIR_B_UKEI, SIR_B_DKEI,
                   SIR_N_KOSU, SIR_N_UKEI, SIR_N_DKEI) VALUES
 (1, 1, 20261110, 1, 11, 101, 100, 20000, 14000, -10, -2000, -1400, 0, -500, 0, 0, 0, -300),
 (1, 1, 20261115, 1, 11, 101,  50, 10000,  7000,   0,     0,     0, 0,    0, 0, 0, 0,    0),
 (1, 1, 20261115, 1, 11, 102,  30,  9000,  6000,  -5, -1500, -1000, 0,    0, 0, 0, 0, -200),
 (1, 1, 20261120, 1, 12, 121,  80,  8000,  5600,   0,     0,     0, 0, -400, 0, 0, 0,    0),
 (1, 2, 20261112, 1, 11, 101,  40,  8000,  5600,   0,     0,     0, 0,    0, 0, 0, 0,    0),
 (1, 2, 20261118, 2, 21, 211,  60, 18000, 12000,  -6, -1800, -1200, 0, -600, 0, 0, 0, -100),
 (1, 1, 20261031, 1, 11, 101, 999, 99900, 69900,   0,     0,     0, 0,    0, 0, 0, 0,    0),
 (2, 1, 20261115, 1, 11, 101, 777, 77700, 54300,   0,     0,     0, 0,    0, 0, 0, 0,    0),
 (1, 1, 20251110, 1, 11, 101,  80, 16000, 11200,   0,     0,     0, 0,    0, 0, 0, 0,    0),
 (1, 1, 20251115, 1, 11, 102,  40, 12000,  8000,   0,     0,     0, 0,    0, 0, 0, 0,    0),
 (1, 2, 20251118, 2, 21, 211,  50, 15000, 10000,  -5, -1500, -1000, 0,    0, 0, 0, 0,    0);

INSERT INTO YOSAN (KAISYA, TENPO, HIDUKE, DBNRI, BUNRI, BUMON, B_DKEI) VALUES
 (1, 1, 20261101, 1, 11, 101, 20000),
 (1, 1, 20261101, 1, 11, 102,  5000),
 (1, 2, 20261101, 1, 11, 101,  4000),
 (1, 2, 20261101, 2, 21, 211, 10000);
