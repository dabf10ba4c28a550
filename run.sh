#!/usr/bin/env bash
# bash run.sh test: builds all, runs the tests under Xvfb.  bash run.sh start: starts TELVIVIA.
# Both build fresh databases from stubs/data.sql and start the SQL Server stand-in (stubs/) on the
# port that src/App.config names, and stop it when done.
set -eu
cd "$(dirname "$0")"
dotnet build tests/TELVIVIA.Tests.vbproj -nologo -v q
export STANDIN_DATA=$(mktemp -d) STANDIN_SCRIPT=$PWD/stubs/data.sql
port=$(sed -n 's/.*Data Source=[^,"]*,\([0-9]*\).*/\1/p' src/App.config)
mono stubs/bin/Debug/net48/SqlStandIn.exe "$port" "$STANDIN_DATA" "$STANDIN_SCRIPT" &
trap 'kill $! 2>/dev/null; rm -rf "$STANDIN_DATA"' EXIT
until (: > "/dev/tcp/127.0.0.1/$port") 2>/dev/null; do kill -0 $! && sleep 0.2 || exit 1; done
x=xvfb-run\ -a
if [ "${1:-}" = start ]; then
  [ -n "${DISPLAY:-}" ] && x=
  cd src/bin/Debug/net48 && $x mono TELVIVIA.exe
else
  $x mono "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe tests/bin/Debug/net48/TELVIVIA.Tests.dll
fi
