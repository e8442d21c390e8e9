#!/usr/bin/env bash
# Starts one program against the controller stand-in behind the link COM3 in the program's folder:
#   bash run.sh 004_LORRALOR [card type 1..7] [stand-in options, e.g. --password WORD]   (build first: bash test.sh)
# With --bus 3,5,7 the stand-in plays a bus of cards behind an RS-485 adapter port (see README).
set -euo pipefail
root=$(cd "$(dirname "$0")" && pwd)
part=$1
cd "$root/$part/src/bin/Debug/net48"
link=COM3; rm -f COM3
if [[ " ${*:3} " =~ " --bus "([0-9,]+) ]]; then
  # A bus of cards behind an RS-485 adapter port: COM3 -> ADAM-4561 -> the pty; card a weighs a kg.
  link=ADAM-4561; ln -s $link COM3
  for a in ${BASH_REMATCH[1]//,/ }; do [ -e LCIC4CH_load_$a.txt ] || echo $((100000 + 100 * a)) >LCIC4CH_load_$a.txt; done
fi
socat pty,raw,echo=0,ignoreeof,link=$link EXEC:"mono $root/stubs/LCIC4CH/bin/Debug/net48/LCIC4CH.exe --type ${2:-3} $(echo ${*:3} | sed 's/,/\\,/g')" &
trap 'kill $!' EXIT
MONO_IOMAP=all mono "${part#*_}.exe"
