#!/usr/bin/env bash
# Builds the program, the stand-ins and the tests, then runs all tests under Mono in Xvfb.
# Ends with one line "N passed, N failed".
set -u
cd "$(dirname "$0")/.."
export MONO_IOMAP=all LANG=de_DE.UTF-8  # the German culture the program is written for
dotnet build tests/ShopConnectFlex6.Tests/ShopConnectFlex6.Tests.vbproj -nologo -v:q || { echo "0 passed, 1 failed"; exit 1; }
XUNIT="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
LOG="$(mktemp)"
timeout -k 10 2400 xvfb-run -a mono --debug "$XUNIT" tests/ShopConnectFlex6.Tests/bin/Debug/net48/ShopConnectFlex6.Tests.dll \
  -nologo -nocolor -parallel none >"$LOG" 2>&1
rc=$?
sed 's/\xEF\xBB\xBF//g' "$LOG"
read -r total errors failed skipped < <(sed 's/\xEF\xBB\xBF//g' "$LOG" |
  awk 'match($0, /Total: *[0-9]+, Errors: *[0-9]+, Failed: *[0-9]+, Skipped: *[0-9]+/) {
         split(substr($0, RSTART, RLENGTH), a, /[^0-9]+/); t+=a[2]; e+=a[3]; f+=a[4]; s+=a[5]; n++ }
       END { if (n) print t, e, f, s; else print "x x x x" }')
if [ "$total" = x ] && grep -q 'Total: 0$' "$LOG"; then total=0 errors=0 failed=0 skipped=0; fi
rm -f "$LOG"
if [ "$total" = x ]; then echo "0 passed, 1 failed"; exit $(( rc == 0 ? 1 : rc )); fi
passed=$(( total - failed - skipped )); failed=$(( failed + errors ))
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ] && [ "$rc" -eq 0 ] && exit 0
exit $(( rc == 0 ? 1 : rc ))
