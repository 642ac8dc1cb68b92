#!/bin/bash
# README command (a): install what is missing, build everything and run every test.
set -e
cd "$(dirname "$0")/.."
SUDO=; [ "$(id -u)" = 0 ] || SUDO=sudo
need=
for p in mono-complete xvfb xauth ca-certificates-mono openssl x11-utils cups printer-driver-cups-pdf; do
    dpkg -s "$p" >/dev/null 2>&1 || need="$need $p"
done
if [ -n "$need" ]; then
    $SUDO apt-get update
    DEBIAN_FRONTEND=noninteractive $SUDO apt-get install -y $need
fi
dotnet build QBenterprise.sln

# The tests run the program against the stand-ins: a fresh talreVo server, a fresh QuickBooks
# company, and settings, desktop and opened files in a folder of their own.
bash tools/printer.sh
bash tools/server.sh --fresh
trap 'bash tools/server.sh stop' EXIT
work="$(mktemp -d)"
mkdir -p "$work/config/QuickBooks" "$work/Desktop"
cp stubs/QBXMLRP2/sampleCompany.xml "$work/config/QuickBooks/company.xml"
bash tools/helppages.sh "$work/pages"
export XDG_CONFIG_HOME="$work/config" XDG_DESKTOP_DIR="$work/Desktop" TEST_OPENED="$work/opened.txt"
export MONO_IOMAP=all LANG=en_US.UTF-8 PATH="$PWD/QBenterprise/tests/fakes:$work/pages:$PATH"
unset DISPLAY
xvfb-run -a dotnet test QBenterprise.sln --no-build
