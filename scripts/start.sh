#!/usr/bin/env bash
# Starts the program with the stand-ins it needs here: Firebird and MariaDB (scripts/setup.sh), the shop
# replacement's database and its API server on 127.0.0.1:80 (stubs/shop) with a TLS front on 127.0.0.1:443
# (socat, where the program connects first), then the program under Mono
# (inside Xvfb when there is no display). Arguments are handed on to the program (e.g. noauto).
set -euo pipefail
cd "$(dirname "$0")/.."
export MONO_IOMAP=all LANG=de_DE.UTF-8  # the German culture the program is written for
bash scripts/setup.sh
mariadb --socket=/run/mysqld/mysqld.sock -e "use shop" 2>/dev/null || bash stubs/shop/setup.sh
dotnet build src/ShopConnectFlex6.vbproj -nologo -v:q
dotnet build stubs/shop/ShopServer/ShopServer.vbproj -nologo -v:q
if ! (exec 3<>/dev/tcp/127.0.0.1/80) 2>/dev/null; then
  nohup mono stubs/shop/ShopServer/bin/Debug/net48/ShopServer.exe 80 >/tmp/shopserver.log 2>&1 &
  for i in $(seq 1 50); do (exec 3<>/dev/tcp/127.0.0.1/80) 2>/dev/null && break; sleep 0.2; done
fi
if ! (exec 3<>/dev/tcp/127.0.0.1/443) 2>/dev/null; then
  nohup socat OPENSSL-LISTEN:443,bind=127.0.0.1,reuseaddr,fork,verify=0,cert=stubs/shop/tls.pem TCP:127.0.0.1:80 >/dev/null 2>&1 &
fi
EXE=src/bin/Debug/net48/ShopConnectFlex6.exe
if [ -n "${DISPLAY:-}" ]; then exec mono "$EXE" "$@"; else exec xvfb-run -a -s "-screen 0 1400x900x24" mono "$EXE" "$@"; fi
