#!/usr/bin/env bash
# Starts a private MariaDB as ci/test.sh does (ci/db.sh), builds the example, points its App.config
# at that server and runs it under Mono: on $DISPLAY when there is one, else under Xvfb. The server
# stops when the example is closed.
set -euo pipefail
cd "$(dirname "$0")/.."
export MONO_IOMAP=all

. ci/db.sh

dotnet build examples/Falcon_Example/Falcon_Example.vbproj -nologo -v q
EXE=examples/Falcon_Example/bin/Debug/net48/Falcon_Example.exe
sed -i "s|key=\"Port\" value=\"[0-9]*\"|key=\"Port\" value=\"$PORT\"|" "$EXE.config"
if [ -n "${DISPLAY:-}" ]; then
  mono "$EXE"
else
  xvfb-run -a mono "$EXE"
fi
