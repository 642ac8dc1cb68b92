#!/bin/bash
# Starts the stand-in talreVo server (stubs/talreVoServer), which also answers the vendor's
# update service, on https://127.0.0.1 (port 443, or $TALREVO_PORT).
#
#   bash tools/server.sh           start it (nothing to do if it is already running)
#   bash tools/server.sh --fresh   stop it, reset the working data from the shipped file, start it
#   bash tools/server.sh stop      stop it
#
# Working files go to .run/ next to tools/: the certificate (server.crt, server.key, server.pfx),
# the working copy of the data (talreVoData.json), server.pid and server.log. The shipped
# stubs/talreVoServer/talreVoData.json is never written to.
set -e

ROOT="$(cd "$(dirname "$0")/.." && pwd)"
RUN="$ROOT/.run"
PROJECT="$ROOT/stubs/talreVoServer"
EXE="$PROJECT/bin/Debug/net48/talreVoServer.exe"
PORT="${TALREVO_PORT:-443}"
SUDO=; [ "$(id -u)" = 0 ] || SUDO=sudo

running() {
    [ -f "$RUN/server.pid" ] && $SUDO kill -0 "$(cat "$RUN/server.pid")" 2>/dev/null
}

stop_server() {
    if running; then
        pid="$(cat "$RUN/server.pid")"
        $SUDO kill "$pid"
        for _ in $(seq 50); do
            $SUDO kill -0 "$pid" 2>/dev/null || break
            sleep 0.1
        done
        echo "talreVo server stopped (pid $pid)"
    fi
    rm -f "$RUN/server.pid"
}

FRESH=
case "$1" in
    stop) stop_server; exit 0 ;;
    --fresh) FRESH=1 ;;
    "") ;;
    *) echo "usage: $0 [--fresh | stop]" >&2; exit 2 ;;
esac

mkdir -p "$RUN"

# (a) A self-signed certificate for every name the program calls, trusted system-wide; Debian's
# ca-certificates-mono copies it into Mono's store when update-ca-certificates runs. Each new
# certificate gets its own subject (OU), since Mono's store files certificates by subject hash
# and does not take a replacement with the same subject in one pass.
if [ ! -f "$RUN/server.pfx" ]; then
    openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -sha256 \
        -keyout "$RUN/server.key" -out "$RUN/server.crt" \
        -subj "/CN=localhost/O=talreVo stand-in/OU=$(date +%Y%m%d%H%M%S)" \
        -addext "subjectAltName=DNS:localhost,DNS:updates.example,DNS:lookup.vendor.example,IP:127.0.0.1" \
        -addext "basicConstraints=critical,CA:TRUE" \
        -addext "keyUsage=critical,digitalSignature,keyEncipherment,keyCertSign" \
        -addext "extendedKeyUsage=serverAuth" 2>/dev/null
    # Mono reads PKCS#12 only with the older ciphers.
    openssl pkcs12 -export -in "$RUN/server.crt" -inkey "$RUN/server.key" -out "$RUN/server.pfx" \
        -passout pass: -certpbe PBE-SHA1-3DES -keypbe PBE-SHA1-3DES -macalg sha1
fi
TRUSTED=/usr/local/share/ca-certificates/talrevo-stand-in.crt
if ! cmp -s "$RUN/server.crt" "$TRUSTED"; then
    $SUDO cp "$RUN/server.crt" "$TRUSTED"
    $SUDO update-ca-certificates >/dev/null 2>&1
fi

# (b) The update service's host names point here.
for name in updates.example lookup.vendor.example; do
    if ! grep -Eq "^[[:space:]]*127\.0\.0\.1[[:space:]](.*[[:space:]])?$name([[:space:]]|\$)" /etc/hosts; then
        echo "127.0.0.1 updates.example lookup.vendor.example" | $SUDO tee -a /etc/hosts >/dev/null
        break
    fi
done

# (c) Build when the program is missing or older than its sources; copy the shipped data.
if [ ! -f "$EXE" ] || [ -n "$(find "$PROJECT" -maxdepth 1 \( -name '*.vb' -o -name '*.vbproj' \) -newer "$EXE")" ]; then
    dotnet build "$PROJECT/talreVoServer.vbproj" -nologo -v q
fi
if [ -n "$FRESH" ]; then
    stop_server
fi
if [ -n "$FRESH" ] || [ ! -f "$RUN/talreVoData.json" ]; then
    cp "$PROJECT/talreVoData.json" "$RUN/talreVoData.json"
fi

# (d) Start it in the background and wait until it answers.
if running; then
    echo "talreVo server already running (pid $(cat "$RUN/server.pid"))"
    exit 0
fi
$SUDO nohup mono "$EXE" --port "$PORT" --cert "$RUN/server.pfx" --data "$RUN/talreVoData.json" \
    >"$RUN/server.log" 2>&1 </dev/null &
echo $! >"$RUN/server.pid"
for _ in $(seq 100); do
    if curl -s -o /dev/null --cacert "$RUN/server.crt" "https://localhost:$PORT/update/accountsUpdatev11.php"; then
        echo "talreVo server running on https://127.0.0.1:$PORT (pid $(cat "$RUN/server.pid"), log $RUN/server.log)"
        exit 0
    fi
    if ! running; then break; fi
    sleep 0.2
done
echo "talreVo server did not start; see $RUN/server.log" >&2
cat "$RUN/server.log" >&2
stop_server
exit 1
