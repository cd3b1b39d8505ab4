#!/usr/bin/env bash
# Starts OutMstDataTool under Mono: the database stand-in first (started only when it is down), then
# the program, built into a working folder outside the project folders (OUTMST_RUN, by default
# /var/tmp/outmst-run) that holds setting.xml, with stubs/ on PATH for the Explorer stand-in.
set -eu
here=$(cd "$(dirname "$0")" && pwd)
run=${OUTMST_RUN:-/var/tmp/outmst-run}
bash "$here/stubs/oracle-db.sh"
dotnet build "$here/OutMstDataTool/src/OutMstDataTool.vbproj" -nologo -v q -o "$run/bin"
[ -f "$run/setting.xml" ] || cp "$run/bin/setting.xml" "$run/"
cd "$run"
PATH="$here/stubs:$PATH" exec mono "$run/bin/OutMstDataTool.exe"
