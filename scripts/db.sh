#!/bin/bash
# Installs what MT2106 needs from Debian when missing (Mono, Xvfb, libgdiplus, a Japanese font,
# PostgreSQL), starts the project's own PostgreSQL cluster on port 55432 and loads db/ into it.
set -e
top=$(cd "$(dirname "$0")/.." && pwd)
pkgs=""
command -v mono >/dev/null || pkgs="$pkgs mono-complete"
command -v xvfb-run >/dev/null || pkgs="$pkgs xvfb xauth"
[ -e /usr/lib/libgdiplus.so ] || [ -e /usr/lib/x86_64-linux-gnu/libgdiplus.so.0 ] || pkgs="$pkgs libgdiplus"
fc-list 2>/dev/null | grep -qi ipagothic || pkgs="$pkgs fonts-ipafont-gothic"
ls /usr/lib/postgresql/*/bin/initdb >/dev/null 2>&1 && command -v psql >/dev/null || pkgs="$pkgs postgresql"
if [ -n "$pkgs" ]; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $pkgs >/dev/null
fi
pgbin=$(ls -d /usr/lib/postgresql/*/bin | sort -V | tail -n 1)
pgdata=${MT2106_PGDATA:-/tmp/mt2106-pgdata}
if ! su postgres -c "$pgbin/pg_ctl -D $pgdata status" >/dev/null 2>&1; then
  rm -rf "$pgdata"
  mkdir -p "$pgdata" && chown postgres "$pgdata"
  su postgres -c "$pgbin/initdb -D $pgdata -A trust -E UTF8 --no-locale" >/dev/null
  su postgres -c "$pgbin/pg_ctl -D $pgdata -o '-p 55432 -k /tmp -c listen_addresses=localhost' -l $pgdata/log -w start" >/dev/null
fi
psql -h localhost -p 55432 -U postgres -tAc "SELECT 1 FROM pg_database WHERE datname = 'mt2106'" | grep -q 1 ||
  psql -h localhost -p 55432 -U postgres -qc "CREATE DATABASE mt2106"
PGOPTIONS="-c client_min_messages=warning" psql -h localhost -p 55432 -U postgres -d mt2106 -q -v ON_ERROR_STOP=1 -f "$top/db/schema.sql" >/dev/null
