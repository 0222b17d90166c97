#!/usr/bin/env bash
# Stand-in for the sensors' serial line, not part of the program. Starts a pseudo-terminal pair
# with socat: one end is linked as the port (SENSOR_PORT, default /dev/ttyUSB0), the other runs
# the sensor stand-in (SensorStub) for the addresses in SENSOR_ADDRESSES (default "1 2 5"). Then
# runs the command it is given with ptyserial.so preloaded, so that Mono's SerialPort can open
# the pty, and stops the line after it. Usage: stubs/sensor-line.sh COMMAND [ARGS...]
set -eu
here=$(cd "$(dirname "$0")" && pwd)
port=${SENSOR_PORT:-/dev/ttyUSB0}
addresses=${SENSOR_ADDRESSES:-1 2 5}

mkdir -p "$here/bin"
gcc -shared -fPIC -O2 -o "$here/bin/ptyserial.so" "$here/ptyserial.c" -ldl
dotnet build -nologo -v q -o "$here/bin" "$here/SensorStub/SensorStub.vbproj" >/dev/null

socat pty,raw,echo=0,link="$port" EXEC:"mono $here/bin/SensorStub.exe $addresses" &
line=$!
trap 'kill $line 2>/dev/null; wait $line 2>/dev/null || true' EXIT
for _ in $(seq 50); do [ -e "$port" ] && break; sleep 0.1; done

LD_PRELOAD="$here/bin/ptyserial.so${LD_PRELOAD:+:$LD_PRELOAD}" "$@"
