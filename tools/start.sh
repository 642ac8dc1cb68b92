#!/bin/bash
# README command (b): start the program, with the stand-ins from stubs/ it needs.
set -e
cd "$(dirname "$0")/.."
bash tools/printer.sh
bash tools/server.sh
dotnet build QBenterprise/src
company="${XDG_CONFIG_HOME:-$HOME/.config}/QuickBooks/company.xml"
if [ ! -f "$company" ]; then
    mkdir -p "$(dirname "$company")"
    cp stubs/QBXMLRP2/sampleCompany.xml "$company"
fi
bash tools/helppages.sh .run/pages
export MONO_IOMAP=all LANG=en_US.UTF-8 PATH="$PWD/stubs/notepad:$PWD/.run/pages:$PATH"
cd QBenterprise/src/bin/Debug/net48
if [ -n "$DISPLAY" ]; then
    exec mono QBenterprise.exe
else
    exec xvfb-run -a mono QBenterprise.exe
fi
