#!/bin/bash
# Starts Debian's dovecot on loopback for the tests: IMAP on port 10143, IMAPS on 10993,
# user "sched" with password "secret", mail in $DOVECOT_DIR/mail/sched (Maildir).
set -e
D=${DOVECOT_DIR:-/tmp/sched-dovecot}
[ -f "$D/run/master.pid" ] && kill "$(cat "$D/run/master.pid")" 2>/dev/null && sleep 1
rm -rf "$D"; mkdir -p "$D/run" "$D/state" "$D/mail"
openssl req -x509 -newkey rsa:2048 -nodes -days 30 -subj /CN=localhost \
  -keyout "$D/key.pem" -out "$D/cert.pem" 2>/dev/null
echo "sched:{PLAIN}secret" > "$D/users"
cat > "$D/dovecot.conf" <<CONF
base_dir = $D/run
state_dir = $D/state
log_path = $D/dovecot.log
protocols = imap
listen = 127.0.0.1
ssl = yes
ssl_cert = <$D/cert.pem
ssl_key = <$D/key.pem
disable_plaintext_auth = no
mail_location = maildir:$D/mail/%u
passdb {
  driver = passwd-file
  args = $D/users
}
userdb {
  driver = static
  args = uid=nobody gid=nogroup home=$D/mail/%u
}
service imap-login {
  inet_listener imap {
    port = 10143
  }
  inet_listener imaps {
    port = 10993
    ssl = yes
  }
}
CONF
mkdir -p "$D/mail/sched/.Work/cur" "$D/mail/sched/.Work/new" "$D/mail/sched/.Work/tmp"; chown -R nobody:nogroup "$D/mail"
dovecot -c "$D/dovecot.conf" </dev/null >/dev/null 2>&1
for i in $(seq 50); do (echo > /dev/tcp/127.0.0.1/10143) 2>/dev/null && exit 0; sleep 0.2; done
echo "dovecot did not start" >&2; cat "$D/dovecot.log" >&2; exit 1
