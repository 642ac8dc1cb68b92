#!/bin/bash
# README command (a): install what is missing, build everything and run every test.
set -e
cd "$(dirname "$0")/.."
SUDO=; [ "$(id -u)" = 0 ] || SUDO=sudo
need=
for p in mono-complete xvfb xauth ca-certificates-mono openssl; do
    dpkg -s "$p" >/dev/null 2>&1 || need="$need $p"
done
if [ -n "$need" ]; then
    $SUDO apt-get update
    DEBIAN_FRONTEND=noninteractive $SUDO apt-get install -y $need
fi
dotnet build QBenterprise.sln
xvfb-run -a dotnet test QBenterprise.sln --no-build
