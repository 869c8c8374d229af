#!/usr/bin/env bash
# Starts a private MariaDB on 127.0.0.1 (own data dir, event scheduler on), loads database/,
# builds the solution and runs the tests under Xvfb, then stops the server it started.
set -euo pipefail
cd "$(dirname "$0")/.."
ROOT=$PWD
export MONO_IOMAP=all

. ci/db.sh

dotnet build Falcon_Dic.slnx -nologo -v q
xvfb-run -a dotnet test tests/Falcon_Dic.Tests/Falcon_Dic.Tests.vbproj --no-build -nologo --logger "console;verbosity=normal" "$@"
