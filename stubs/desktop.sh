#!/usr/bin/env bash
# Stands in for: what the Windows shell keeps for the program's hand-offs: the default browser
# (Debian's netsurf-gtk, for web pages and HTML files) and the default mail program (sylpheed, the
# mailto: handler), set for every user in /etc/xdg/mimeapps.list, which xdg-open reads.
set -eu
XDG_CONFIG_HOME=/etc/xdg xdg-mime default netsurf-gtk.desktop x-scheme-handler/http x-scheme-handler/https text/html
XDG_CONFIG_HOME=/etc/xdg xdg-mime default sylpheed.desktop x-scheme-handler/mailto
