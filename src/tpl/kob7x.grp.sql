-- kob7x.grp: the group file, one line per group 1 to 999: nCla TAB qCla TAB qGrp TAB nFilS TAB CRLF,
-- with the default names of AppConfig.aZza_Ini. Printed by sqlite3, then saved as Shift_JIS by the build.
WITH RECURSIVE g(n) AS (SELECT 1 UNION ALL SELECT n + 1 FROM g WHERE n < 999)
SELECT '0' || char(9) || char(9) || '＜グループ' || n || '＞' || char(9) || '0' || char(9) || char(13) FROM g;
