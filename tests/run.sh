#!/usr/bin/env bash
# Builds everything (both parts, stubs, examples, tests), then runs the xunit tests under Mono in Xvfb.
set -euo pipefail
cd "$(dirname "$0")/.."
dotnet build Everything.sln -nologo -v q -clp:ErrorsOnly
export MONO_IOMAP=all LANG=C.UTF-8 APPDATA=${APPDATA:-$(mktemp -d)}
export CRYSTAL_PRINT_DIR=${CRYSTAL_PRINT_DIR:-$APPDATA/printed} XDG_DATA_HOME=${XDG_DATA_HOME:-$APPDATA/data}
runner=${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
# Mono keeps the current user's registry (GetSetting/SaveSetting) in $HOME/.mono/registry: HOME is the run's own folder.
HOME=$APPDATA/home xvfb-run -a -s "-screen 0 1280x1024x24" mono "$runner" tests/bin/Debug/net48/Tests.dll -parallel none -noshadow "$@"
