#!/bin/bash
# The README's start and test commands (a helper script, not part of the program): builds, makes a
# cups-pdf printer the default when there is none, sets up the serial link with the controller
# stand-in (stubs/link.sh) and starts the program with Mono under the current display.
#   bash stubs/hat500.sh start [HAT560|HAT520|HAT530]      bash stubs/hat500.sh test
set -e
root=$(cd "$(dirname "$0")/.." && pwd)
cd "$root"
export MONO_IOMAP=all
printer() {
    pgrep -x cupsd >/dev/null || cupsd
    for i in $(seq 50); do lpstat -r 2>/dev/null | grep -q "is running" && break; sleep 0.1; done
    lpstat -d 2>/dev/null | grep -q "destination:" ||
        { lpadmin -p PDF -v cups-pdf:/ -E -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd 2>/dev/null; lpadmin -d PDF; }
}
case "$1" in
start)
    dotnet build src -nologo -v q
    printer
    bash stubs/link.sh start "${2:-HAT560}"
    trap 'bash stubs/link.sh stop' EXIT
    LD_PRELOAD=$root/stubs/ptyshim.so mono src/bin/Debug/net48/HAT500.exe
    ;;
test)
    printer
    gcc -shared -fPIC -O2 -o stubs/ptyshim.so stubs/ptyshim.c -ldl
    dotnet build stubs/Controller -c Release -nologo -v q
    LD_PRELOAD=$root/stubs/ptyshim.so dotnet test tests -nologo
    ;;
*)
    echo "usage: bash $0 start [HAT560|HAT520|HAT530] | test" >&2
    exit 2
    ;;
esac
