#!/bin/bash
# 閲覧システムを起動する：SQL Server の代役、fastcgi-mono-server4、nginx（127.0.0.1）
# ポートは環境変数 WEB_PORT / FCGI_PORT / SQL_PORT、作業フォルダは RUN_DIR で変えられる。
# Ctrl+C（または SIGTERM）ですべて止まる。
set -e
cd "$(dirname "$0")"
ROOT=$(pwd)
WEB_PORT=${WEB_PORT:-8080}
FCGI_PORT=${FCGI_PORT:-9000}
SQL_PORT=${SQL_PORT:-14330}
RUN_DIR=${RUN_DIR:-$(mktemp -d)}
export MONO_IOMAP=all

if [ -z "$NO_BUILD" ]; then
    dotnet build "$ROOT/001_ASP/src/App.vbproj" -nologo -v q
    dotnet build "$ROOT/stubs/SqlServer/SqlServer.vbproj" -nologo -v q
fi

# Web ルートの写し（web.config のポートを置き換える）
rm -rf "$RUN_DIR/www" "$RUN_DIR/db"
mkdir -p "$RUN_DIR/www" "$RUN_DIR/db" "$RUN_DIR/nginx-tmp"
chmod 755 "$RUN_DIR"
tar -C "$ROOT/001_ASP/src" --exclude=./obj -cf - . | tar -C "$RUN_DIR/www" -xf -
sed -i "s/127\.0\.0\.1,14330/127.0.0.1,$SQL_PORT/" "$RUN_DIR/www/web.config"
mkdir -p "$RUN_DIR/www/log" "$RUN_DIR/www/output"

PIDS=()
stop() {
    trap - INT TERM EXIT
    [ -f "$RUN_DIR/nginx.pid" ] && kill "$(cat "$RUN_DIR/nginx.pid")" 2>/dev/null || true
    for p in "${PIDS[@]}"; do kill "$p" 2>/dev/null || true; done
    wait 2>/dev/null
}
trap stop INT TERM EXIT

# SQL Server の代役（スキーマと見本データから毎回作り直す）
dotnet "$ROOT/stubs/SqlServer/bin/SqlServer.dll" "$SQL_PORT" "$RUN_DIR/db" \
    "$ROOT/001_ASP/db/schema.sql" "$ROOT/stubs/SqlServer/sample.sql" > "$RUN_DIR/sqlserver.log" 2>&1 &
PIDS+=($!)
for i in $(seq 1 100); do grep -q ready "$RUN_DIR/sqlserver.log" && break; sleep 0.2; done
grep -q ready "$RUN_DIR/sqlserver.log" || { cat "$RUN_DIR/sqlserver.log"; exit 1; }

# 設定 41・43 の出力先（log、output）は作業フォルダからの相対パスなので Web ルートで動かす
(cd "$RUN_DIR/www" && exec fastcgi-mono-server4 /applications=/:"$RUN_DIR/www" /socket=tcp:127.0.0.1:$FCGI_PORT) \
    > "$RUN_DIR/fastcgi.log" 2>&1 &
PIDS+=($!)

sed -e "s|@RUN@|$RUN_DIR|g" -e "s|@WEB_PORT@|$WEB_PORT|g" -e "s|@FCGI_PORT@|$FCGI_PORT|g" \
    "$ROOT/hosting/nginx.conf" > "$RUN_DIR/nginx.conf"
nginx -e "$RUN_DIR/nginx-error.log" -c "$RUN_DIR/nginx.conf" -p "$RUN_DIR"

# 最初のページが返るまで待つ
for i in $(seq 1 150); do
    curl -s -o /dev/null "http://127.0.0.1:$WEB_PORT/login.aspx" && break
    sleep 0.2
done
echo "http://127.0.0.1:$WEB_PORT/login.aspx"
wait "${PIDS[@]}"
