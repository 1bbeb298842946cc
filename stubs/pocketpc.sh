#!/usr/bin/env bash
# Pocket PC stand-in: lays out the device's folders \My Documents and \Program Files\PocketInvGis,
# installs the built data files into the second as the device's installer would, and runs the
# built PocketInvGis.exe under Mono with MONO_IOMAP=all, passing on its one optional argument,
# under Xvfb where no display is set.
set -e
out="$(cd "$(dirname "$0")/.." && pwd)/src/bin/Debug/net48"
mkdir -p "/My Documents" "/Program Files/PocketInvGis"
cp "$out"/Datos/*.txt "/Program Files/PocketInvGis/"
export MONO_IOMAP=all
if [ -n "$DISPLAY" ]; then
  exec mono "$out/PocketInvGis.exe" "$@"
fi
exec xvfb-run -a mono "$out/PocketInvGis.exe" "$@"
