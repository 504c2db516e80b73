#!/usr/bin/env bash
# Builds everything (program, licensing library, stand-ins, native Windows API stand-in, tests)
# and runs the tests under Mono and Xvfb. Test data goes to a fresh temporary folder; the stand-ins
# for the Windows programs the code starts (stubs/host) go on PATH.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build tests/Tests.vbproj -c Release -nologo -clp:NoSummary
packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
work=$(mktemp -d)
export MONO_IOMAP=all HOME="$work/home" ALTERIX_REGISTRY_DIR="$work/registry" PATH="$PWD/stubs/host:$PATH"
mkdir -p "$HOME" "$ALTERIX_REGISTRY_DIR"
cd tests/bin/Release/net48
# -noappdomain: unloading the tests' AppDomain under Mono sometimes aborted the runner after the
# last test (a heap error in libgdiplus while a finalizer freed a StringFormat).
xvfb-run -a timeout 900 mono "$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" Tests.dll -noshadow -noappdomain -parallel none "$@"
