#!/usr/bin/env bash
# Stand-in for a printer (a printer is a device): CUPS with its PDF printer (Debian's cups and
# printer-driver-cups-pdf), made this machine's default, so that Mono's printing and print preview
# have a printer to work with. A print lands as a PDF file in cups-pdf's output folder
# (/var/spool/cups-pdf/ANONYMOUS or ~/PDF). Idempotent and quick when already running.
set -u
lpstat -r >/dev/null 2>&1 || { /usr/sbin/cupsd; for i in 1 2 3 4 5 6 7 8 9 10; do lpstat -r >/dev/null 2>&1 && break; sleep 0.5; done; }
lpstat -p PDF >/dev/null 2>&1 || lpadmin -p PDF -v cups-pdf:/ -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd -E 2>/dev/null
lpadmin -d PDF >/dev/null 2>&1
lpstat -p PDF >/dev/null 2>&1
