#!/bin/bash
# Installs what is missing (Debian packages), builds every project and runs the tests under Mono and Xvfb.
set -e
cd "$(dirname "$0")"
need=""
for p in mono-devel libmono-system-windows-forms4.0-cil xvfb xauth libopentk1.1-cil nbc xterm vim 7zip p7zip-full x11-utils xdg-utils gcc-avr avr-libc arduino-core-avr arduino-builder xdotool; do
  dpkg -s "$p" >/dev/null 2>&1 || need="$need $p"
done
if [ -n "$need" ]; then
  apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $need >/dev/null
fi
dotnet build tests/tests.vbproj -nologo -v:q -clp:NoSummary
runner=~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
export MONO_IOMAP=all
# Each test class runs in a program of its own, started afresh, as its jobs begin from the program's start.
# A runner is stopped once it has printed its summary: a thread the program leaves running must not hang CI.
total=0; failed=0
# A class whose run Mono's runtime itself ends with a SIGSEGV or SIGABRT (not the program's fault) runs again, up to four runs.
for cls in $(sed -nE 's/^Public Class ([A-Za-z]+Tests)$/\1/p' tests/*.vb); do
 for try in 1 2 3 4; do
  out=$(mktemp); export HOME="$(mktemp -d)"
  n=$((100 + RANDOM % 800)); Xvfb :$n -screen 0 1280x1024x24 >/dev/null 2>&1 & xpid=$!; sleep 1
  DISPLAY=:$n mono "$runner" tests/bin/Debug/blocks.tests.dll -noshadow -noappdomain -class "blocks.tests.$cls" >"$out" 2>&1 &
  pid=$!
  for i in $(seq 1 600); do
    grep -qE "Total: [0-9]+" "$out" && sleep 3 && break
    kill -0 $pid 2>/dev/null || break
    sleep 1
  done
  kill $pid $xpid 2>/dev/null; wait $pid $xpid 2>/dev/null
  cat "$out"
  grep -qE "Total: [0-9]+" "$out" || ! grep -qE "Got a SIG(SEGV|ABRT)" "$out" && break
 done
  line=$(grep -E "Total: [0-9]+" "$out" | tail -1)
  if [ -z "$line" ]; then failed=$((failed + 1)); echo "$cls: no result"; continue; fi
  t=$(sed -E 's/.*Total: ([0-9]+).*/\1/' <<<"$line"); f=$(sed -E 's/.*Failed: ([0-9]+).*/\1/' <<<"$line")
  e=$(sed -E 's/.*Errors: ([0-9]+).*/\1/' <<<"$line")
  total=$((total + t)); failed=$((failed + f + e))
done
echo "$(( total - failed )) passed, $failed failed"
[ $failed -eq 0 ]
