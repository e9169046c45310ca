#!/usr/bin/env bash
# Stand-in for a printer (a printer is a device): CUPS with its PDF printer (Debian's cups and
# printer-driver-cups-pdf), made this machine's default, so that Mono's printing and print preview
# have a printer to work with. A print lands as a PDF file in cups-pdf's output folder
# (/var/spool/cups-pdf/ANONYMOUS or ~/PDF). Idempotent and quick when already running.
set -u
# (a cupsd that was just stopped may still hold its socket: the new one is started again until one runs)
for i in $(seq 40); do
    lpstat -r 2>/dev/null | grep -q "is running" && break
    [ $((i % 4)) = 1 ] && /usr/sbin/cupsd
    sleep 0.5
done
lpstat -p PDF >/dev/null 2>&1 || lpadmin -p PDF -v cups-pdf:/ -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd -E 2>/dev/null
lpadmin -d PDF >/dev/null 2>&1
lpstat -p PDF >/dev/null 2>&1
