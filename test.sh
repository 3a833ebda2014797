#!/usr/bin/env bash
# Installs what is missing (Mono, its Windows Forms library, Xvfb), builds everything and runs all
# tests under Mono and Xvfb. Ends with a line "N passed, N failed".
set -euo pipefail
cd "$(dirname "$0")"

packages="mono-devel libmono-system-windows-forms4.0-cil xvfb xauth"
if ! dpkg -s $packages >/dev/null 2>&1; then
    apt-get update
    DEBIAN_FRONTEND=noninteractive apt-get install -y $packages
fi

dotnet build ZenviMex.slnx -nologo -v quiet

runner="$(dotnet nuget locals global-packages --list | sed 's/^global-packages: *//')/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
log="$(mktemp)"
status=0
xvfb-run -a mono "$runner" tests/bin/Debug/net48/ZenviMex.Tests.dll -parallel none -noappdomain > "$log" 2>&1 || status=$?
cat "$log"
awk '/Total: [0-9]+, Errors:/ { gsub(",", ""); print $3 - $5 - $7 - $9 " passed, " $5 + $7 " failed" }' "$log"
rm -f "$log"
exit $status
