#!/usr/bin/env bash
# Starts a program of out/ under Mono: build/run.sh 001 (the warehouse program, EasyStockMgr.exe) or
# build/run.sh 002 (the designer, EasyDesigner.exe); further arguments go to the program.
# The SQL Server stand-in (out/SqlServer.exe) is started first unless something already listens on 127.0.0.1:1433;
# its databases live in $EASY_SQL_DATA (default ~/.easy/SqlServerData), its log is ~/.easy/SqlServer.log, and a
# stand-in started here is stopped when the program ends. It takes the login the programs try first (user sa with
# an empty password, as their data-source settings start), so that the first start connects and installs the
# database; $EASY_SQL_PASSWORD sets another password. Without a DISPLAY the program runs under xvfb-run.
set -u
root=$(cd "$(dirname "$0")/.." && pwd)
out=$root/out
case "${1:-}" in
  001) exe=EasyStockMgr.exe ;;
  002) exe=EasyDesigner.exe ;;
  *) echo "usage: build/run.sh 001|002 [program arguments]" >&2; exit 2 ;;
esac
shift
[ -f "$out/$exe" ] || { echo "$out/$exe is missing: build it first" >&2; exit 1; }

listening() { (exec 3<>/dev/tcp/127.0.0.1/1433) 2>/dev/null; }

server_pid=
if ! listening; then
  data=${EASY_SQL_DATA:-$HOME/.easy/SqlServerData}
  mkdir -p "$data" "$HOME/.easy"
  mono "$out/SqlServer.exe" --port 1433 --data "$data" --user sa --password "${EASY_SQL_PASSWORD:-}" >>"$HOME/.easy/SqlServer.log" 2>&1 &
  server_pid=$!
  trap '[ -n "$server_pid" ] && kill "$server_pid" 2>/dev/null' EXIT
  for _ in $(seq 1 50); do
    listening && break
    kill -0 "$server_pid" 2>/dev/null || { echo "the SQL Server stand-in did not start: see $HOME/.easy/SqlServer.log" >&2; exit 1; }
    sleep 0.2
  done
  listening || { echo "the SQL Server stand-in does not listen on 127.0.0.1:1433" >&2; exit 1; }
fi

cd "$out" || exit 1
export MONO_IOMAP=all
# The programs run on a Chinese system: its culture gives Mono the Chinese ANSI code page (936) that the spell codes
# (EasyFC.GetChineseSpell) read through Asc. The locale zh_CN.UTF-8 must exist (.ci/run generates it).
export LC_ALL=zh_CN.UTF-8
if [ -n "${DISPLAY:-}" ]; then
  mono "$out/$exe" "$@"
else
  xvfb-run -a mono "$out/$exe" "$@"
fi
