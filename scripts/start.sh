#!/bin/bash
# Builds Belneren.sln, assembles out/site (one application, every part one folder below the root),
# starts PostgreSQL (127.0.0.1:5432, data in out/pgdata), fastcgi-mono-server4 (127.0.0.1:9000) and
# nginx (127.0.0.1:8080), waits until the site answers and prints its URL.
# Usage: scripts/start.sh [--no-build]     Re-running stops what runs and starts it again.
set -euo pipefail

ROOT=$(cd "$(dirname "$0")/.." && pwd)
OUT=$ROOT/out
SITE=$OUT/site
PGBIN=/usr/lib/postgresql/15/bin
PGPORT=5432
DBNAME=belneren
DBUSER=belneren
DBPASS=belneren
HTTP=127.0.0.1:8080
FCGI_PORT=9000
export MONO_IOMAP=all

BUILD=1
[ "${1:-}" = "--no-build" ] && BUILD=0
BUILD_FAILED=0

"$ROOT/scripts/stop.sh" >/dev/null 2>&1 || true
mkdir -p "$OUT"

# ---------------------------------------------------------------- build
if [ $BUILD = 1 ]; then
  echo "== build"
  # A failed build still starts the site with the parts that built, and the script fails at the end.
  dotnet build "$ROOT/Belneren.sln" -nologo -v q -clp:"ErrorsOnly;NoSummary" || BUILD_FAILED=1
fi

# ---------------------------------------------------------------- site
# URL folder of each part (GUIDE, site layout). 028 is the root.
# 027_oisengine is not copied: its only markup, default.aspx, belongs to an older engine and cannot
# compile (see README); its code-behind assembly goes to bin/ like every other.
declare -A URL=(
  [001_ACT]=ACT [002_Asset]=ASS [003_CRM]=CRM [005_EIPFREE]=EIPFREE [006_EIPPAD]=EIPPAD [007_EIS]=EIS
  [008_BelnerenWebCrReport]=CrReport [010_BelnerenWebHelp]=help [013_BelnerenWebActivate]=Activate
  [014_INC]=INC [018_ExReport]=ExReport [019_BelnerenWebGen]=gen [021_BelnerenWebModular]=common
  [022_BelnerenWebRight]=POP [023_BelnerenWebRsReport]=RsReport [024_BelnerenWebSta]=sta
  [026_BelnerenWebWorkFlow]=WorkFlow [028_BelnerenEngineSln]=.
  [030_PurchaseOrder]=POR [031_SOR]=SOR
)
# A part that serves more than one folder keeps the others as sub-folders of its src/ of the same name.
declare -A MORE=( [030_PurchaseOrder]="PurchaseOrder POR" [002_Asset]="ASS" )
# Markup, styles, scripts, images and data files: everything but code, project and build files.
SKIP='\.(vb|cs|vbproj|csproj|resx|settings|myapp|snk|user|sql|pdb|dll|exe|svcmap|datasource|disco|wsdl)$|(^|/)(app|packages)\.config$'

copy_tree() {   # copy_tree <from dir> <to dir>: the kept files of <from>, with their sub-folders
  local from=$1 to=$2
  [ -d "$from" ] || return 0
  mkdir -p "$to"
  (cd "$from" && find . \( -name bin -o -name obj -o -name datastructure \) -prune -o -type f -print \
     | grep -viE "$SKIP" | while read -r f; do
       mkdir -p "$to/$(dirname "$f")"; cp "$f" "$to/$f"; done) || true
}

echo "== site: $SITE"
rm -rf "$SITE"
mkdir -p "$SITE/bin"
for part in $(printf '%s\n' "${!URL[@]}" | sort); do
  src=$ROOT/$part/src
  copy_tree "$src" "$SITE/${URL[$part]}"
  for sub in ${MORE[$part]:-}; do
    # the sub-folder was copied under the part's folder above; move it to its own URL folder
    if [ -d "$SITE/${URL[$part]}/$sub" ] && [ "${URL[$part]}" != "$sub" ]; then
      mkdir -p "$SITE/$sub"; cp -r "$SITE/${URL[$part]}/$sub/." "$SITE/$sub/"; rm -rf "$SITE/${URL[$part]}/$sub"
    elif [ -d "$SITE/$sub/$sub" ]; then
      cp -r "$SITE/$sub/$sub/." "$SITE/$sub/"; rm -rf "$SITE/$sub/$sub"
    fi
  done
