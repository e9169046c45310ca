-- kob7x000.mdb: the settings (TblHed, TblIni, TblMas, TblPrs) and their fixed rows, holding the
-- program's defaults (AppConfig.aZza_Ini)
-- Made into tpl/kob7x000.mdb by the build (sqlite3, see AaxDatabase.vbproj). Column types follow the name
-- prefixes (q text/memo, n long, d double, b yes/no, j currency); NULL becomes the default.
CREATE TABLE TblHed (
    [qIdz] TEXT NOT NULL PRIMARY KEY,
    [qClpStrUse] MEMO NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qClpStrNme] MEMO NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qClpStrIme] MEMO NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qClpDteUse] MEMO NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qClpDteNme] MEMO NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qClpNumUse] MEMO NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qClpNumNme] MEMO NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qClpNumKta] MEMO NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qClpNumCma] MEMO NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qClpChkUse] MEMO NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qClpChkNme] MEMO NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [bUseHstRowS] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [bUseHstChkS] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [bUseHstDteLast] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [bUseHstSum] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [qHstRowS] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qHstChkS] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qHstDteLast] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qHstSum] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qExt1] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qExt2] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qExt3] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [bUseUpd] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [qUpd] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qExt4] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qExt5] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qExt6] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [bUseAahChk] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [bUseAahDte] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [bUseAahStr1] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [bUseAahStr2] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [bUseAahStr3] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [bUseAahStr4] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [bUseAahNum] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [bUseAahSum] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [qAahChk] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qAahDte] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qAahStr1] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qAahStr2] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qAahStr3] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qAahStr4] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qAahNum] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qAahSum] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [bImeAahStr1] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [bImeAahStr2] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [bImeAahStr3] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [bImeAahStr4] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [nKtaAahNum] INT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
    [nKtaAahSum] INT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
    [bCmaAahNum] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [bCmaAahSum] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [bUseXpdRow] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [bUseXpdStr] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [bUseXpdDte] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [bUseXpdNum] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [bUseXpdChk] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [qXpdStr] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qXpdDte] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qXpdNum] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qXpdChk] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [bImeXpdStr] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [nKtaXpdNum] INT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
    [bCmaXpdNum] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [qClpXpd] MEMO NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [nHedNot] INT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
    [nHedBcd] INT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
    [nHedZipZ1] INT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
    [nHedAdrZ1] INT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
    [nHedAdr2] INT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
    [nHedAdr3] INT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
    [nHedZipZ2] INT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
    [nHedAdrZ2] INT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
    [nHedNme1] INT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
    [nHedNme2] INT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
    [nHedNme3] INT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
    [nHedMal] INT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
    [nHedUrl] INT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
    [nHedTel] INT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
    [nHedSkd] INT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
    [nHedAge] INT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
    [nHedYearS] INT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
    [bExtX] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [nExtX] INT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
    [jExtX] CURRENCY NOT NULL ON CONFLICT REPLACE DEFAULT 0,
    [qExt] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qExtX] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [nUpdDte] INT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
    [nUpdTme] INT NOT NULL ON CONFLICT REPLACE DEFAULT 0
);
CREATE TABLE TblIni (
    [qIdz] TEXT NOT NULL PRIMARY KEY,
    [nCboSttAax] INT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
    [nJumpAas] INT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
    [nJumpPrv] INT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
    [nAasFixColS] INT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
    [bChkFndIme] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [bChkFndFzy] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [bChkIpfFzy] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [bChkIpfAab] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [nCboBcd] INT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
    [nBcfLen] INT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
    [bChkBcdCD] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [nCboBcfEdt] INT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
    [bChkBcfAab] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [bChkAasHis] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [bChkAasUpd] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [bChkZipPrf] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [bChkZipWid] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [bChkMovTab] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [bChkMovEnt] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [nSkdDayS] INT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
    [nCboImgMod] INT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
    [qSirCop1] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qSirCop2] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qSirCop3] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qSirPer1] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qSirPer2] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qSirPer3] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [bChkDiaFin] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [bChkCnfDel] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [qMlxMal] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qMlxNme] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qMlxTtl] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [bChkMlxNme] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [qMlxSmtp] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qMlxPort] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qMlxUsr] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qMlxPwd] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [bChkMlxBcc] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [qMlxBdy] MEMO NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [bExtX] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [nExtX] INT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
    [jExtX] CURRENCY NOT NULL ON CONFLICT REPLACE DEFAULT 0,
    [qExt] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qExtX] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [nUpdDte] INT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
    [nUpdTme] INT NOT NULL ON CONFLICT REPLACE DEFAULT 0
);
CREATE TABLE TblMas (
    [qIdz] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [nKnd] INT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
    [nRowS] INT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
    [qClp] MEMO NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [bExtX] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [nExtX] INT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
    [jExtX] CURRENCY NOT NULL ON CONFLICT REPLACE DEFAULT 0,
    [qExt] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qExtX] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [nUpdDte] INT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
    [nUpdTme] INT NOT NULL ON CONFLICT REPLACE DEFAULT 0
);
CREATE TABLE TblPrs (
    [qIdz] TEXT NOT NULL PRIMARY KEY,
    [qClp01] MEMO NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qClp02] MEMO NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qClp03] MEMO NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qClp04] MEMO NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qClp05] MEMO NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qClp06] MEMO NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qClp07] MEMO NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qClp08] MEMO NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qClp09] MEMO NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qClp10] MEMO NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qClp11] MEMO NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qClp12] MEMO NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qClp13] MEMO NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qClp14] MEMO NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qClp15] MEMO NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qClp16] MEMO NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qClp17] MEMO NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qClp18] MEMO NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qClp19] MEMO NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qClp20] MEMO NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [bExtX] YESNO NOT NULL ON CONFLICT REPLACE DEFAULT False,
    [nExtX] INT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
    [jExtX] CURRENCY NOT NULL ON CONFLICT REPLACE DEFAULT 0,
    [qExt] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [qExtX] TEXT NOT NULL ON CONFLICT REPLACE DEFAULT '',
    [nUpdDte] INT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
    [nUpdTme] INT NOT NULL ON CONFLICT REPLACE DEFAULT 0
);
INSERT INTO TblHed ([qIdz],[qClpStrUse],[qClpStrNme],[qClpStrIme],[qClpDteUse],[qClpDteNme],[qClpNumUse],[qClpNumNme],[qClpNumKta],[qClpNumCma],[qClpChkUse],[qClpChkNme],[bUseHstRowS],[bUseHstChkS],[bUseHstDteLast],[bUseHstSum],[qHstRowS],[qHstChkS],[qHstDteLast],[qHstSum],[bUseUpd],[qUpd],[bUseAahChk],[bUseAahDte],[bUseAahStr1],[bUseAahStr2],[bUseAahStr3],[bUseAahStr4],[bUseAahNum],[bUseAahSum],[qAahChk],[qAahDte],[qAahStr1],[qAahStr2],[qAahStr3],[qAahStr4],[qAahNum],[qAahSum],[bImeAahStr1],[bImeAahStr2],[bImeAahStr3],[bImeAahStr4],[bCmaAahNum],[bCmaAahSum],[bUseXpdRow],[bUseXpdStr],[bUseXpdDte],[bUseXpdNum],[bUseXpdChk],[qXpdStr],[qXpdDte],[qXpdNum],[qXpdChk],[bImeXpdStr],[bCmaXpdNum],[qClpXpd])
VALUES ('1000000000000000',
        replace('True
True
True
True
True
True
True
True
True
True
True
True
True
True
True
True
False
False
False
False
False
False
False
False
False
False
False
False
False
False
False
False
False
False
False
False
',char(10),char(13,10)),
        replace('顧客分類
顧客コード
顧客種類
郵便番号
住所1
住所2
住所3
名前1
名前2
名前3
かな
電話番号
モバイル番号
FAX番号
メールアドレス
URL
郵便番号予備
住所予備
顧客特徴

















',char(10),char(13,10)),
        replace('True
False
True
False
True
True
True
True
True
True
True
False
False
False
False
False
False
True
True
False
False
False
False
False
False
False
False
False
False
False
False
False
False
False
False
False
',char(10),char(13,10)),
        replace('True
True
False
False
False
False
False
False
False
False
False
False
',char(10),char(13,10)),
        replace('誕生日
登録日










',char(10),char(13,10)),
        replace('True
True
False
False
False
False
False
False
False
False
False
False
',char(10),char(13,10)),
        replace('初回数値
更新数値










',char(10),char(13,10)),
        replace('0
0
0
0
0
0
0
0
0
0
0
0
',char(10),char(13,10)),
        replace('True
True
True
True
True
True
True
True
True
True
True
True
',char(10),char(13,10)),
        replace('True
True
False
False
False
False
False
False
False
False
False
False
',char(10),char(13,10)),
        replace('毎年年賀状
毎年暑中見舞い










',char(10),char(13,10)),
        True,
        True,
        True,
        True,
        '履歴行数',
        '履歴チェック数',
        '履歴最後日付',
        '履歴累計数値',
        True,
        '更新日',
        True,
        True,
        True,
        True,
        True,
        True,
        True,
        True,
        'チェック',
        '日付',
        '文字1',
        '文字2',
        '文字3',
        '文字4',
        '数値',
        '累計数値',
        True,
        True,
        True,
        True,
        True,
        True,
        True,
        True,
        True,
        True,
        True,
        '拡張文字',
        '拡張日付',
        '拡張数値',
        '拡張チェック',
        True,
        True,
        (WITH RECURSIVE g(n) AS (SELECT 1 UNION ALL SELECT n+1 FROM g WHERE n<999) SELECT group_concat('拡張'||n||char(13,10),'') FROM g));
INSERT INTO TblIni ([qIdz],[nCboSttAax],[nJumpAas],[nJumpPrv],[nAasFixColS],[bChkFndIme],[bChkFndFzy],[bChkIpfFzy],[bChkIpfAab],[nCboBcd],[nBcfLen],[bChkBcdCD],[nCboBcfEdt],[bChkBcfAab],[bChkAasHis],[bChkAasUpd],[bChkZipPrf],[bChkZipWid],[bChkMovTab],[bChkMovEnt],[nSkdDayS],[nCboImgMod],[qSirCop3],[qSirPer1],[bChkDiaFin],[bChkCnfDel],[bChkMlxNme],[bChkMlxBcc])
VALUES ('1000000000000000',
        1,
        10,
        5,
        3,
        True,
        True,
        True,
        False,
        8,
        12,
        True,
        0,
        False,
        True,
        True,
        True,
        False,
        False,
        False,
        30,
        4,
        '様',
        '様',
        True,
        True,
        True,
        False);
-- TblPrs: print profiles 1 to 20 (ActionHelpers.BuildPrintSettings), alike but for the number in the title.
CREATE TEMP TABLE Prs (q);
INSERT INTO Prs VALUES (replace('ＭＳ Ｐゴシック
＜印刷書式－#＞

A4縦
2
6
84.0
38.0
5.0
4.0
			5.0	5.0	
False								000000000
False
False
False
False			45.0	11.0	64.8	20.0	0.5	255000000
			66.2	11.2	93.0	19.8	0.4	255000000
False				0.0	0.0			000000000		9
0			0.0	0.0				000000000		9
0			0.0	0.0				000000000		9
0			0.0	0.0				000000000		9
True			5.0	3.0				000000000		9
True			5.0	7.0				000000000		9
True			5.0	11.0				000000000		9
True			5.0	15.0				000000000		9
True			5.0	19.0				000000000		9
True			5.0	23.0				000000000		9
True			5.0	27.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False				0.0	0.0			000000000		9
False				0.0	0.0			000000000		9
False				0.0	0.0			000000000		9
False				0.0	0.0			000000000		9
False				0.0	0.0			000000000		9
False				0.0	0.0			000000000		9
False				0.0	0.0			000000000		9
False				0.0	0.0			000000000		9
False				0.0	0.0			000000000		9
False				0.0	0.0			000000000		9
False				0.0	0.0			000000000		9
False				0.0	0.0			000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0				000000000		9
False			0.0	0.0	0.0	0.0

False				0.0	0.0			000000000		9
False				0.0	0.0			000000000		9
False			0.0	0.0				000000000		9
False				0.0	0.0			000000000		9
False			0.0	0.0				000000000		9
',char(10),char(13,10)));
INSERT INTO TblPrs ([qIdz],[qClp01],[qClp02],[qClp03],[qClp04],[qClp05],[qClp06],[qClp07],[qClp08],[qClp09],[qClp10],[qClp11],[qClp12],[qClp13],[qClp14],[qClp15],[qClp16],[qClp17],[qClp18],[qClp19],[qClp20])
SELECT '1000000000000000',replace(q,'－#＞','－1＞'),replace(q,'－#＞','－2＞'),replace(q,'－#＞','－3＞'),replace(q,'－#＞','－4＞'),replace(q,'－#＞','－5＞'),replace(q,'－#＞','－6＞'),replace(q,'－#＞','－7＞'),replace(q,'－#＞','－8＞'),replace(q,'－#＞','－9＞'),replace(q,'－#＞','－10＞'),replace(q,'－#＞','－11＞'),replace(q,'－#＞','－12＞'),replace(q,'－#＞','－13＞'),replace(q,'－#＞','－14＞'),replace(q,'－#＞','－15＞'),replace(q,'－#＞','－16＞'),replace(q,'－#＞','－17＞'),replace(q,'－#＞','－18＞'),replace(q,'－#＞','－19＞'),replace(q,'－#＞','－20＞') FROM Prs;
