-- zip39.mde: a small postal dictionary for AccessDatabase.bMdb_ZipAdr (the program looks for
-- zip99.mde down to zip39.mde in its own folder). qZip "NNN-NNNN", qPrf the prefecture, qAdr the rest.
CREATE TABLE TblZip (
    [qZip] TEXT NOT NULL,
    [qPrf] TEXT NOT NULL,
    [qAdr] TEXT NOT NULL
);
INSERT INTO TblZip VALUES
    ('060-0001', '北海道', '札幌市中央区北一条西'),
    ('100-0001', '東京都', '千代田区千代田'),
    ('100-0005', '東京都', '千代田区丸の内'),
    ('100-0014', '東京都', '千代田区永田町'),
    ('105-0011', '東京都', '港区芝公園'),
    ('150-0002', '東京都', '渋谷区渋谷'),
    ('460-0008', '愛知県', '名古屋市中区栄'),
    ('530-0001', '大阪府', '大阪市北区梅田'),
    ('600-8216', '京都府', '京都市下京区東塩小路町'),
    ('600-8216', '京都府', '京都市下京区烏丸通七条下る東塩小路町'),
    ('812-0011', '福岡県', '福岡市博多区博多駅前');
