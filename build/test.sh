#!/usr/bin/env bash
# Builds (build/build.sh) and runs the tests under Mono inside Xvfb; the SQL Server stand-in is started for them.
# Prints the runner's totals and, last, the line "N passed, N failed".
set -u
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
build/build.sh --strict-only || exit 1
# The tests run the programs as on a Chinese system (the Chinese ANSI code page of build/run.sh).
export LC_ALL=zh_CN.UTF-8
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net452/xunit.console.exe)
# Each test class runs in its own process: the libraries keep the logged-in user and open forms in shared state.
classes=$(grep -l '<Fact' tests/*.vb | xargs -n1 grep -m1 -oE '^Public Class [A-Za-z0-9_]+' | awk '{print $3}')
# Mono's file dialog opens in the folder it remembers (~/.mono/mwf_config); where that folder is gone (an earlier run's)
# it opens on its Desktop, which takes no typed path, and the tests that answer it wait: they start with none remembered.
rm -f ~/.mono/mwf_config
log=$(mktemp)
T=0; F=0; S=0; missing=0
for c in $classes; do
  # Mono's timer thread now and then aborts while the runner exits, before the summary is printed: such a class is
  # run once more.
  for try in 1 2; do
    timeout -k 30 300 xvfb-run -a mono "$runner" out/Tests.dll -noshadow -parallel none -class "Tests.$c" 2>&1 | tee "$log"
    total=$(grep -A 20 '^=== TEST EXECUTION SUMMARY ===' "$log" | grep -E 'Total: *[0-9]+' | tail -1)
    [ -n "$total" ] && break
  done
  [ -n "$total" ] || { echo "$c: no summary (hung or crashed)"; missing=$((missing + 1)); }
  t=$(echo "$total" | grep -oE 'Total: *[0-9]+' | grep -oE '[0-9]+'); t=${t:-0}
  e=$(echo "$total" | grep -oE 'Errors: *[0-9]+' | grep -oE '[0-9]+'); e=${e:-0}
  f=$(echo "$total" | grep -oE 'Failed: *[0-9]+' | grep -oE '[0-9]+'); f=${f:-0}
  s=$(echo "$total" | grep -oE 'Skipped: *[0-9]+' | grep -oE '[0-9]+'); s=${s:-0}
  T=$((T + t)); F=$((F + f + e)); S=$((S + s))
done
rm -f "$log"
echo "$((T - F - S)) passed, $((F + missing)) failed"
[ $((F + missing)) = 0 ] && [ "$T" -gt 0 ]
