-- CallerLoc.zip 的内容：zip 中的 SQLite 文件 CallerLoc。重建：
--   sqlite3 CallerLoc < CallerLoc.sql && zip -X CallerLoc.zip CallerLoc && rm CallerLoc
-- 号段（手机号前 7 位）和区号（010-029 三位，03xx-09xx 四位）都查 CallerLocView。
CREATE TABLE Area (code TEXT PRIMARY KEY, location TEXT, post TEXT);
CREATE TABLE Mobile (number TEXT PRIMARY KEY, code TEXT);
INSERT INTO Area VALUES ('010', '北京', '100000');
INSERT INTO Area VALUES ('021', '上海', '200000');
INSERT INTO Area VALUES ('020', '广东广州', '510000');
INSERT INTO Area VALUES ('0571', '浙江杭州', '310000');
INSERT INTO Area VALUES ('0591', '福建福州', '350000');
INSERT INTO Area VALUES ('0755', '广东深圳', '518000');
INSERT INTO Mobile VALUES ('1380010', '010');
INSERT INTO Mobile VALUES ('1391234', '021');
INSERT INTO Mobile VALUES ('1357100', '0571');
INSERT INTO Mobile VALUES ('1590591', '0591');
INSERT INTO Mobile VALUES ('1862755', '0755');
CREATE VIEW CallerLocView AS
    SELECT m.number AS number, a.code AS code, a.location AS location, a.post AS post
    FROM Mobile m JOIN Area a ON a.code = m.code
    UNION ALL
    SELECT code, code, location, post FROM Area;
