#!/usr/bin/env bash
# Builds the program, its stand-ins and its tests, then, inside a private network namespace (where
# this machine's name resolves to 127.0.0.1 and nothing leaves the machine), starts the stand-ins
# of stubs/ and either runs the tests or starts the program.
#   ./run.sh test     fresh stand-in data in .testdata/; ends with a line "N passed, N failed"
#   ./run.sh start    the program, installed in .data/app/ (its settings and database stay there)
set -eu
cd "$(dirname "$0")"
mode="${1:-start}"
top="$PWD"

if [ -z "${KB_INSIDE:-}" ]; then
    dotnet build KnockingBox.slnx -nologo -v quiet
    gcc -shared -fPIC -o stubs/ptyshim/ptyshim.so stubs/ptyshim/ptyshim.c -ldl
    exec unshare -n env KB_INSIDE=1 bash "$0" "$mode"
fi

ip link set lo up
if [ "$mode" = test ]; then data="$top/.testdata"; rm -rf "$data"; else data="$top/.data"; fi
mkdir -p "$data/db"
pids=()
cleanup() {
    devices_stop 2>/dev/null || true
    for pid in "${pids[@]}"; do kill "$pid" 2>/dev/null || true; done
}
trap cleanup EXIT

# SQL Server stand-in (TCP 1433, and the Browser answer for the instance CYROFEN on UDP 1434).
mono stubs/SqlServerStandIn/bin/Debug/net48/SqlServerStandIn.exe 1433 "$data/db" > "$data/sqlserver.log" 2>&1 &
pids+=($!)
for _ in $(seq 100); do grep -q ready "$data/sqlserver.log" && break; sleep 0.1; done

# ADAM-4050 module, RFID reader, `shutdown` and the pseudo-terminal shim.
. stubs/devices.sh "$data/devices"

if [ -z "${DISPLAY:-}" ]; then
    Xvfb -displayfd 5 -screen 0 1280x1024x24 5> "$data/display" > /dev/null 2>&1 &
    pids+=($!)
    for _ in $(seq 50); do [ -s "$data/display" ] && break; sleep 0.1; done
    export DISPLAY=":$(cat "$data/display")"
fi
export MONO_IOMAP=all

if [ "$mode" = test ]; then
    set +e
    dotnet test tests/ValtatiaPCSKnockingbox.Tests.vbproj --no-build ${KB_TEST_ARGS:-} 2>&1 | tee "$data/test.log"
    status=${PIPESTATUS[0]}
    passed=$(grep -oE "Passed: *[0-9]+" "$data/test.log" | tail -n 1 | grep -oE "[0-9]+")
    failed=$(grep -oE "Failed: *[0-9]+" "$data/test.log" | tail -n 1 | grep -oE "[0-9]+")
    # A test run that ended early (a crashed test host) counts as a failure.
    [ "$status" -ne 0 ] && [ "${failed:-0}" -eq 0 ] && failed=1
    echo "${passed:-0} passed, ${failed:-0} failed"
    exit $status
fi

# The program's own folder keeps its settings from one start to the next.
app="$data/app"
mkdir -p "$app"
for f in src/bin/Debug/net48/*; do
    name=$(basename "$f")
    [ "$name" = ValtatiaPCSKnockingbox.exe.config ] && [ -e "$app/$name" ] && continue
    cp -r "$f" "$app/"
done
sed -i -e "s#key=\"AdamPortName\" value=\"[^\"]*\"#key=\"AdamPortName\" value=\"$KB_ADAM_PORT\"#" \
       -e "s#key=\"TagPortName\" value=\"[^\"]*\"#key=\"TagPortName\" value=\"$KB_RFID_PORT\"#" "$app/ValtatiaPCSKnockingbox.exe.config"
echo "Switch: echo 0111111 > $KB_ADAM_INPUTS (back to 1111111 after)"
echo "Tag:    printf '982000123456789\\003' > $KB_RFID_READER"
echo "Outputs (gate is output 0, warning output 1): $KB_ADAM_OUTPUTS"
cd "$app"
mono ValtatiaPCSKnockingbox.exe || true
# A restart (Application.Restart) starts the program again in a new process, whatever the exit
# status of the old one.
while pgrep -f "mono.*ValtatiaPCSKnockingbox.exe" > /dev/null; do sleep 1; done
