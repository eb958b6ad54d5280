#!/usr/bin/env bash
# Builds the program and its tests, then runs the tests under Xvfb in a private network
# namespace, where 127.0.0.1 answers a ping and 127.0.0.2 does not. Magic packets go to
# 127.0.0.1 through the WakeUp address setting; home and temp folders are made for the run.
set -u
cd "$(dirname "$0")"
dotnet build -nologo -v q solriVik.Tests.vbproj || exit 1
work=$(mktemp -d)
trap 'rm -rf "$work"' EXIT
mkdir -p "$work/home" "$work/tmp"
HOME=$work/home TMPDIR=$work/tmp MONO_IOMAP=all SOLRIVIK_WAKEUP_ADDRESS=127.0.0.1 unshare -n bash -c '
  ip link set lo up &&
  ip route del local 127.0.0.0/8 dev lo table local &&
  ip route replace local 127.0.0.1/32 dev lo table local &&
  xvfb-run -a mono bin/Debug/net48/solriVik.Tests.exe' 2>&1 | tee "$work/out"
rc=${PIPESTATUS[0]}
# The runner's summary as a plain closing line.
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p' "$work/out" |
  while read -r total errors failed skipped; do
    echo "$((total - errors - failed - skipped)) passed, $((errors + failed)) failed, $skipped skipped"
  done
exit "$rc"
