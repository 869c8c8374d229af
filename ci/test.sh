#!/usr/bin/env bash
# Starts a private MariaDB on 127.0.0.1 (own data dir, event scheduler on), loads database/,
# builds the solution and runs the tests under Xvfb, then stops the server it started.
set -euo pipefail
cd "$(dirname "$0")/.."
ROOT=$PWD
export MONO_IOMAP=all

. ci/db.sh

dotnet build Falcon_Dic.slnx -nologo -v q
# Mono's file dialogs reopen the folder they last showed (kept in ~/.mono/mwf_config); a folder
# that a test has since removed makes the next dialog spin, so the tests start without it.
rm -f "$HOME/.mono/mwf_config"
xvfb-run -a dotnet test tests/Falcon_Dic.Tests/Falcon_Dic.Tests.vbproj --no-build -nologo --logger "console;verbosity=normal" --blame-hang --blame-hang-timeout 5m "$@"
