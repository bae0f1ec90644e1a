#!/usr/bin/env bash
# Builds the projects of the strict list (any error fails the build), then builds the projects that do not
# compile yet and prints their error counts per part folder (without failing). See README.md.
set -u
cd "$(dirname "$0")/.."
export DOTNET_CLI_TELEMETRY_OPTOUT=1 DOTNET_NOLOGO=1

# Projects that compile: a project joins this list when it builds without errors.
STRICT=(
  014_Easy/src/Easy.vbproj
  stubs/*/*.vbproj
  009_EasyWin/src/EasyWin.vbproj
  007_EasyWinEasyUser/src/EasyWinEasyUser.vbproj
  011_EasyWinOA/src/EasyWinOA.vbproj
  015_EasyWinMainMenu/src/EasyWinMainMenu.vbproj
  001_part/src/part.vbproj
  002_EasyDesigner/src/EasyDesigner.vbproj
  tests/Tests.vbproj
)
# Projects that do not compile yet: only their error counts are printed.
PENDING=(
)

failed=0
for p in "${STRICT[@]}"; do
  echo "== build $p"
  if ! dotnet build "$p" -nologo -v q -clp:NoSummary; then failed=1; fi
done
[ "$failed" = 0 ] || { echo "strict build FAILED"; exit 1; }

[ "${1:-}" = "--strict-only" ] && exit 0
# A project whose references do not compile is not compiled itself; its errors show once those do.
all=""
for p in "${PENDING[@]}"; do
  errs=$(dotnet build "$p" -nologo -v q -clp:NoSummary 2>&1 | grep -E ': error ' | sed 's# \[/[^]]*\]$##' | sort -u)
  echo "== not yet in the strict list: $p"
  all=$(printf '%s\n%s\n' "$all" "$errs")
done
echo "== errors per part folder (projects not yet in the strict list):"
printf '%s\n' "$all" | grep -E ': error ' | sort -u | sed -E 's#^([^ ]*/)?(0[0-9][0-9]_[A-Za-z_]+|stubs/[A-Za-z0-9_.]+)/.*#\2#; t; s#.*#other (build or reference)#' | sort | uniq -c | sed 's/^/     /'
exit 0
