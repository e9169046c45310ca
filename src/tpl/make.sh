#!/bin/sh
# Makes the template data of the program's tpl/ folder (and the postal dictionary beside the
# program) from the SQL scripts here; run by AaxDatabase.vbproj after build with the output folder.
# The free edition's data folder datf/ is shipped filled from the template (the program fills only
# date/ itself); files already there are kept.
set -e
cd "$(dirname "$0")"
out="$1"
d="$out/tpl"
mkdir -p "$d"
rm -f "$d"/kob7x*.mdb "$d/kob7x.grp" "$out/zip39.mde"
sqlite3 "$d/kob7x000.mdb" ".read kob7x000.sql"
sqlite3 "$d/kob7xtpl.mdb" ".read TblAax.sql" ".read kob7xtpl.sql"
sqlite3 "$d/kob7x001.mdb" ".read TblAax.sql"
for n in $(seq -f %03g 2 30); do cp "$d/kob7x001.mdb" "$d/kob7x$n.mdb"; done
sqlite3 :memory: ".read kob7x.grp.sql" | iconv -f UTF-8 -t CP932 > "$d/kob7x.grp"
sqlite3 "$out/zip39.mde" ".read zip39.sql"
mkdir -p "$out/datf"
cp -n "$d"/* "$out/datf/"