done
# Every built assembly of the parts (not the tests) with its package assemblies.
for d in "$ROOT"/[0-9][0-9][0-9]_*/src/bin/Debug/net48; do
  [ -d "$d" ] || continue
  cp "$d"/*.dll "$SITE/bin/" 2>/dev/null || true
  cp "$d"/*.pdb "$SITE/bin/" 2>/dev/null || true
  # the data files a part reads beside its assembly (009: bin/Settings/SystemSettings.xml)
  if [ -d "$d/Settings" ]; then cp -r "$d/Settings" "$SITE/bin/"; fi
done
mkdir -p "$SITE/common/tmp/Log" "$SITE/importxml"
find "$SITE" -name .gitkeep -delete

# ---------------------------------------------------------------- PostgreSQL
cd /   # every path is absolute; the postgres user may not enter the working folder
SUDO=()
if [ "$(id -u)" = 0 ]; then SUDO=(runuser -u postgres --); fi
PGDATA=$OUT/pgdata
PGRUN=$OUT/pgrun
if [ "$(id -u)" = 0 ] && ! runuser -u postgres -- test -x "$OUT"; then
  # the server may not run as root, and the postgres user can't reach this folder
  PGDATA=/var/tmp/belneren-$(echo "$ROOT" | md5sum | cut -c1-8)/pgdata
  PGRUN=$(dirname "$PGDATA")/pgrun
  echo "$PGDATA" > "$OUT/pgdata.path"
fi
mkdir -p "$PGRUN"
if [ "$(id -u)" = 0 ]; then chown postgres "$PGRUN"; fi
if [ ! -f "$PGDATA/PG_VERSION" ]; then
  echo "== initdb $PGDATA"
  mkdir -p "$PGDATA"; [ "$(id -u)" = 0 ] && chown postgres "$PGDATA"
  "${SUDO[@]}" "$PGBIN/initdb" -D "$PGDATA" -U postgres -E UTF8 --locale=C.UTF-8 \
     --auth-local=trust --auth-host=scram-sha-256 >"$OUT/initdb.log"
fi
if ss -ltn 2>/dev/null | grep -qE "(127.0.0.1|0.0.0.0|\*):$PGPORT "; then
  echo "port $PGPORT is taken by another server; stop it first (Debian's own cluster: pg_ctlcluster 15 main stop)" >&2
  exit 1
fi
echo "== postgres 127.0.0.1:$PGPORT"
"${SUDO[@]}" "$PGBIN/pg_ctl" -D "$PGDATA" -l "$PGRUN/postgres.log" -w -t 60 \
   -o "-p $PGPORT -k $PGRUN -c listen_addresses=127.0.0.1" start >/dev/null
export PGOPTIONS="-c client_min_messages=warning"
PSQL=("${SUDO[@]}" psql -h "$PGRUN" -p "$PGPORT" -v ON_ERROR_STOP=1 -q -X)

# The database is made from every part's src/datastructure/pgsql.sql in part order, then 028's seed.sql;
# it is made again when any of these files changed since.
SQLS=$(ls "$ROOT"/[0-9][0-9][0-9]_*/src/datastructure/pgsql.sql 2>/dev/null | sort; echo "$ROOT/028_BelnerenEngineSln/src/datastructure/seed.sql")
HASH=$(cat $SQLS 2>/dev/null | md5sum | cut -c1-32)
if [ "$(cat "$PGDATA/belneren.schema" 2>/dev/null)" != "$HASH" ]; then
  echo "== database $DBNAME"
  "${PSQL[@]}" -U postgres -d postgres -c "DROP DATABASE IF EXISTS $DBNAME"
  "${PSQL[@]}" -U postgres -d postgres -c "DO \$\$BEGIN IF NOT EXISTS (SELECT 1 FROM pg_roles WHERE rolname='$DBUSER') THEN CREATE ROLE $DBUSER LOGIN PASSWORD '$DBPASS'; END IF; END\$\$"
  "${PSQL[@]}" -U postgres -d postgres -c "CREATE DATABASE $DBNAME OWNER $DBUSER ENCODING 'UTF8' TEMPLATE template0"
  for f in $SQLS; do
    [ -f "$f" ] || continue
    echo "   ${f#$ROOT/}"
    if ! "${PSQL[@]}" -U "$DBUSER" -d "$DBNAME" -f - < "$f"; then
      "${PSQL[@]}" -U postgres -d postgres -c "DROP DATABASE IF EXISTS $DBNAME"
      echo "schema load failed in $f" >&2; exit 1
    fi
  done
  echo "$HASH" | "${SUDO[@]}" tee "$PGDATA/belneren.schema" >/dev/null
