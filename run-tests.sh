#!/usr/bin/env bash
# Installs what is missing, builds every project and runs every test under Mono (forms under Xvfb).
set -uo pipefail
cd "$(dirname "$0")"
sudo=$([ "$(id -u)" = 0 ] || echo sudo)
missing=""
for package in mono-complete xvfb unixodbc libsqliteodbc sqlite3; do
    dpkg -s "$package" >/dev/null 2>&1 || missing="$missing $package"
done
if [ -n "$missing" ]; then
    $sudo apt-get update -qq && DEBIAN_FRONTEND=noninteractive $sudo apt-get install -y -qq $missing >/dev/null || exit 1
fi
dotnet build Galtarix.sln -nologo -v q -clp:ErrorsOnly || exit 1

runner=$HOME/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
# The tests write the settings of a fresh installation into a registry of their own.
export MONO_IOMAP=all MONO_EVENTLOG_TYPE=local:$(mktemp -d) MONO_REGISTRY_PATH=$(mktemp -d)
log=$(mktemp)
status=0
# The verdict is each assembly's summary: Mono may abort at exit on a thread that WCF's named-pipe
# listener leaves waiting, after the summary is printed.
assemblies=$(find . -path '*Tests/bin/Debug/net48/*Tests.dll' | sort)
for assembly in $assemblies; do
    xvfb-run -a mono "$runner" "$assembly" -noshadow -noappdomain -parallel none 2>&1 | tee -a "$log"
done
[ "$(grep -c 'Total: [0-9]*, Errors' "$log")" = "$(echo $assemblies | wc -w)" ] || status=1
passed=0; failed=0
while read -r total errors fails skipped; do
    passed=$((passed + total - errors - fails - skipped)); failed=$((failed + errors + fails))
done < <(sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p' "$log")
[ "$failed" = 0 ] && [ "$passed" -gt 0 ] || status=1
echo "Tests: $passed passed, $failed failed"
exit $status
