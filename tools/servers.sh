#!/bin/bash
# Local servers for tests and tries, on 127.0.0.1 only:   bash tools/servers.sh start|stop
#   SMTP 2525 (python3-aiosmtpd, tools/mail/smtp.py; STARTTLS offered)
#   POP3 1110 (STLS offered) and POP3S 1995 (dovecot-pop3d, tools/mail/dovecot.conf)
#   chat completions 8089 (stubs/ChatServer, built with the solution)
#   web services 8012 (stubs/WebServiceHost running 012's WebService.asmx from $STATE/web/root, bin/ taken
#   from tests/bin/Debug; the data of an AppId lies in $STATE/web/root/<AppId>)
#   and the refusing licence service stand-ins NorlaRix.LicenseService.asmx and NorlaRix.Exchanger.asmx
#   (stubs/LicenseService) beside it
#   and the backup service stand-in NorlaRix.JALMETO.Backup.asmx (stubs/BackupService)
# Mail: any user name with the password test123; mail to <name>@localhost is read back as POP3 user <name>.
# All state (mailboxes, self-signed cert.pem, logs) is under $STATE. The servers are shared: start registers
# the calling process (check.sh), stop drops it and ends the servers once no registered caller is alive.
cd "$(dirname "$0")/.."
STATE="${NORLARIX_SERVERS:-${TMPDIR:-/tmp}/norlarix-servers}"
SMTP_PORT=2525 POP3_PORT=1110 POP3S_PORT=1995 CHAT_PORT=8089 WEB_PORT=8012 PASSWORD=test123
mkdir -p "$STATE/callers"
exec 9>"$STATE/lock"
flock 9
for c in "$STATE"/callers/*; do [ -e "$c" ] && ! kill -0 "${c##*/}" 2>/dev/null && rm -f "$c"; done
up() { (exec 3<>"/dev/tcp/127.0.0.1/$1") 2>/dev/null; }
stop_all() {
    for n in smtp chat web; do [ -f "$STATE/$n.pid" ] && kill "$(cat "$STATE/$n.pid")" 2>/dev/null; rm -f "$STATE/$n.pid"; done
    [ -f "$STATE/dovecot.conf" ] && /usr/sbin/dovecot -c "$STATE/dovecot.conf" stop 2>/dev/null
    for i in $(seq 50); do up $SMTP_PORT || up $POP3_PORT || up $POP3S_PORT || up $CHAT_PORT || up $WEB_PORT || break; sleep 0.1; done
}
# The web service host runs the build's 012 and tests (bin/ is a copy): a newer build restarts it.
web_fresh() {
    cmp -s tests/bin/Debug/NorlaRix.Remoting.dll "$STATE/web/root/bin/NorlaRix.Remoting.dll" &&
        cmp -s tests/bin/Debug/NorlaRix.Tests.dll "$STATE/web/root/bin/NorlaRix.Tests.dll"
}
start_web() {
    # Takes the web tests' turn (tests/Web012Tests.vb) for the restart, so that no test of a running caller meets it.
    mkdir -p "$STATE/web"
    for i in $(seq 300); do ( set -C; : >"$STATE/web/tests.turn" ) 2>/dev/null && break; sleep 0.2; done
    [ -f "$STATE/web.pid" ] && kill "$(cat "$STATE/web.pid")" 2>/dev/null; rm -f "$STATE/web.pid"
    for i in $(seq 50); do up $WEB_PORT || break; sleep 0.1; done
    # The service's page and Web.config, with the tests' licence module (tests/WebServiceLicence.vb) added
    rm -rf "$STATE/web/root/bin" "$STATE/web/root/"*.asmx && mkdir -p "$STATE/web/root/bin"
    cp 012_cc/src/cc/NorlaRix/Remoting/Web/WebService.asmx "$STATE/web/root/"
    sed 's|<system.web>|&<httpModules><add name="Licence" type="Tests.WebServiceLicence, NorlaRix.Tests" /></httpModules>|' \
        012_cc/src/cc/NorlaRix/Remoting/Web/Web.config >"$STATE/web/root/Web.config"
    cp tests/bin/Debug/*.dll stubs/WebServiceHost/bin/Debug/WebServiceHost.exe "$STATE/web/root/bin/"
    cp stubs/LicenseService/*.asmx "$STATE/web/root/" && cp stubs/LicenseService/bin/Debug/NorlaRix.LicenseService.dll "$STATE/web/root/bin/"   # 011's and 007's licence stand-ins
    cp stubs/BackupService/NorlaRix.JALMETO.Backup.asmx "$STATE/web/root/" && cp stubs/BackupService/bin/Debug/NorlaRix.BackupService.dll "$STATE/web/root/bin/"   # 008's backup service stand-in
    MONO_IOMAP=all mono "$STATE/web/root/bin/WebServiceHost.exe" "$STATE/web/root" $WEB_PORT </dev/null >"$STATE/web.log" 2>&1 9>&- &
    echo $! >"$STATE/web.pid"
    for i in $(seq 100); do up $WEB_PORT && break; sleep 0.2; done
    rm -f "$STATE/web/tests.turn"
}
case "$1" in
start)
    touch "$STATE/callers/$PPID"
    up $SMTP_PORT && up $POP3_PORT && up $POP3S_PORT && up $CHAT_PORT && up $WEB_PORT && web_fresh && exit 0
    if up $SMTP_PORT && up $POP3_PORT && up $POP3S_PORT && up $CHAT_PORT; then
        start_web
        for i in $(seq 100); do up $WEB_PORT && exit 0; sleep 0.2; done
        echo "servers.sh: the web service host didn't come up; see $STATE/web.log" >&2
        exit 1
    fi
    stop_all
    rm -rf "$STATE/mail"
    [ -f "$STATE/cert.pem" ] || openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj /CN=localhost \
        -addext "subjectAltName=DNS:localhost,IP:127.0.0.1" -keyout "$STATE/key.pem" -out "$STATE/cert.pem" 2>/dev/null
    if [ "$(id -u)" = 0 ]; then   # dovecot gives no mail access as root: mail is nobody's, smtp.py runs as nobody
        mu=nobody mg=nogroup lu=dovenull iu=dovecot as=(setpriv --reuid=nobody --regid=nogroup --clear-groups)
    else
        mu=$(id -un) mg=$(id -gn) lu=$mu iu=$mu as=()
    fi
    mkdir -p "$STATE/mail" && chown "$mu:$mg" "$STATE/mail" "$STATE/key.pem"
    sed -e "s|@STATE@|$STATE|g; s|@PASSWORD@|$PASSWORD|; s|@POP3_PORT@|$POP3_PORT|; s|@POP3S_PORT@|$POP3S_PORT|" \
        -e "s|@MAIL_USER@|$mu|; s|@MAIL_GROUP@|$mg|; s|@LOGIN_USER@|$lu|; s|@INTERNAL_USER@|$iu|" \
        tools/mail/dovecot.conf >"$STATE/dovecot.conf"
    /usr/sbin/dovecot -c "$STATE/dovecot.conf" </dev/null >"$STATE/dovecot.out" 2>&1 9>&-
    "${as[@]}" /usr/bin/python3 tools/mail/smtp.py "$STATE" $SMTP_PORT $PASSWORD "$STATE/cert.pem" "$STATE/key.pem" \
        </dev/null >"$STATE/smtp.log" 2>&1 9>&- &
    echo $! >"$STATE/smtp.pid"
    cp --remove-destination stubs/ChatServer/bin/Debug/ChatServer.exe "$STATE/"   # a rebuild can't touch it
    mono "$STATE/ChatServer.exe" $CHAT_PORT </dev/null >"$STATE/chat.log" 2>&1 9>&- &
    echo $! >"$STATE/chat.pid"
    start_web
    for i in $(seq 100); do
        up $SMTP_PORT && up $POP3_PORT && up $POP3S_PORT && up $CHAT_PORT && up $WEB_PORT && exit 0
        sleep 0.2
    done
    echo "servers.sh: not all servers came up; see $STATE/*.log $STATE/dovecot.out" >&2
    exit 1 ;;
stop)
    rm -f "$STATE/callers/$PPID"
    ls "$STATE"/callers/* >/dev/null 2>&1 || stop_all ;;
*)
    echo "usage: bash tools/servers.sh start|stop" >&2; exit 2 ;;
esac
