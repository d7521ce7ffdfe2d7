#!/bin/bash
# Stops what scripts/start.sh started: nginx, fastcgi-mono-server4, the activation stand-in, the FTP server and PostgreSQL (by their pid files).
ROOT=$(cd "$(dirname "$0")/.." && pwd)
OUT=$ROOT/out
cd /
PGDATA=$OUT/pgdata
[ -f "$OUT/pgdata.path" ] && PGDATA=$(cat "$OUT/pgdata.path")

if [ -f "$OUT/nginx/nginx.pid" ]; then
  nginx -c "$OUT/nginx/nginx.conf" -p "$OUT/nginx" -e "$OUT/nginx/error.log" -s quit 2>/dev/null \
    || kill "$(cat "$OUT/nginx/nginx.pid")" 2>/dev/null
  for i in $(seq 1 20); do [ -f "$OUT/nginx/nginx.pid" ] || break; sleep 0.25; done
  rm -f "$OUT/nginx/nginx.pid"
  echo "nginx stopped"
fi

if [ -f "$OUT/fastcgi.pid" ]; then
  pid=$(cat "$OUT/fastcgi.pid")
  kill "$pid" 2>/dev/null
  for i in $(seq 1 40); do kill -0 "$pid" 2>/dev/null || break; sleep 0.25; done
  kill -9 "$pid" 2>/dev/null
  rm -f "$OUT/fastcgi.pid"
  echo "fastcgi-mono-server4 stopped"
fi

if [ -f "$OUT/activation-stub.pid" ]; then
  kill "$(cat "$OUT/activation-stub.pid")" 2>/dev/null
  rm -f "$OUT/activation-stub.pid"
  echo "activation stand-in stopped"
fi

if [ -f "/tmp/belneren-ftp/pure-ftpd.pid" ]; then
  kill "$(cat "/tmp/belneren-ftp/pure-ftpd.pid")" 2>/dev/null
  rm -f "/tmp/belneren-ftp/pure-ftpd.pid"
  echo "ftp stopped"
fi

if [ -f "$PGDATA/postmaster.pid" ]; then
  if [ "$(id -u)" = 0 ]; then
    runuser -u postgres -- /usr/lib/postgresql/15/bin/pg_ctl -D "$PGDATA" -m fast -w stop >/dev/null
  else
    /usr/lib/postgresql/15/bin/pg_ctl -D "$PGDATA" -m fast -w stop >/dev/null
  fi
  echo "postgres stopped"
fi
exit 0
