#!/bin/bash
# Lays out the program's help pages under folder $1 (to be put on PATH), each one the browser
# stand-in stubs/help/open-page.
root="$(cd "$(dirname "$0")/.." && pwd)"
mkdir -p "$1/http:/help.talrevo.co"
for page in '?p=56' '?p=56#setup'; do
    ln -sf "$root/stubs/help/open-page" "$1/http:/help.talrevo.co/$page"
done
