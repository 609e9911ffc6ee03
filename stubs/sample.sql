-- Sample rows for a first start and a new user's tries: company 1, store 1.
INSERT INTO TANTO VALUES (1, 1, '山田　太郎', 0, 1), (1, 2, '鈴木　花子', 1234, 2);
INSERT INTO MAKER VALUES (1, 10, 'サンプルブランド'), (1, 20, 'テストブランド'), (1, 30, '見本ブランド');
-- switches: 398 price with tax (0 = UKIN), 49 colour names (0 = SNAME 8), 50 size names (0 = SNAME 6)
INSERT INTO SNAME VALUES (1, 999, 398, '売価種別', 0), (1, 999, 49, 'カラー名称種別', 0),
 (1, 999, 50, 'サイズ名称種別', 0),
 (1, 8, 1, 'ホワイト', 0), (1, 8, 2, 'ブラック', 0), (1, 8, 3, 'ネイビー', 0),
 (1, 6, 1, 'Ｓ', 0), (1, 6, 2, 'Ｍ', 0), (1, 6, 3, 'Ｌ', 0);
INSERT INTO BUMON VALUES (1, 100, 1);
INSERT INTO TAXMF VALUES (1, 1, 0, 1, 10, 10);
-- A1001: TYPE 0 (13-digit codes), B2002: TYPE 1 (12 and 11 digits), C3003: TYPE 2 (no product)
INSERT INTO HINBAN VALUES (1, 10, 'A1001', 'ベーシックＴシャツ', '白', 100, 1900),
 (1, 20, 'C3003', 'デニムパンツ', '紺', 100, 4800);
INSERT INTO SYOHN VALUES
 (1, 1, 4901234567894, 'A1001', 10, '白', 1, 'S', 1, 1900, 2090),
 (1, 1, 4901234567900, 'A1001', 10, '白', 1, 'M', 2, 1900, 2090),
 (1, 1, 4901234567917, 'A1001', 10, '黒', 2, 'M', 2, 1900, 2090),
 (1, 1, 123456789012, 'B2002', 20, '紺', 3, 'L', 3, 2500, 2750),
 (1, 1, 12345678905, 'B2002', 20, '紺', 3, 'M', 2, 2500, 2750);
