# Sourced by start.sh and test.sh with a project and its output folder: installs what the program
# needs from Debian's packages where it is missing, builds the project, starts an X display
# (Xvfb) where there is none, and the stand-in reader on COM1 in the output folder.
need=()
dpkg -s mono-complete >/dev/null 2>&1 || need+=(mono-complete)
command -v Xvfb >/dev/null || need+=(xvfb)
command -v gcc >/dev/null || need+=(gcc)
if [ ${#need[@]} -gt 0 ]; then
    apt-get update && DEBIAN_FRONTEND=noninteractive apt-get install -y "${need[@]}" || exit 1
fi

dotnet build "$1" -nologo -v q -clp:ErrorsOnly || exit 1
mkdir -p stubs/obj
gcc -shared -fPIC -o stubs/obj/ptyfix.so stubs/ptyfix.c -ldl || exit 1

stopped=()
trap 'kill ${stopped[*]} 2>/dev/null' EXIT
if [ -z "$DISPLAY" ]; then
    n=90
    while [ -e /tmp/.X$n-lock ]; do n=$((n + 1)); done
    Xvfb :$n -screen 0 1280x1024x24 >/dev/null 2>&1 &
    stopped+=($!)
    export DISPLAY=:$n
fi
python3 stubs/mrd2_reader.py "$2" &
stopped+=($!)
while [ ! -e "$2/COM1" ]; do sleep 0.1; done

# The preload lets Mono open the stand-in's terminal; MONO_IOMAP lets the program's paths with
# backslashes stand.
export LD_PRELOAD=$PWD/stubs/obj/ptyfix.so MONO_IOMAP=all
