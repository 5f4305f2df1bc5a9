#!/usr/bin/env bash
# Stand-in hotel SIP phones, used to run and test CynoRel on this machine (needs root, mono, dotnet, openssl, iproute2).
#
#   stubs/phone/phones.sh [start]   build if needed, make the TLS cert, make one network namespace per phone,
#                                   start the default phones in the background (pids and logs in $RUN)
#   stubs/phone/phones.sh stop      stop them, remove the namespaces and the host route
#   stubs/phone/phones.sh status    list the phones and whether they run
#
# Phone N lives in namespace cyno-phN at 198.18.N.2 (host side 198.18.N.1, veth cyphNh <-> cyphNp). While it
# "reboots" it sets its own veth end down: the host then has no route (an 'unreachable 198.18.0.0/15' route
# takes over), so ping and connects fail at once, as CheckWatchDogReset needs; after --dark seconds it is back.
#
# The phone program: mono bin/Phone.exe --ip A.B.C.D [--name value]...
#   --ip A.B.C.D     address to bind (required)     --series ctm|ls   CTM/CL or LS series (ctm)
#   --mac, --model, --fw SIP_x.y.z, --serial, --band, --room, --ext 101[,102] (two = two-line phone)
#   --pwd P          admin password; user root (ctm) / admin (ls), --user to change; also the Telnet password
#   --http 0|1 (1)   --https 0|1 (ls 1, ctm 0)      --telnet 0|1 (ctm 1, ls 0)
#   --cert F.p12 --certpwd P                        PKCS#12 for HTTPS
#   --handsets N (ls 2)  --hsfw V  --android V      LS handsets        --moh 0|1 (1) LS remote MOH label
#   --reg 0|1 (1)    accounts registered            --syslog 0|1 (0)   CTM print_enable
#   --mask 0x8       featureMask                    --flash .large     FlashSize (image names must contain it)
#   --iface NAME     interface set down/up on reboot --dark S (8)      seconds without ping while rebooting
#   --cgi 0|1 (1)    CTM portal uses loadHTML.cgi pages --confirm 0|1 (1) CTM upload has the confirm step
#   --cfgver V       LS configuration version
#   --debug 1        log every HTTP request
set -u
HERE=$(cd "$(dirname "$0")" && pwd)
RUN=${PHONES_RUN:-/tmp/cynorel-phones}
EXE=$HERE/bin/Phone.exe

# N series mac model fw ext room pwd extra-options
PHONES=(
  "1 ctm 00:1A:2B:3C:00:01 CTM-S2 SIP_1.0.0 101 101 1234 --http 1 --telnet 1"
  "2 ls 00:1A:2B:3C:00:02 LS-100 SIP_3.1.0.7 201,202 201 admin --https 1 --http 1 --handsets 2"
  "3 ctm 00:1A:2B:3C:00:03 CL-S1 SIP_2.0.14 301,302 301 1234 --https 1 --http 1 --telnet 1 --syslog 1 --cgi 0 --confirm 0"
)

build() {
  if [ ! -f "$EXE" ] || [ -n "$(find "$HERE" -maxdepth 1 \( -name '*.vb' -o -name '*.vbproj' \) -newer "$EXE")" ]; then
    (cd "$HERE" && dotnet build -c Release -o bin -nologo -v q) || exit 1
  fi
}

cert() {
  [ -f "$RUN/phone.p12" ] && return
  openssl req -x509 -newkey rsa:2048 -nodes -keyout "$RUN/key.pem" -out "$RUN/cert.pem" -days 3650 \
    -subj "/CN=phone-stand-in" 2>/dev/null &&
  openssl pkcs12 -export -out "$RUN/phone.p12" -inkey "$RUN/key.pem" -in "$RUN/cert.pem" -passout pass:phone \
    -keypbe PBE-SHA1-3DES -certpbe PBE-SHA1-3DES -macalg sha1 || exit 1
}

start() {
  mkdir -p "$RUN"; build; cert
  ip route replace unreachable 198.18.0.0/15 metric 4000
  for p in "${PHONES[@]}"; do
    eval "set -- $p"; n=$1 series=$2 mac=$3 model=$4 fw=$5 ext=$6 room=$7 pwd=$8; shift 8
    ns=cyno-ph$n h=cyph${n}h v=cyph${n}p
    if [ -f "$RUN/ph$n.pid" ] && kill -0 "$(cat "$RUN/ph$n.pid")" 2>/dev/null; then echo "phone $n already runs"; continue; fi
    ip netns del $ns 2>/dev/null; ip link del $h 2>/dev/null
    ip netns add $ns && ip link add $h type veth peer name $v && ip link set $v netns $ns &&
    ip addr add 198.18.$n.1/24 dev $h && sysctl -qw net.ipv4.conf.$h.ignore_routes_with_linkdown=1 && ip link set $h up &&
    ip netns exec $ns ip addr add 198.18.$n.2/24 dev $v && ip netns exec $ns ip link set $v up &&
    ip netns exec $ns ip link set lo up || { echo "network for phone $n failed"; continue; }
    ip netns exec $ns mono "$EXE" --ip 198.18.$n.2 --series $series --mac $mac --model $model --fw $fw --ext $ext \
      --room $room --pwd "$pwd" --cert "$RUN/phone.p12" --certpwd phone --iface $v "$@" >"$RUN/ph$n.log" 2>&1 &
    echo $! >"$RUN/ph$n.pid"
  done
  # A phone answers once its log says "up" (listeners bound, certificate loaded); wait for each, 30 s at most.
  for p in "${PHONES[@]}"; do
    n=${p%% *}
    for i in $(seq 60); do grep -q " up:" "$RUN/ph$n.log" 2>/dev/null && break; sleep 0.5; done
    # The first TLS handshake of an HTTPS phone is slow (Mono loads its TLS stack): make it here, not in a test.
    case " $p " in *" --https 1 "*) echo | timeout 30 openssl s_client -connect 198.18.$n.2:443 >/dev/null 2>&1;; esac
  done
  status
}

stop() {
  for p in "${PHONES[@]}"; do
    n=${p%% *}
    [ -f "$RUN/ph$n.pid" ] && kill "$(cat "$RUN/ph$n.pid")" 2>/dev/null
    rm -f "$RUN/ph$n.pid"
    ip netns del cyno-ph$n 2>/dev/null; ip link del cyph${n}h 2>/dev/null
  done
  ip route del unreachable 198.18.0.0/15 metric 4000 2>/dev/null
  echo "phones stopped"
}

status() {
  printf '%-12s %-7s %-18s %-8s %-12s %-8s %-5s %-9s %s\n' address series MAC model FW ext room user/pwd state
  for p in "${PHONES[@]}"; do
    eval "set -- $p"; n=$1; shift 8; proto=$*
    st=stopped; [ -f "$RUN/ph$n.pid" ] && kill -0 "$(cat "$RUN/ph$n.pid")" 2>/dev/null &&
      st="runs:$(for s in telnet http https; do case " $proto " in *" --$s 1 "*) printf ' %s' $s;; esac; done)"
    eval "set -- $p"
    printf '%-12s %-7s %-18s %-8s %-12s %-8s %-5s %-9s %s\n' 198.18.$1.2 $2 $3 $4 $5 $6 $7 "$([ $2 = ls ] && echo admin || echo root)/${8:-(empty)}" "$st"
  done
  echo "logs and pids: $RUN"
}

case "${1:-start}" in
  start) start ;;
  stop) stop ;;
  status) status ;;
  *) echo "usage: $0 [start|stop|status]"; exit 2 ;;
esac
