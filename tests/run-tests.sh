#!/usr/bin/env bash
# Installs what is missing, builds the program and its tests, starts a private PostgreSQL and Xvfb with openbox, runs the xunit tests
# under Mono and prints "N passed, N failed, N skipped". Exits with the runner's code.
set -u
root="$(cd "$(dirname "$0")/.." && pwd)"
work="$(mktemp -d /tmp/mt0910-test.XXXXXX)"; chmod 755 "$work"
port=$(python3 -c "import socket; s = socket.socket(); s.bind(('127.0.0.1', 0)); print(s.getsockname()[1])")
cleanup() {
  [ -n "${wmpid:-}" ] && kill "$wmpid" 2>/dev/null
  [ -n "${xpid:-}" ] && kill "$xpid" 2>/dev/null
  runuser -u postgres -- /usr/lib/postgresql/15/bin/pg_ctl -D "$work/pg/data" -m fast stop >/dev/null 2>&1
  rm -rf "$work"
}
trap cleanup EXIT
bash "$root/install-deps.sh" || exit 1
dotnet build "$root/tests/MT0910.Tests/MT0910.Tests.vbproj" -c Release -nologo -v q || exit 1
out="$root/tests/MT0910.Tests/bin/Release/net48"
cp ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.* "$out/"

install -d -o postgres "$work/pg"
runuser -u postgres -- /usr/lib/postgresql/15/bin/initdb -D "$work/pg/data" -U postgres -A trust -E UTF8 --locale=C.UTF-8 >/dev/null || exit 1
runuser -u postgres -- /usr/lib/postgresql/15/bin/pg_ctl -D "$work/pg/data" -l "$work/pg/log" -w \
  -o "-p $port -k $work/pg -c listen_addresses=127.0.0.1" start >/dev/null || exit 1

Xvfb -displayfd 3 -screen 0 1280x1024x24 -nolisten tcp -noreset 3>"$work/display" 2>/dev/null &
xpid=$!
for i in $(seq 50); do [ -s "$work/display" ] && break; sleep 0.1; done
# A window manager activates windows as on a desktop.
DISPLAY=":$(cat "$work/display")" openbox --sm-disable --startup "touch $work/wm" >/dev/null 2>&1 &
wmpid=$!
for i in $(seq 50); do [ -e "$work/wm" ] && break; sleep 0.1; done
[ -e "$work/wm" ] || { echo "openbox did not start"; exit 1; }

cd "$out"
DISPLAY=":$(cat "$work/display")" MONO_IOMAP=all MT0910_TEST_PG="Host=127.0.0.1;Port=$port;Username=postgres" \
  mono xunit.console.exe MT0910.Tests.dll -nologo -parallel none -xml "$work/results.xml" 2>&1 | grep -v "locale modifiers"
rc=${PIPESTATUS[0]}
python3 - "$work/results.xml" <<'PY'
import sys, xml.etree.ElementTree as ET
try:
    a = ET.parse(sys.argv[1]).getroot().find("assembly")
except OSError:
    sys.exit("the test runner ended without results")
print(f"{a.get('passed')} passed, {int(a.get('failed')) + int(a.get('errors', 0))} failed, {a.get('skipped')} skipped")
PY
exit $rc
