# Sourced by start.sh and test.sh: installs what the program needs from Debian's packages where
# it is missing, builds the given project, and starts an X display (Xvfb) where there is none.
need=()
dpkg -s mono-complete >/dev/null 2>&1 || need+=(mono-complete)
command -v Xvfb >/dev/null || need+=(xvfb)
if [ ${#need[@]} -gt 0 ]; then
    apt-get update && DEBIAN_FRONTEND=noninteractive apt-get install -y "${need[@]}" || exit 1
fi

dotnet build "$1" -nologo -v q || exit 1

# MONO_IOMAP lets the program's paths with backslashes stand under Mono.
export MONO_IOMAP=all
if [ -z "$DISPLAY" ]; then
    n=90
    while [ -e /tmp/.X$n-lock ]; do n=$((n + 1)); done
    Xvfb :$n -screen 0 1280x1024x24 >/dev/null 2>&1 &
    xvfb=$!
    trap 'kill $xvfb' EXIT
    export DISPLAY=:$n
    sleep 1
fi
