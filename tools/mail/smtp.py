# SMTP server for tests and tries: Debian's python3-aiosmtpd on 127.0.0.1, started by tools/servers.sh as
#   smtp.py <state folder> <port> <password> <cert> <key>
# It offers STARTTLS (what SmtpClient.EnableSsl uses); after it, AUTH takes any user with the password.
# Each recipient <name>@... gets the mail in <state>/mail/<name>/Maildir, which dovecot serves over POP3.
import mailbox, os, ssl, sys, time
from aiosmtpd.controller import Controller
from aiosmtpd.smtp import AuthResult

state, port, password, cert, key = sys.argv[1], int(sys.argv[2]), sys.argv[3], sys.argv[4], sys.argv[5]


class Deliver:
    async def handle_DATA(self, server, session, envelope):
        for rcpt in envelope.rcpt_tos:
            home = os.path.join(state, "mail", rcpt.split("@")[0].lower())
            os.makedirs(home, exist_ok=True)
            mailbox.Maildir(os.path.join(home, "Maildir")).add(envelope.content)
        return "250 OK delivered"


def check(server, session, envelope, mechanism, auth_data):
    return AuthResult(success=getattr(auth_data, "password", b"") == password.encode(), handled=False)


tls = ssl.create_default_context(ssl.Purpose.CLIENT_AUTH)
tls.load_cert_chain(cert, key)
tls.minimum_version = ssl.TLSVersion.TLSv1  # Mono's SmtpClient.EnableSsl offers TLS 1.0 only
tls.set_ciphers("DEFAULT:@SECLEVEL=0")
Controller(Deliver(), hostname="127.0.0.1", port=port, tls_context=tls, authenticator=check).start()
while True:
    time.sleep(3600)
