-- kob7xtpl.mdb: TblAax (TblAax.sql) and its template row, a blank customer.
INSERT INTO TblAax ([qIdz])
VALUES ('1000000000000000');
