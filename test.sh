#!/bin/sh
# Builds both parts, the stand-ins and the example, and runs all tests under Mono.
# Starts an Xvfb display with the openbox window manager when none is set.
set -e
cd "$(dirname "$0")"
if [ -z "$DISPLAY" ]; then exec xvfb-run -a -s "-screen 0 1280x1024x24" env TEST_SH_OPENBOX=1 "$0" "$@"; fi
if [ -n "$TEST_SH_OPENBOX" ]; then openbox & trap "kill $!" EXIT; sleep 1; fi
dotnet build examples/ToolboxExample/ToolboxExample.vbproj
dotnet test tests/Toolbox.Tests/Toolbox.Tests.vbproj
dotnet test tests/AlviRio.Tests/AlviRio.Tests.vbproj
