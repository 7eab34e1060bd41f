#!/usr/bin/env bash
# Prepares a Debian machine (as root) for the suite's build, tests and stand-ins: the packages,
# the hosts entries and trusted certificate of the web stand-ins, and the CRM database.
set -e
here=$(cd "$(dirname "$0")" && pwd)
export DEBIAN_FRONTEND=noninteractive

need="mono-devel xvfb xauth libgdiplus ca-certificates-mono openssl mariadb-server"
missing=$(for p in $need; do dpkg -s "$p" >/dev/null 2>&1 || echo "$p"; done)
if [ -n "$missing" ]; then
  apt-get update -qq
  apt-get install -y -qq $missing >/dev/null
fi

# The web addresses the code names point at this machine, where the stand-ins answer.
for host in ip.example crm.example; do
  grep -q "[[:space:]]$host\$" /etc/hosts || echo "127.0.0.1 $host" >> /etc/hosts
done

# One self-signed certificate for those hosts, trusted by Mono; the stand-ins serve it from certs/.
if [ ! -f "$here/certs/standin.pfx" ]; then
  mkdir -p "$here/certs"
  openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj "/CN=ip.example" \
    -addext "subjectAltName=DNS:ip.example,DNS:crm.example" \
    -keyout "$here/certs/standin.key" -out "$here/certs/standin.crt" 2>/dev/null
  # Mono reads only a PKCS#12 in the older 3DES/SHA-1 form.
  openssl pkcs12 -export -keypbe PBE-SHA1-3DES -certpbe PBE-SHA1-3DES -macalg sha1 -passout pass: \
    -inkey "$here/certs/standin.key" -in "$here/certs/standin.crt" -out "$here/certs/standin.pfx"
fi
cp "$here/certs/standin.crt" /usr/local/share/ca-certificates/suite-standin.crt
update-ca-certificates >/dev/null 2>&1
cert-sync --quiet /etc/ssl/certs/ca-certificates.crt >/dev/null 2>&1 || cert-sync /etc/ssl/certs/ca-certificates.crt >/dev/null

# The CRM web service stand-in (WebStandIn): a local MariaDB with PcReader's printer tables and
# the stand-in's local-only user.
mariadb-admin ping --silent >/dev/null 2>&1 || service mariadb start >/dev/null
for i in $(seq 30); do mariadb-admin ping --silent >/dev/null 2>&1 && break; sleep 1; done
mariadb < "$here/../003_PcReader/sql/schema.sql"
mariadb -e "CREATE USER IF NOT EXISTS 'standin'@'localhost' IDENTIFIED BY 'standin';
  GRANT ALL ON lexmarkbackups.* TO 'standin'@'localhost';"
