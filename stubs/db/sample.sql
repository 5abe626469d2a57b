-- Sample data for the stand-in database (PostgreSQL only): two stores, three departments and the
-- fiscal years 2025 and 2026 (期首 4), computed from the month so that tests can work the figures out.
-- m is the month number from 2025-04 (0 to 23), s the store, d the department.
CREATE VIEW DUAL AS SELECT 'X'::VARCHAR(1) AS DUMMY;

INSERT INTO TENGYO VALUES (1, '本店'), (2, '駅前店');
INSERT INTO TENPO VALUES (101, '衣料'), (102, '食品'), (103, '雑貨');
INSERT INTO BUMON VALUES (10, '婦人'), (20, '生鮮'), (30, '日用品');
INSERT INTO SIIRE VALUES (1001, '東京商事'), (1002, '大阪物産'), (1003, '名古屋卸');
INSERT INTO MAKER VALUES (1, '自社');
INSERT INTO KISETU VALUES (1, '春夏'), (2, '秋冬');

CREATE TEMPORARY TABLE cell AS
SELECT m, s, d, (d - 100) * 10 AS bumon, 1000 + d - 100 AS siire,
       CAST(TO_CHAR(DATE '2025-04-01' + m * INTERVAL '1 month', 'YYYYMM') AS INTEGER) * 100 AS ym
FROM generate_series(0, 23) m, generate_series(1, 2) s, generate_series(101, 103) d;

-- Opening balance before the first fiscal year.
INSERT INTO zaitz SELECT 20250331, s, d, 1, (d - 100) * 10, 1000 + d - 100, 1, 2000000 * s + 100000 * (d - 100)
FROM generate_series(1, 2) s, generate_series(101, 103) d;
-- Sales on the 10th and the 25th, cost 70 % of retail.
INSERT INTO urtzm SELECT ym + 10, s, d, 1, bumon, siire, 600000 * s + 10000 * m + 1000 * (d - 100), 420000 * s + 7000 * m + 700 * (d - 100) FROM cell;
INSERT INTO urtzm SELECT ym + 25, s, d, 1, bumon, siire, 400000 * s, 280000 * s FROM cell;
INSERT INTO sitzm SELECT ym + 5, s, d, 1, bumon, siire, 650000 * s + 5000 * m FROM cell;
INSERT INTO idotz SELECT ym + 15, s, d, 1, bumon, siire, 10000 * (d - 102) FROM cell;
INSERT INTO zaitz SELECT ym + 28, s, d, 1, bumon, siire, 4, 3000 * s FROM cell;
INSERT INTO eigyz SELECT ym + 15, s, d, 400 * s + 10 * (d - 100), 1600 * s + 20 * (d - 100) FROM cell;
INSERT INTO keihz SELECT ym + 20, s, d, k, 10000 * s * k FROM cell, generate_series(1, 4) k;
INSERT INTO yosaz SELECT ym + 28, s, d, 1100000 * s, 700000 * s, 330000 * s FROM cell WHERE m >= 12;
