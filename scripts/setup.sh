#!/usr/bin/env bash
# Installs and starts what the program and its tests need on a fresh Debian machine (root, no systemd):
# Mono, Xvfb, Firebird 3 (server on 127.0.0.1:3050, SYSDBA/masterkey; embedded through libfbclient.so.2),
# MariaDB on 127.0.0.1:3306, and socat with a self-signed certificate (stubs/shop/tls.pem) for the TLS front
# of the shop replacement's API; python3-aiosmtpd, the local SMTP server the mail tests start; and an sshd on
# 127.0.0.1:2222 (user sc6tunnel, password sc6tunnel) that carries the SSH tunnel to the shop database.
# Safe to run again.
set -euo pipefail
export DEBIAN_FRONTEND=noninteractive
FB_PASSWORD="${FB_PASSWORD:-masterkey}"

need=""
command -v mono >/dev/null || need="$need mono-complete"
command -v xvfb-run >/dev/null || need="$need xvfb xauth"
[ -x /usr/sbin/fbguard ] || need="$need firebird3.0-server"
command -v mariadbd >/dev/null || need="$need mariadb-server"
command -v socat >/dev/null || need="$need socat"
command -v openssl >/dev/null || need="$need openssl"
/usr/bin/python3 -c "import aiosmtpd" 2>/dev/null || need="$need python3-aiosmtpd"
[ -x /usr/sbin/sshd ] || need="$need openssh-server"
if [ -n "$need" ]; then
  echo "firebird3.0-server shared/firebird/sysdba_password/first_install password $FB_PASSWORD" | debconf-set-selections
  apt-get update -qq
  apt-get install -y -qq $need >/dev/null
fi

if ! (exec 3<>/dev/tcp/127.0.0.1/3050) 2>/dev/null; then
  echo "create or alter user SYSDBA password '$FB_PASSWORD';" \
    | isql-fb -q -user SYSDBA /var/lib/firebird/3.0/system/security3.fdb
  install -d -o firebird -g firebird -m 0770 /run/firebird3.0 /tmp/firebird /var/log/firebird
  chown -R firebird:firebird /var/lib/firebird/3.0 /tmp/firebird
  runuser -u firebird -- /usr/sbin/fbguard -daemon -forever -pidfile /run/firebird3.0/fbguard.pid
  for i in $(seq 1 50); do (exec 3<>/dev/tcp/127.0.0.1/3050) 2>/dev/null && break; sleep 0.2; done
fi
(exec 3<>/dev/tcp/127.0.0.1/3050) 2>/dev/null || { echo "firebird failed to start"; exit 1; }

if ! mariadb-admin --socket=/run/mysqld/mysqld.sock ping >/dev/null 2>&1; then
  install -d -o mysql -g root -m 0755 /run/mysqld
  [ -d /var/lib/mysql/mysql ] || mariadb-install-db --user=mysql --datadir=/var/lib/mysql >/dev/null
  nohup /usr/sbin/mariadbd --user=mysql --bind-address=127.0.0.1 --port=3306 \
    --socket=/run/mysqld/mysqld.sock --pid-file=/run/mysqld/mysqld.pid >/tmp/mariadb.log 2>&1 &
  for i in $(seq 1 100); do mariadb-admin --socket=/run/mysqld/mysqld.sock ping >/dev/null 2>&1 && break; sleep 0.2; done
fi
mariadb-admin --socket=/run/mysqld/mysqld.sock ping >/dev/null

TLS="$(cd "$(dirname "$0")/.." && pwd)/stubs/shop/tls.pem"
[ -f "$TLS" ] || { openssl req -x509 -newkey rsa:2048 -nodes -keyout "$TLS.key" -out "$TLS.crt" -days 3650 -subj /CN=127.0.0.1 2>/dev/null; cat "$TLS.key" "$TLS.crt" > "$TLS"; rm -f "$TLS.key" "$TLS.crt"; }

id sc6tunnel >/dev/null 2>&1 || useradd -M -s /usr/sbin/nologin sc6tunnel
echo 'sc6tunnel:sc6tunnel' | chpasswd
if ! (exec 3<>/dev/tcp/127.0.0.1/2222) 2>/dev/null; then
  ssh-keygen -A >/dev/null
  install -d -m 0755 /run/sshd
  /usr/sbin/sshd -p 2222 -o ListenAddress=127.0.0.1 -o PasswordAuthentication=yes -o AllowTcpForwarding=yes \
    -o PidFile=/run/sshd-sc6tunnel.pid
  for i in $(seq 1 50); do (exec 3<>/dev/tcp/127.0.0.1/2222) 2>/dev/null && break; sleep 0.2; done
fi
(exec 3<>/dev/tcp/127.0.0.1/2222) 2>/dev/null || { echo "sshd failed to start"; exit 1; }
