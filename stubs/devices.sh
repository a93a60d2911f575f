# Stand-ins for the station's devices, to be SOURCED (bash) by a run script:
#   . stubs/devices.sh FOLDER      starts them, with their files in FOLDER
#   devices_stop                   stops them
# It builds nothing: the ADAM-4050 simulator (stubs/Adam4050Sim) and the pseudo-terminal shim
# (stubs/ptyshim/ptyshim.so) must be built.
# - ADAM-4050 module: a socat pseudo-terminal pair; the simulator answers on one end, the program
#   opens the other (KB_ADAM_PORT). Inputs: write one line of 0/1 characters, input 0 first, to
#   KB_ADAM_INPUTS (starts as 1111111). Outputs: KB_ADAM_OUTPUTS holds one line of 8 0/1
#   characters, output 0 first, rewritten on each change (also printed to FOLDER/adam-sim.log).
# - RFID reader: a socat pseudo-terminal pair; the program opens KB_RFID_PORT, and a tag is sent by
#   writing its text and character 3 into KB_RFID_READER: printf '982000123456789\003' > "$KB_RFID_READER"
# - PATH gets stubs/ first (the `shutdown` stand-in, which appends its arguments to KB_SHUTDOWN_LOG),
#   and LD_PRELOAD the shim (Mono's SerialPort sets modem lines, which pseudo-terminals lack).

_kb_stubs="$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)"
_kb_dir="$(mkdir -p "$1" && cd "$1" && pwd)"
_kb_sim="$(ls "$_kb_stubs"/Adam4050Sim/bin/*/net48/Adam4050Sim.exe 2>/dev/null | head -n 1)"
_kb_pids=()

export LD_PRELOAD="$_kb_stubs/ptyshim/ptyshim.so"
export PATH="$_kb_stubs:$PATH"
export KB_SHUTDOWN_LOG="$_kb_dir/shutdown.log"
export KB_ADAM_INPUTS="$_kb_dir/adam-inputs.txt"
export KB_ADAM_OUTPUTS="$_kb_dir/adam-outputs.txt"

# Starts a socat pseudo-terminal pair with links FOLDER/$1 and FOLDER/$2 and waits for both.
_kb_pair() {
    rm -f "$_kb_dir/$1" "$_kb_dir/$2"
    socat pty,raw,echo=0,link="$_kb_dir/$1" pty,raw,echo=0,link="$_kb_dir/$2" 2>>"$_kb_dir/socat.log" &
    _kb_pids+=($!)
    for _ in $(seq 50); do [ -e "$_kb_dir/$1" ] && [ -e "$_kb_dir/$2" ] && return 0; sleep 0.1; done
    echo "devices.sh: socat pair $1/$2 did not start" >&2; return 1
}

devices_stop() {
    local pid
    for pid in "${_kb_pids[@]}"; do kill "$pid" 2>/dev/null; wait "$pid" 2>/dev/null; done
    _kb_pids=()
}

_kb_pair adam adam-module && _kb_pair rfid rfid-reader || { devices_stop; return 1; }
# The program gets the real device names (/dev/pts/N): the form strips "COM" from the tag port name.
export KB_ADAM_PORT="$(readlink -f "$_kb_dir/adam")"
export KB_RFID_PORT="$(readlink -f "$_kb_dir/rfid")"
export KB_RFID_READER="$_kb_dir/rfid-reader"

echo 1111111 > "$KB_ADAM_INPUTS"
rm -f "$KB_ADAM_OUTPUTS" "$KB_SHUTDOWN_LOG"
mono "$_kb_sim" "$_kb_dir/adam-module" "$KB_ADAM_INPUTS" "$KB_ADAM_OUTPUTS" >"$_kb_dir/adam-sim.log" 2>&1 &
_kb_pids+=($!)
for _ in $(seq 100); do [ -s "$KB_ADAM_OUTPUTS" ] && break; sleep 0.1; done
[ -s "$KB_ADAM_OUTPUTS" ] || { echo "devices.sh: ADAM-4050 simulator did not start (see $_kb_dir/adam-sim.log)" >&2; devices_stop; return 1; }
