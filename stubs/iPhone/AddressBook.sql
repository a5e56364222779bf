-- The sample iPhone's address book: sqlite3 sample/private/var/mobile/Library/AddressBook/AddressBook.sqlitedb < AddressBook.sql
-- Only the iPhone OS AddressBook tables and columns that ContactDB (part 002) reads.
-- Birthday is seconds since 2001-01-01 00:00 UTC. ABMultiValue.property: 3 phone, 4 e-mail,
-- 5 address (its parts in ABMultiValueEntry), 22 home page; label is a ROWID of ABMultiValueLabel.
PRAGMA page_size = 1024;
CREATE TABLE ABPerson (ROWID INTEGER PRIMARY KEY AUTOINCREMENT, First TEXT, Last TEXT, Organization TEXT, Note TEXT, Birthday TEXT, JobTitle TEXT, Nickname TEXT, Prefix TEXT, Suffix TEXT);
CREATE TABLE ABMultiValue (UID INTEGER PRIMARY KEY, record_id INTEGER, property INTEGER, identifier INTEGER, label INTEGER, value TEXT);
CREATE TABLE ABMultiValueLabel (value TEXT, UNIQUE(value));
CREATE TABLE ABMultiValueEntry (parent_id INTEGER, key INTEGER, value TEXT, UNIQUE(parent_id, key));
CREATE TABLE ABMultiValueEntryKey (value TEXT, UNIQUE(value));

INSERT INTO ABMultiValueLabel (ROWID, value) VALUES (1, '_$!<Mobile>!$_'), (2, '_$!<Home>!$_'), (3, '_$!<Work>!$_'), (4, '_$!<Main>!$_'), (5, '_$!<WorkFAX>!$_'), (6, '_$!<Pager>!$_'), (7, 'iPhone'), (8, '_$!<HomePage>!$_');
INSERT INTO ABMultiValueEntryKey (ROWID, value) VALUES (1, 'Street'), (2, 'City'), (3, 'State'), (4, 'ZIP'), (5, 'Country'), (6, 'CountryCode');

INSERT INTO ABPerson (ROWID, First, Last, Organization, Note, Birthday, JobTitle, Nickname, Prefix, Suffix) VALUES
 (1, '三', '张', '示例公司', '老同学', '-650894400', '经理', '小张', NULL, NULL),
 (2, 'John', 'Smith', 'Example Ltd', NULL, '-794059200', 'Engineer', NULL, 'Dr.', 'Jr.'),
 (3, NULL, 'Li', NULL, NULL, NULL, NULL, NULL, NULL, NULL),
 (4, NULL, 'Li', NULL, NULL, NULL, NULL, NULL, NULL, NULL),
 (5, '五', '王', NULL, NULL, NULL, NULL, NULL, NULL, NULL);

INSERT INTO ABMultiValue (UID, record_id, property, identifier, label, value) VALUES
 (1, 1, 3, 0, 1, '13800000001'),
 (2, 1, 3, 1, 2, '010-62345678'),
 (3, 1, 3, 2, 3, '010-87654321'),
 (4, 1, 3, 3, 4, '400-800-0001'),
 (5, 1, 4, 0, 4, 'zhang@example.com'),
 (6, 1, 4, 1, 2, 'zhangsan@example.net'),
 (7, 1, 5, 0, 2, NULL),
 (8, 1, 22, 0, 8, 'http://zhang.example.com/'),
 (9, 1, 22, 1, 8, 'http://work.example.com/zhang'),
 (10, 1, 22, 2, 8, 'http://third.example.com/'),
 (11, 2, 3, 0, 7, '+1 555 0100'),
 (12, 2, 3, 1, 5, '+1 555 0101'),
 (13, 2, 3, 2, 6, '+1 555 0102'),
 (14, 2, 4, 0, 3, 'john@example.org'),
 (15, 2, 5, 0, 3, NULL),
 (16, 3, 3, 0, 1, '13900000003'),
 (17, 4, 3, 0, 1, '13900000004'),
 (18, 5, 3, 0, 1, '13700000005');

INSERT INTO ABMultiValueEntry (parent_id, key, value) VALUES
 (7, 1, '中关村大街1号'), (7, 2, '北京'), (7, 3, '北京'), (7, 4, '100080'), (7, 5, '中国'), (7, 6, 'cn'),
 (15, 1, '1 Infinite Loop'), (15, 2, 'Cupertino'), (15, 3, 'CA'), (15, 4, '95014'), (15, 5, 'United States'), (15, 6, 'us');
