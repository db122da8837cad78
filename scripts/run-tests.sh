#!/bin/bash
# Builds MT2106 and runs its tests under Mono and Xvfb against the project's own PostgreSQL.
set -e
top=$(cd "$(dirname "$0")/.." && pwd)
bash "$top/scripts/db.sh"
export LANG=ja_JP.UTF-8 MONO_IOMAP=all DOTNET_CLI_UI_LANGUAGE=en
cd "$top"
dotnet build tests/MT2106.Tests/MT2106.Tests.vbproj -nologo -v q
xvfb-run -a -s "-screen 0 1280x1024x24" dotnet test tests/MT2106.Tests/MT2106.Tests.vbproj --no-build -nologo
