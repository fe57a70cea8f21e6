#!/bin/bash
# Sets up the stand-in simulator install stubs/install (the simulator is a host program that can't be had here):
# copies the stand-in exe (stubs/StandIn, built by the solution) to the program names the code looks for, and
# writes the simulator's registry entries, HKLM\Software\Benchmark Sims\Falcon TORSATRA 4.37, into this checkout's
# own Mono machine registry stubs/registry. Whatever reads them runs with MONO_REGISTRY_PATH=<checkout>/stubs/registry.
# It also writes the theatre the program reads (theater.lst, korea.tdf, the campaign te_new.tac); the theatre's
# background, install/Data/Terrdata/korea/theater.png, is a blank placeholder picture kept in the repository.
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

# le32 N: N as 4 little-endian bytes, in hex.
le32() { printf '%02x%02x%02x%02x' $(($1 & 255)) $(($1 >> 8 & 255)) $(($1 >> 16 & 255)) $(($1 >> 24 & 255)); }
# write_tac FILE: the campaign te_new.tac, a directory with the one entry te_new.cmp, whose block holds the
# LZSS-coded campaign record: zeros but the theatre size, 1024 x 1024 km, at offsets 1934 and 1936.
write_tac() {
  local size=2141 bits="" hex="" i k v
  # LZSS with literals only: a 1 bit, then the byte's 8 bits, high bit first; a 0 bit and window position 0 end it.
  for ((i = 0; i < size; i++)); do
    case $i in 1935 | 1937) v=4 ;; *) v=0 ;; esac
    bits+=1
    for ((k = 7; k >= 0; k--)); do bits+=$((v >> k & 1)); done
  done
  bits+=0000000000000
  while ((${#bits} % 8)); do bits+=0; done
  for ((i = 0; i < ${#bits}; i += 8)); do printf -v v '%02x' $((2#${bits:i:8})); hex+=$v; done
  local n=$((${#bits} / 8))
  hex="$(le32 $((12 + n)))$(le32 $n)$(le32 $size)$hex$(le32 1)0a74655f6e65772e636d70$(le32 4)$(le32 $((8 + n)))"
  printf "$(sed 's/../\\x&/g' <<< "$hex")" > "$1"
}

# theater.lst names the .tdf files (relative to Data\Terrdata); a .tdf gives the theatre's name and its folders
# (relative to Data).
T=install/Data/Terrdata/theaterdefinition
mkdir -p $T install/Data/Campaign
printf '%s\n' 'theaterdefinition\korea.tdf' > $T/theater.lst
printf '%s\n' 'name Korea KTO' 'campaigndir Campaign' 'terraindir Terrdata\korea' 'artdir Art' 'objectdir Objects' > $T/korea.tdf
write_tac install/Data/Campaign/te_new.tac
# The campaign save folder as the program spells it (data\campaign\SAVE; names match in case here), where new maps
# go until a map is opened.
mkdir -p install/data/campaign/SAVE
