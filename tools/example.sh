#!/bin/bash
# README command (c): run the library's example.
set -e
cd "$(dirname "$0")/.."
dotnet build AccountingLinkCommon/example
mono AccountingLinkCommon/example/bin/Debug/net48/AccountingLinkCommon.Example.exe "$@"
