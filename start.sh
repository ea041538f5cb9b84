#!/bin/sh
# Builds the program and starts it in its own folder, set up from stubs/: an adapter chosen, the
# sample flash file under "E8 File" and a fresh copy of the ECU folder.
set -e
root=$(cd "$(dirname "$0")" && pwd)
dotnet build "$root/src/E8ParameterProgrammingTool.vbproj" -nologo -clp:ErrorsOnly
sh "$root/stubs/choose-adapter.sh" "Stand-in adapter"
cd "$root/src/bin/Debug/net48"
mkdir -p "E8 File"
cp "$root/stubs/sample.hex" "E8 File/NA_Flashware_DPL2_1_83_1_21-2460035052L.hex"
rm -rf ECU
cp -r "$root/stubs/ECU" ECU
MONO_IOMAP=all xvfb-run -a mono E8ParameterProgrammingTool.exe
