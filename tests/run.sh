#!/bin/bash
# ビルドしてサイトを空きポートで起動し、xunit のテストを Mono で走らせる。
# 最後に「N passed, N failed」を出し、失敗があれば 0 以外で終わる。
cd "$(dirname "$0")/.."
ROOT=$(pwd)
free_port() { python3 -c 'import socket; s=socket.socket(); s.bind(("127.0.0.1",0)); print(s.getsockname()[1])'; }
set -e
dotnet build tests/Tests.vbproj -nologo -v q
dotnet build stubs/SqlServer/SqlServer.vbproj -nologo -v q
set +e
export WEB_PORT=$(free_port) FCGI_PORT=$(free_port) SQL_PORT=$(free_port)
export RUN_DIR=$(mktemp -d)
NO_BUILD=1 ./start.sh > "$RUN_DIR/start.log" 2>&1 &
START_PID=$!
for i in $(seq 1 300); do grep -q "^http://" "$RUN_DIR/start.log" 2>/dev/null && break; sleep 0.5; done
grep -q "^http://" "$RUN_DIR/start.log" || { cat "$RUN_DIR/start.log"; kill $START_PID; exit 1; }
export SITE_URL="http://127.0.0.1:$WEB_PORT/"
export RUN_DIR
RUNNER=$(ls -d ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
MONO_IOMAP=all mono "$RUNNER" tests/bin/Debug/net48/Tests.dll -noshadow -noappdomain -parallel none -xml "$RUN_DIR/results.xml" "$@"
RC=$?
kill $START_PID; wait $START_PID 2>/dev/null
python3 - "$RUN_DIR/results.xml" <<'PY'
import sys, xml.etree.ElementTree as ET
try:
    r = ET.parse(sys.argv[1]).getroot()
    p = sum(int(a.get('passed', 0)) for a in r.iter('assembly'))
    f = sum(int(a.get('failed', 0)) + int(a.get('errors', 0)) for a in r.iter('assembly'))
except Exception:
    p, f = 0, 1
print('%d passed, %d failed' % (p, f))
PY
exit $RC
