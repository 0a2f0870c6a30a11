#!/usr/bin/env bash
# Builds everything, starts the program with its stand-ins (scripts/start.sh), runs every test
# assembly under Mono, stops the program, and ends with one line "N passed, N failed".
set -u
top=$(cd "$(dirname "$0")/.." && pwd)
run=$top/.run
export MONO_IOMAP=all
dotnet build "$top/ZaltaZa.sln" -nologo -v q || exit 1
rm -f "$run/data.db"
bash "$top/scripts/start.sh" || exit 1
trap 'bash "$top/scripts/stop.sh"' EXIT
runner=$(ls "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
passed=0; failed=0
for dll in "$top/tests/ZaltaZa.Tests/bin/Debug/net48/ZaltaZa.Tests.dll" "$top/tests/ZaltaZa.VBTests/bin/Debug/net48/ZaltaZa.VBTests.dll"; do
  xml="$run/$(basename "$dll" .dll).xml"
  rm -f "$xml"
  mono "$runner" "$dll" -noshadow -nologo -xml "$xml"
  if [ -f "$xml" ]; then
    t=$(grep -o '<assembly [^>]*' "$xml" | grep -o ' total="[0-9]*"' | grep -o '[0-9]*')
    f=$(grep -o '<assembly [^>]*' "$xml" | grep -o ' failed="[0-9]*"' | grep -o '[0-9]*')
    e=$(grep -o '<assembly [^>]*' "$xml" | grep -o ' errors="[0-9]*"' | grep -o '[0-9]*')
    s=$(grep -o '<assembly [^>]*' "$xml" | grep -o ' skipped="[0-9]*"' | grep -o '[0-9]*')
    passed=$((passed + t - f - s)); failed=$((failed + f + e))
  else
    failed=$((failed + 1))
  fi
done
echo "$passed passed, $failed failed"
[ "$failed" = 0 ]
