#!/bin/bash
# Sets up the stand-in simulator install stubs/install (the simulator is a host program that can't be had here):
# copies the stand-in exe (stubs/StandIn, built by the solution) to the program names the code looks for, and
# writes the simulator's registry entries, HKLM\Software\Benchmark Sims\Falcon TORSATRA 4.37, into this checkout's
# own Mono machine registry stubs/registry. Whatever reads them runs with MONO_REGISTRY_PATH=<checkout>/stubs/registry.
set -e
cd "$(dirname "$0")"
EXE=StandIn/bin/Debug/net48/StandIn.exe
[ -f $EXE ] || dotnet build StandIn/StandIn.vbproj -nologo -v q
for f in Launcher.exe "Bin/x64/Falcon TORSATRA.exe" "Bin/x64/Falcon TORSATRA Test.exe" Bin/x64/Editor.exe \
  Tools/OpenGLLOD/OpenGLLOD.exe; do
  mkdir -p "install/$(dirname "$f")"
  cp $EXE "install/$f"
done
rm -rf registry
MONO_REGISTRY_PATH="$PWD/registry" mono $EXE -setup "$PWD/install"
