#!/usr/bin/env bash
# ./run.sh test  : installs what is missing, builds, runs the tests under Mono and Xvfb.
# ./run.sh start : installs what is missing, builds, starts DWG Cataloger under Mono.
set -euo pipefail
cd "$(dirname "$0")"
missing=""
for pkg in mono-complete xvfb xdg-utils; do
  dpkg -s "$pkg" >/dev/null 2>&1 || missing="$missing $pkg"
done
if [ -n "$missing" ]; then
  sudo=$([ "$(id -u)" = 0 ] || echo sudo)
  $sudo apt-get update
  DEBIAN_FRONTEND=noninteractive $sudo apt-get install -y $missing
fi
export MONO_IOMAP=all
case "${1:-}" in
  test)
    dotnet build tests -c Release
    runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe"
    # A home of their own keeps the tests' trial values (~/.mono/registry) away from the user's.
    HOME=$(mktemp -d) xvfb-run -a mono "$runner" tests/bin/Release/net48/DWGCataloger.Tests.dll -parallel none -noshadow \
      | tee /dev/stderr | awk '/Total:/ { for (i = 1; i < NF; i++) n[$i] = $(i + 1) + 0
          print n["Total:"] - n["Errors:"] - n["Failed:"] - n["Skipped:"] " passed, " n["Errors:"] + n["Failed:"] " failed, " n["Skipped:"] " skipped" }'
    ;;
  start)
    dotnet build src -c Release
    # A desktop session has these folders; Form1's default paths and dialogs start in them.
    mkdir -p "$HOME/Desktop" "$HOME/Pictures" "$HOME/Documents"
    if [ -n "${DISPLAY:-}" ]; then
      exec mono src/bin/Release/net48/DWGCataloger.exe
    fi
    exec xvfb-run -a mono src/bin/Release/net48/DWGCataloger.exe
    ;;
  *) echo "usage: ./run.sh test|start" >&2; exit 2 ;;
esac
