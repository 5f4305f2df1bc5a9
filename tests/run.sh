#!/usr/bin/env bash
# Installs what the build and the tests need (Debian, as root), builds, starts the test hosts
# (Xvfb, the phone stand-ins, a local SMTP server) and runs the tests.
set -e
cd "$(dirname "$0")/.."
export DEBIAN_FRONTEND=noninteractive
apt-get update -qq
apt-get install -y -qq mono-complete xvfb lzma-alone python3-aiosmtpd xdg-utils iproute2 openssl socat xterm pcmanfm >/dev/null
dotnet build src/CynoRel.vbproj
# MONO_DEBUG: a native crash of the test host ends it at once, without Mono's crash reporter, which can hang.
export DISPLAY=${DISPLAY:-:99} MONO_IOMAP=all MONO_DEBUG=no-gdb-backtrace
pgrep -x Xvfb >/dev/null || { Xvfb "$DISPLAY" -screen 0 1600x1200x24 >/dev/null 2>&1 & sleep 2; }
bash stubs/phone/phones.sh
mkdir -p /tmp/cynorel-mail/new /tmp/cynorel-mail/cur /tmp/cynorel-mail/tmp
pgrep -f "aiosmtpd.*2525" >/dev/null || { /usr/bin/python3 -m aiosmtpd -n -l 127.0.0.1:2525 -c aiosmtpd.handlers.Mailbox /tmp/cynorel-mail >/dev/null 2>&1 & }
dotnet test tests
