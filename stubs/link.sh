#!/bin/bash
# Stand-in for the serial line and the controller (not the real thing): a socat pty pair, one end
# linked as /dev/ttyUSB0 for the program, the controller stand-in on the other end.
#   bash stubs/link.sh start [HAT560|HAT520|HAT530] [ADDR]    bash stubs/link.sh stop
# HAT500_PORT and HAT500_LOG move the link and the log (for runs side by side).
# The program must run with LD_PRELOAD=<stubs>/ptyshim.so (printed by start) to open the pty.
set -e
dir=$(cd "$(dirname "$0")" && pwd)
port=${HAT500_PORT:-/dev/ttyUSB0} log=${HAT500_LOG:-/tmp/hat500-controller.log}
ctl=/tmp/hat500-ctl-${port##*/} pids=/tmp/hat500-link-${port##*/}.pids
exe=$dir/Controller/bin/Release/net48/Controller.exe

stop() {
    if [ -f $pids ]; then
        for p in $(cat $pids); do kill $p 2>/dev/null || true; done
        for p in $(cat $pids); do for i in 1 2 3 4 5 6 7 8 9 10; do kill -0 $p 2>/dev/null && sleep 0.2; done; done
        rm -f $pids
    fi
    for l in $port $ctl; do [ -L $l ] && rm -f $l; done
    return 0
}

case "$1" in
start)
    stop
    if [ ! -f $dir/ptyshim.so ] || [ $dir/ptyshim.c -nt $dir/ptyshim.so ]; then
        gcc -shared -fPIC -O2 -o $dir/ptyshim.so $dir/ptyshim.c -ldl
    fi
    if [ ! -f $exe ] || [ $dir/Controller/Controller.vb -nt $exe ] || [ $dir/Controller/Controller.vbproj -nt $exe ]; then
        dotnet build $dir/Controller -c Release -nologo -v q >/tmp/hat500-controller-build.log 2>&1 ||
            { cat /tmp/hat500-controller-build.log; exit 1; }
    fi
    if [ -e $port ] && [ ! -L $port ]; then echo "$port exists and is not a link; not replacing it" >&2; exit 1; fi
    socat pty,raw,echo=0,link=$port pty,raw,echo=0,link=$ctl </dev/null >$log 2>&1 &
    echo $! >$pids
    for i in $(seq 50); do [ -e $port ] && [ -e $ctl ] && break; sleep 0.1; done
    mono $exe ${2:-HAT560} $ctl ${3:-1} </dev/null >>$log 2>&1 &
    echo $! >>$pids
    for i in $(seq 100); do grep -q "controller stand-in" $log && break; sleep 0.1; done
    grep -q "controller stand-in" $log || { cat $log >&2; stop; exit 1; }
    echo "link: $port <-> controller stand-in ${2:-HAT560}, address ${3:-1}; log: $log"
    echo "run the program with LD_PRELOAD=$dir/ptyshim.so"
    ;;
stop)
    stop
    ;;
*)
    echo "usage: bash $0 start [HAT560|HAT520|HAT530] [ADDR] | stop" >&2
    exit 2
    ;;
esac
