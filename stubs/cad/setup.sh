#!/bin/bash
# Stand-in for the CAD system (Allplan 2024) on this machine; idempotent, run as root.
# Builds its folder tree under CAD_ROOT (default /var/tmp/cad-standin) with a ListenGenerator, an
# AttributEditor and a Windows folder (start the wizard with windir=$CAD_ROOT/Windows), and writes
# the InstallRoot values into Mono's machine registry (MONO_REGISTRY_PATH, default /etc/mono/registry).
set -e
R=${CAD_ROOT:-/var/tmp/cad-standin} V=2024 S=$(cd "$(dirname "$0")" && pwd)
# INI-Datei als UTF-16 mit BOM und CRLF
ini() { mkdir -p "$(dirname "$1")"; { printf '\xff\xfe'; printf '%s\n' "$2" | sed 's/$/\r/' | iconv -f UTF-8 -t UTF-16LE; } > "$1"; }

mkdir -p "$R"/{Programm/Prg,ProgramData/Etc,Netz/{Std,Prj/Beispielprojekt.prj,Net},Daten,ListenGenerator/Daten,GAEB}
# Windows kennt keine Gross-/Kleinschreibung: Schreibweisen des Codes als Links
ln -sfn Etc "$R/ProgramData/etc"; ln -sfn Etc "$R/ProgramData/ETC"; ln -sfn Std "$R/Netz/STD"
ln -sfn Prg "$R/Programm/PRG"; ln -sfn Prg "$R/Programm/prg"
install -m 755 "$S/prjtool.sh" "$R/Programm/Prg/prjtool.exe"
sed "s|@NETZ@|$R/Netz|" "$S/NetManager.xml" > "$R/ProgramData/Etc/NetManager.xml"
cp "$S/Project.Dat.xml" "$R/Netz/Prj/"
ini "$R/ProgramData/Etc/BIM-EASY.$V" $'[0001]\nVersion=1.0'
ini "$R/Windows/syrora.ini" $'[ListenGenerator]\nAppPath6='"$R/ListenGenerator"
ini "$R/ListenGenerator/csp.ini" $'[ListenGenerator]\nPfad='"$R/ListenGenerator/Daten"
ini "$R/ListenGenerator/Version.ini" $'[Version]\nBuild=6.0.0.1'
ini "$R/Netz/Std/Reports/deu/syrora AttributEditor/Settings/Definition.ini" $'[GAEB]\nPath='"$R/GAEB"

K=${MONO_REGISTRY_PATH:-/etc/mono/registry}/LocalMachine/software/nemetschek/allplan/$V.0/installroot
mkdir -p "$K"
{ echo '<values>'
  for v in Program:/Programm/Prg ProgramData:/ProgramData Net:/Netz Data:/Daten; do
    echo "<value name=\"${v%%:*}Drive\" type=\"string\">$R</value>"
    echo "<value name=\"${v%%:*}Path\" type=\"string\">${v#*:}</value>"
  done
  echo '</values>'; } > "$K/values.xml"
