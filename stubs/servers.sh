#!/usr/bin/env bash
# Stand-in for the vendor's servers that CloudSync, CheckMaintenance, b_Upx2, n_ZipAdrUpd and
# b_WebHttpGet reach (AppConfig's addresses):
#   ftp.vendor.example   FTP  (port 21)  cloud data, locks, logs, shared message  -> python3-pyftpdlib
#   www./cloud.vendor.example HTTPS (443) maintenance notice, updater, account files,
#                                          postal dictionary                      -> python3's http.server
#   smtp.vendor.example  SMTP (port 587) mail                                      -> python3-aiosmtpd
# Debian's own servers on 127.0.0.1 over stubs/ftp (FTP root; its public_html is the web root, as
# on the vendor's host) and stubs/mail (received mail, a Maildir). The names *.vendor.example point
# at 127.0.0.1 in /etc/hosts, and the certificate made here is trusted system-wide (Mono too,
# through Debian's ca-certificates-mono hook). The web server takes GET only: the licence
# registration (a POST) is refused. Idempotent; quick when the servers already run.
set -eu
cd "$(dirname "$0")"
S=$PWD
PY=/usr/bin/python3
mkdir -p run
exec 9> /tmp/vendor-example-standin.lock
flock 9
up() { (exec 3<>"/dev/tcp/127.0.0.1/$1") 2>/dev/null; }

# Names
grep -q "ftp.vendor.example" /etc/hosts ||
    echo "127.0.0.1 www.vendor.example cloud.vendor.example ftp.vendor.example smtp.vendor.example" >> /etc/hosts

# Certificate: one per machine (whichever worktree starts the servers), a CA of this machine and
# the servers' certificate for *.vendor.example; the CA joins the system's trust store
C=/etc/ssl/vendor-example-standin
if [ ! -s $C/srv.crt ]; then
    mkdir -p $C
    openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj "/CN=vendor.example stand-in CA" \
        -keyout $C/ca.key -out $C/ca.crt 2>/dev/null
    openssl req -newkey rsa:2048 -nodes -subj "/CN=www.vendor.example" \
        -keyout $C/srv.key -out $C/srv.csr 2>/dev/null
    printf "subjectAltName=DNS:vendor.example,DNS:*.vendor.example\n" > $C/srv.ext
    openssl x509 -req -in $C/srv.csr -CA $C/ca.crt -CAkey $C/ca.key -CAcreateserial -days 3650 \
        -extfile $C/srv.ext -out $C/srv.crt 2>/dev/null
fi
if ! cmp -s $C/ca.crt /usr/local/share/ca-certificates/vendor-example-standin-ca.crt; then
    cp $C/ca.crt /usr/local/share/ca-certificates/vendor-example-standin-ca.crt
    update-ca-certificates > /dev/null 2>&1
fi

# Folders and what the code fetches
W=ftp/public_html
mkdir -p $W/kob7/evr/aco $W/kob7/evr/log $W/kob7/evr/dat $W/kob7/evr/bak  \
         $W/kob7/sky/aco $W/kob7/sky/log $W/kob7/sky/dat $W/kob7/spd \
         $W/kob6/aco $W/kob6/dat $W/upx/kob7 $W/upy mail/new mail/cur mail/tmp
[ -e $W/kob7/kob7mnt.dat ] || : > $W/kob7/kob7mnt.dat
ver=$(sed -n 's/.*z1AppVer *= *"\(........\).*/\1/p' ../src/AppConfig.vb)
[ -s $W/upx/kob7/kob7.upx ] || echo "$ver" > $W/upx/kob7/kob7.upx
[ -e $W/upy/zip.upy ] || : > $W/upy/zip.upy

# Servers
up 21 || (cd ftp && nohup $PY -m pyftpdlib -i 127.0.0.1 -p 21 -w -d "$S/ftp" \
    -u ftpuser -P "<ftp-password>" > "$S/run/ftp.log" 2>&1 &) 9>&-
# (each connection's TLS handshake in its own thread, with a time limit: a stalled client blocks no other)
up 443 || (cd $W && nohup $PY -c "import http.server as h, ssl
h.SimpleHTTPRequestHandler.timeout = 10
s = h.ThreadingHTTPServer(('127.0.0.1', 443), h.SimpleHTTPRequestHandler)
c = ssl.SSLContext(ssl.PROTOCOL_TLS_SERVER); c.load_cert_chain('$C/srv.crt', '$C/srv.key')
s.socket = c.wrap_socket(s.socket, server_side=True, do_handshake_on_connect=False); s.serve_forever()" \
    > "$S/run/www.log" 2>&1 &) 9>&-
up 587 || (nohup $PY -m aiosmtpd -n -l 127.0.0.1:587 -c aiosmtpd.handlers.Mailbox "$S/mail" \
    > "$S/run/smtp.log" 2>&1 &) 9>&-

for p in 21 443 587; do
    for i in $(seq 50); do up $p && break; sleep 0.1; done
    up $p || { echo "stubs/servers.sh: port $p did not start (see stubs/run/)" >&2; exit 1; }
done
