#!/bin/sh
# Stand-in for the CAD system's prjtool.exe; setup.sh installs it as <program folder>/Prg/prjtool.exe.
#   "<name>" -getpath "<file>"       writes the project's folder into <file>, an empty line if unknown
#   "<name>" -create <machine> -name  creates the project in the net folder's Prj
p="$(dirname "$0")/../../Netz/Prj/$1.prj"
case "$2" in
  -getpath) if [ -d "$p" ]; then (cd "$p" && pwd); else echo; fi | sed 's/$/\r/' > "$(printf %s "$3" | tr '\\' /)" ;;
  -create) mkdir -p "$p" ;;
esac
