#!/bin/bash
# Runs the program against the ESP8266 module stand-in (stubs/EspModule), or, given a command,
# runs that command in the same setting (the tests do). A socat pty pair joins the program's port
# $ESP_PORT (default /dev/ttyUSB0, so it shows in F1's port list) to the stand-in's end; the
# preload stubs/ptylines.c gives both ends the DTR/RTS lines and rates that Mono's SerialPort
# asks of a pty. The stand-in's log is $ESP_MODULE_LOG, its flash $ESP_MODULE_FLASH. Under Xvfb
# when there is no display.
set -e
here=$(cd "$(dirname "$0")" && pwd)
out=${ESP_STUBS_OUT:-/tmp/espprog-stubs}
mkdir -p "$out"
gcc -shared -fPIC -o "$out/ptylines.so" "$here/ptylines.c" -ldl
dotnet build -nologo -v q "$here/EspModule/EspModule.vbproj" -o "$out/module" >/dev/null
if [ "$#" = 0 ]; then
  dotnet build -nologo -v q "$here/../src/ESPProg.vbproj" >/dev/null
  set -- mono "$here/../src/bin/Debug/net48/ESPProg.exe"
fi
export ESP_PORT=${ESP_PORT:-/dev/ttyUSB0} ESP_MODULE_LOG=$out/module.log ESP_MODULE_FLASH=$out/flash.bin
rm -f "$out/module.tty"
socat pty,raw,echo=0,link="$ESP_PORT" pty,raw,echo=0,link="$out/module.tty" &
socat_pid=$!
while [ ! -e "$out/module.tty" ] || [ ! -e "$ESP_PORT" ]; do sleep 0.1; done
LD_PRELOAD=$out/ptylines.so mono "$out/module/EspModule.exe" "$out/module.tty" "$ESP_MODULE_FLASH" >"$ESP_MODULE_LOG" 2>&1 &
module_pid=$!
trap 'kill $module_pid $socat_pid 2>/dev/null' EXIT
export LD_PRELOAD=$out/ptylines.so MONO_IOMAP=all
status=0
if [ -n "$DISPLAY" ]; then "$@" || status=$?; else xvfb-run -a -s "-screen 0 1024x768x24" "$@" || status=$?; fi
exit $status
