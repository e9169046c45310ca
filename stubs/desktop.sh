#!/usr/bin/env bash
# Stands in for: what the Windows shell keeps for the program's hand-offs: Windows Explorer on the
# path (stubs/EXPLORER.EXE, copied to /usr/local/bin under the name the code starts), the default
# browser (Debian's netsurf-gtk, for web pages and HTML files) and the default mail program (sylpheed,
# the mailto: handler), set for every user in /etc/xdg/mimeapps.list, which xdg-open reads.
set -eu
cd "$(dirname "$0")"
install -m 755 EXPLORER.EXE /usr/local/bin/EXPLORER.EXE
XDG_CONFIG_HOME=/etc/xdg xdg-mime default netsurf-gtk.desktop x-scheme-handler/http x-scheme-handler/https text/html
XDG_CONFIG_HOME=/etc/xdg xdg-mime default sylpheed.desktop x-scheme-handler/mailto
