# Umgebung für Start und Tests (mit source laden): Stand-ins einrichten, Anzeige, Variablen
STUBS=$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)
export CAD_ROOT=${CAD_ROOT:-/var/tmp/cad-standin}
bash "$STUBS/cad/setup.sh"
bash "$STUBS/sftp/start.sh"
gcc -shared -fPIC -O2 -o "$STUBS/mono/libopener.so" "$STUBS/mono/opener.c" -ldl
export windir=$CAD_ROOT/Windows MONO_IOMAP=all PATH=$STUBS/bin:$PATH
# vor mono setzen: LD_PRELOAD=$OEFFNER (siehe stubs/mono/opener.c)
export OEFFNER=$STUBS/mono/libopener.so
if [ -z "$DISPLAY" ]; then
    pgrep -f "Xvfb :99" >/dev/null || { Xvfb :99 -screen 0 1280x1024x24 >/dev/null 2>&1 & sleep 2; }
    export DISPLAY=:99
fi
