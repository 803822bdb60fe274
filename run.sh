#!/usr/bin/env bash
# Starts what a program needs from stubs/ and then the program, under Mono:
#   bash run.sh admin|detail|caisse|etiq|import|server|traceconfig|ftpshell [program arguments]
# The SQL Server stand-in is started on 127.0.0.1:$SYVOZA_SQL_PORT (1433) unless it already answers,
# and the database $SYVOZA_DB (Detail) is created from Admin's scripts when it does not exist yet,
# as Admin's "create database" command does (or those given with -S 127.0.0.1,port -d db).
# DBConfig.xml beside the program points it there.
# Without a display, prefix the command with `xvfb-run -a`.
set -euo pipefail
cd "$(dirname "$0")"
ROOT=$(pwd)
PORT=${SYVOZA_SQL_PORT:-1433}
DB=${SYVOZA_DB:-Detail}
DATA=${SYVOZA_SQL_DATA:-$HOME/.syvoza/sqldata}
SQL="$ROOT/stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll"
export MONO_IOMAP=all
export SYVOZA_SQLCMD="dotnet $SQL run-script"

prog=${1:?"program: admin|detail|caisse|etiq|import|server|traceconfig|ftpshell"}; shift
# A program started with -S 127.0.0.1,port -d db uses that server and database: they are the ones made ready.
args=("$@")
for i in "${!args[@]}"; do
  case "${args[$i]}" in
    -S) srv=${args[$((i + 1))]:-}; [[ "$srv" == *,* ]] && PORT=${srv##*,} ;;
    -d) DB=${args[$((i + 1))]:-$DB} ;;
  esac
done
case "$prog" in
  admin) exe=020_SyvozaAdmin/src/bin/Debug/net48/admin.exe ;;
  detail) exe=001_SyvozaDetail/src/bin/Debug/net48/detail.exe ;;
  caisse) exe=013_SyvozaCaisse/src/bin/Debug/net48/caisse.exe ;;
  etiq) exe=007_SyvozaEtiq/src/bin/Debug/net48/etiq.exe ;;
  import) exe=010_SyvozaImport/src/bin/Debug/net48/import.exe ;;
  server) exe=024_SyvozaWebServer/src/bin/Debug/net48/DalroNex.exe ;;
  traceconfig) exe=014_SyvozaTraceConfig/src/bin/Debug/net48/traceconfig.exe ;;
  ftpshell) exe=003_EnterpriseDT/src/ShellHost/bin/Debug/net48/FtpShell.exe ;;
  *) echo "unknown program: $prog" >&2; exit 2 ;;
esac
[ -f "$exe" ] && [ -f "$SQL" ] || dotnet build Syvoza.sln -nologo -v q

if [ "$prog" != ftpshell ] && [ "$prog" != traceconfig ]; then
  if ! (echo >/dev/tcp/127.0.0.1/"$PORT") 2>/dev/null; then
    mkdir -p "$DATA"
    nohup dotnet "$SQL" --port "$PORT" --data "$DATA" >"$DATA/server.log" 2>&1 &
    for _ in $(seq 1 50); do (echo >/dev/tcp/127.0.0.1/"$PORT") 2>/dev/null && break; sleep 0.2; done
  fi
  tmp=$(mktemp -d)
  echo "SELECT name FROM sys.databases" >"$tmp/list.sql"
  if ! dotnet "$SQL" run-script -S "127.0.0.1,$PORT" -d master -i "$tmp/list.sql" | grep -qix "$DB"; then
    echo "CREATE DATABASE [$DB]" >"$tmp/create.sql"
    dotnet "$SQL" run-script -S "127.0.0.1,$PORT" -d master -i "$tmp/create.sql"
    dotnet "$SQL" run-script -S "127.0.0.1,$PORT" -d "$DB" -i 020_SyvozaAdmin/db/CreateDetail.sql
    dotnet "$SQL" run-script -S "127.0.0.1,$PORT" -d "$DB" -i 020_SyvozaAdmin/db/AddLocalObjects.sql
  fi
  rm -rf "$tmp"
  cfg="$(dirname "$exe")/DBConfig.xml"
  [ -f "$cfg" ] || cat >"$cfg" <<XML
<?xml version="1.0" encoding="utf-8"?>
<Configuration>
  <Object name="DBConfig" type="Syvoza.slConnect.cDBOptMgr+DBOpt, Syvoza.slConnect">
    <Field name="server" type="System.String">127.0.0.1,$PORT</Field>
    <Field name="database" type="System.String">$DB</Field>
  </Object>
</Configuration>
XML
fi

# The programs are French and rely on a French culture, which Mono takes from LC_ALL. Without the
# machine's fr_FR.UTF-8 locale Mono's text encoding would fall back to ASCII: one is then compiled
# under ~/.syvoza/locale (localedef, package locales).
if ! locale -a 2>/dev/null | grep -qix 'fr_FR\.utf-\?8'; then
  export LOCPATH=$HOME/.syvoza/locale
  [ -d "$LOCPATH/fr_FR.UTF-8" ] || { mkdir -p "$LOCPATH" && localedef -i fr_FR -f UTF-8 "$LOCPATH/fr_FR.UTF-8" || true; }
fi

cd "$(dirname "$exe")"
exec env LC_ALL=fr_FR.UTF-8 mono "$(basename "$exe")" "$@"
