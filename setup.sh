# Sourced by start.sh and test.sh: installs the Debian packages that the program, its stand-ins
# and its tests need where they are missing, builds the serial port stand-in, and sets what Mono
# needs to run the program here.
packages="mono-complete socat xvfb xauth xdotool xdg-utils fonts-liberation fonts-urw-base35 gcc libc6-dev"
if ! dpkg -s $packages >/dev/null 2>&1; then
    apt-get update -q && DEBIAN_FRONTEND=noninteractive apt-get install -y -q $packages
fi
mkdir -p stubs/bin
[ stubs/bin/serialpty.so -nt stubs/serialpty.c ] || gcc -shared -fPIC -o stubs/bin/serialpty.so stubs/serialpty.c -ldl
export MONO_IOMAP=all FONTCONFIG_FILE=$PWD/fonts.conf