fi

# ---------------------------------------------------------------- stand-ins
# The activation web service stand-in (stubs/ActivationService; it always refuses) on 127.0.0.1:8091.
STUB=$ROOT/stubs/ActivationService
if [ -f "$STUB/ActivationService.csproj" ]; then
  [ -f "$STUB/bin/Debug/net48/ActivationService.exe" ] && [ $BUILD = 0 ] || \
    dotnet build "$STUB/ActivationService.csproj" -nologo -v q -clp:"ErrorsOnly;NoSummary"
  echo "== activation stand-in 127.0.0.1:8091"
  nohup mono "$STUB/bin/Debug/net48/ActivationService.exe" http://127.0.0.1:8091/ \
     >"$OUT/activation-stub.log" 2>&1 </dev/null &
  echo $! > "$OUT/activation-stub.pid"
fi

# ---------------------------------------------------------------- FTP server (009's FTPClient test)
# pure-ftpd on 127.0.0.1:2121, one virtual user belneren/belneren with its root /tmp/belneren-ftp/root (the test writes its files there)
FTP=/tmp/belneren-ftp
if command -v pure-ftpd >/dev/null; then
  [ -f "$FTP/pure-ftpd.pid" ] && kill "$(cat "$FTP/pure-ftpd.pid")" 2>/dev/null && sleep 0.5
  mkdir -p "$FTP/root" && chmod 777 "$FTP/root"
  rm -f "$FTP/passwd" "$FTP/passwd.pdb"
  printf 'belneren\nbelneren\n' | pure-pw useradd belneren -u nobody -g nogroup -d "$FTP/root" -f "$FTP/passwd" >/dev/null
  pure-pw mkdb "$FTP/passwd.pdb" -f "$FTP/passwd"
  echo "== ftp 127.0.0.1:2121"
  nohup pure-ftpd -l puredb:"$FTP/passwd.pdb" -S 127.0.0.1,2121 -p 30000:30050 >/dev/null 2>&1 </dev/null &
  echo $! > "$FTP/pure-ftpd.pid"
fi

# ---------------------------------------------------------------- fastcgi-mono-server4
echo "== fastcgi-mono-server4 127.0.0.1:$FCGI_PORT"
nohup fastcgi-mono-server4 /applications=/:"$SITE"/ /socket=tcp:127.0.0.1:$FCGI_PORT \
   >"$OUT/fastcgi.log" 2>&1 </dev/null &
echo $! > "$OUT/fastcgi.pid"

# ---------------------------------------------------------------- nginx
NG=$OUT/nginx
mkdir -p "$NG/tmp"
USERLINE=""
[ "$(id -u)" = 0 ] && USERLINE="user root root;"
cat > "$NG/nginx.conf" <<EOF
$USERLINE
worker_processes 1;
daemon on;
pid $NG/nginx.pid;
error_log $NG/error.log;
events { worker_connections 256; }
http {
  access_log $NG/access.log;
  client_body_temp_path $NG/tmp/body;
  fastcgi_temp_path $NG/tmp/fastcgi;
  proxy_temp_path $NG/tmp/proxy;
  uwsgi_temp_path $NG/tmp/uwsgi;
  scgi_temp_path $NG/tmp/scgi;
  client_max_body_size 50m;
  server {
    listen $HTTP;
    server_name localhost;
    root $SITE;
    location / {
      fastcgi_pass 127.0.0.1:$FCGI_PORT;
      include /etc/nginx/fastcgi_params;
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_param PATH_INFO "";
      fastcgi_read_timeout 300;
    }
  }
}
EOF
echo "== nginx $HTTP"
nginx -c "$NG/nginx.conf" -p "$NG" -e "$NG/error.log"

# ---------------------------------------------------------------- wait
for i in $(seq 1 120); do
  code=$(curl -s -o /dev/null -m 60 -w '%{http_code}' "http://$HTTP/" || true)
  case "$code" in 000|502|503|504) sleep 1 ;; *) break ;; esac
done
if [ "${code:-000}" = 000 ] || [ "$code" -ge 500 ]; then
  echo "the site does not answer (HTTP $code); see $OUT/fastcgi.log and $NG/error.log" >&2
  exit 1
fi
echo "http://$HTTP/"
if [ $BUILD_FAILED = 1 ]; then
  echo "the build failed (errors above): the site runs with the parts that built" >&2
  exit 1
fi
