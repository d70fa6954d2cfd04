#!/bin/bash
# Starts the mail servers the tests and runs use (008 SolraLix), on loopback, with their own configuration
# and data in /tmp/almedex-mail (installs nothing; safe to run twice):
#   postfix  SMTP 127.0.0.1:10025 (STARTTLS, login through dovecot), delivers pec.test into the mailboxes' Maildir
#   dovecot  IMAP 127.0.0.1:10143 (STARTTLS)
# one mailbox fep@pec.test, password fep-pass; a self-signed certificate for localhost/127.0.0.1 in cert.pem.
set -e
D=/tmp/almedex-mail
mkdir -p $D/postfix $D/spool $D/postfix-data $D/run $D/dovecot-state $D/mailboxes
chown postfix $D/postfix-data
chown mail:mail $D/mailboxes

[ -s $D/cert.pem ] || openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj /CN=localhost \
  -addext subjectAltName=DNS:localhost,IP:127.0.0.1 -keyout $D/key.pem -out $D/cert.pem 2>/dev/null

echo "fep@pec.test:{PLAIN}fep-pass:8:8::$D/mailboxes/fep@pec.test::" > $D/users
cat > $D/dovecot.conf <<EOF
base_dir = $D/run/dovecot
state_dir = $D/dovecot-state
protocols = imap
listen = 127.0.0.1
log_path = $D/dovecot.log
ssl = yes
ssl_cert = <$D/cert.pem
ssl_key = <$D/key.pem
$( [ -f /usr/share/dovecot/dh.pem ] && echo "ssl_dh = </usr/share/dovecot/dh.pem" )
disable_plaintext_auth = no
auth_mechanisms = plain login
auth_failure_delay = 0
first_valid_uid = 8
mail_location = maildir:~/Maildir
passdb {
  driver = passwd-file
  args = scheme=PLAIN username_format=%u $D/users
}
userdb {
  driver = passwd-file
  args = username_format=%u $D/users
}
service imap-login {
  inet_listener imap {
    port = 10143
  }
  inet_listener imaps {
    port = 0
  }
}
service auth {
  unix_listener $D/run/auth {
    mode = 0666
  }
}
EOF

echo "fep@pec.test fep@pec.test/Maildir/" > $D/postfix/mailboxes
cat > $D/postfix/main.cf <<EOF
compatibility_level = 3.6
queue_directory = $D/spool
data_directory = $D/postfix-data
maillog_file = $D/postfix.log
maillog_file_prefixes = $D
syslog_name = postfix-almedex
myhostname = localhost
mydestination =
inet_interfaces = loopback-only
inet_protocols = ipv4
alias_maps =
alias_database =
virtual_mailbox_domains = pec.test
virtual_mailbox_base = $D/mailboxes
virtual_mailbox_maps = texthash:$D/postfix/mailboxes
virtual_minimum_uid = 8
virtual_uid_maps = static:8
virtual_gid_maps = static:8
default_transport = error
relay_transport = error
smtpd_tls_security_level = may
smtpd_tls_cert_file = $D/cert.pem
smtpd_tls_key_file = $D/key.pem
smtpd_sasl_auth_enable = yes
smtpd_sasl_type = dovecot
smtpd_sasl_path = $D/run/auth
smtpd_relay_restrictions = permit_sasl_authenticated, reject_unauth_destination
EOF
cat > $D/postfix/master.cf <<EOF
127.0.0.1:10025 inet n - n - - smtpd
pickup    unix  n - n 60 1 pickup
cleanup   unix  n - n - 0 cleanup
qmgr      unix  n - n 300 1 qmgr
tlsmgr    unix  - - n 1000? 1 tlsmgr
rewrite   unix  - - n - - trivial-rewrite
bounce    unix  - - n - 0 bounce
defer     unix  - - n - 0 bounce
trace     unix  - - n - 0 bounce
verify    unix  - - n - 1 verify
flush     unix  n - n 1000? 0 flush
proxymap  unix  - - n - - proxymap
showq     unix  n - n - - showq
error     unix  - - n - - error
retry     unix  - - n - - error
discard   unix  - - n - - discard
virtual   unix  - n n - - virtual
anvil     unix  - - n - 1 anvil
scache    unix  - - n - 1 scache
postlog   unix-dgram n - n - 1 postlogd
EOF

running() { [ -f "$1" ] && kill -0 $(cat "$1") 2>/dev/null; }
running $D/run/dovecot/master.pid || dovecot -c $D/dovecot.conf
running $D/spool/pid/master.pid || postfix -c $D/postfix start 2>/dev/null

for i in $(seq 50); do
  (exec 3<>/dev/tcp/127.0.0.1/10025 && exec 4<>/dev/tcp/127.0.0.1/10143) 2>/dev/null && exit 0
  sleep 0.2
done
echo "start-mail: the mail servers did not start (see $D/dovecot.log, $D/postfix.log)" >&2
exit 1
