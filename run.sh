#!/usr/bin/env bash
# Starts one program against the controller stand-in behind the link COM3 in the program's folder:
#   bash run.sh 004_LORRALOR [card type 1..7] [stand-in options, e.g. --password WORD]   (build first: bash test.sh)
set -euo pipefail
root=$(cd "$(dirname "$0")" && pwd)
part=$1
cd "$root/$part/src/bin/Debug/net48"
socat pty,raw,echo=0,ignoreeof,link=COM3 EXEC:"mono $root/stubs/LCIC4CH/bin/Debug/net48/LCIC4CH.exe --type ${2:-3} ${*:3}" &
trap 'kill $!' EXIT
MONO_IOMAP=all mono "${part#*_}.exe"
