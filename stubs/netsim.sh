#!/usr/bin/env bash
# Sets up and starts the network stand-ins (stubs/NetSim, see stubs/README.md), or stops them:
# maps the host names PhotoPPK names to 127.0.0.1 in /etc/hosts, makes a local CA that Mono trusts
# and a certificate for those names, fronts them with nginx on 127.0.0.1:443 and starts NetSim
# (HTTP on 127.0.0.1:8480, FTP on 127.0.0.1:21). Run as root.
# Usage: stubs/netsim.sh [start|stop]    data: $NETSIM_ROOT (default /tmp/photoppk-netsim)
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
root=${NETSIM_ROOT:-/tmp/photoppk-netsim}
hosts="downloads.example igs.bkg.bund.de geodesy.noaa.gov rinex-api.alldayrtk.com.au ftp.vrs-service.example
       au.smartnet.example nz.smartnet.example us.smartnet.example uk.smartnet.example ca.smartnet.example"
stop() {
  if [ -f "$root/netsim.pid" ] && kill -0 "$(cat "$root/netsim.pid")" 2>/dev/null; then
    curl -s -o /dev/null http://127.0.0.1:8480/stop || true
    for i in $(seq 50); do kill -0 "$(cat "$root/netsim.pid")" 2>/dev/null || break; sleep 0.2; done
  fi
  rm -f "$root/netsim.pid"
  [ -f "$root/nginx.pid" ] && nginx -c "$root/nginx.conf" -s stop 2>/dev/null || true
}
stop
[ "${1:-start}" = stop ] && exit 0

mkdir -p "$root/tls"
rm -rf "$root/ftp"    # the VRS service's requests of an earlier start
cp -rn "$here/NetSim/data/." "$root/"
for h in $hosts; do grep -q "^127\.0\.0\.1 $h\$" /etc/hosts || echo "127.0.0.1 $h" >> /etc/hosts; done
if [ ! -f "$root/tls/site.crt" ]; then
  cd "$root/tls"
  openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj "/CN=PhotoPPK stand-in CA" -keyout ca.key -out ca.crt 2>/dev/null
  openssl req -newkey rsa:2048 -nodes -subj "/CN=downloads.example" -keyout site.key -out site.csr 2>/dev/null
  echo "subjectAltName=$(for h in $hosts; do printf 'DNS:%s,' "$h"; done | sed 's/,$//')" > san.cnf
  openssl x509 -req -in site.csr -CA ca.crt -CAkey ca.key -CAcreateserial -days 3650 -extfile san.cnf -out site.crt 2>/dev/null
  cd - >/dev/null
fi
cp "$root/tls/ca.crt" /usr/local/share/ca-certificates/photoppk-netsim.crt
update-ca-certificates >/dev/null 2>&1
cert-sync --quiet /etc/ssl/certs/ca-certificates.crt >/dev/null
sed "s|ROOT|$root|g" "$here/NetSim/nginx.conf" > "$root/nginx.conf"
nginx -c "$root/nginx.conf"
dotnet build "$here/NetSim/NetSim.vbproj" -c Release -v q -nologo >/dev/null
nohup mono "$here/NetSim/bin/Release/net48/NetSim.exe" "$root" > "$root/netsim.log" 2>&1 < /dev/null &
echo $! > "$root/netsim.pid"
for i in $(seq 50); do curl -s -o /dev/null -H "X-Host: downloads.example" http://127.0.0.1:8480/dji/ && exit 0; sleep 0.2; done
echo "NetSim did not start; see $root/netsim.log" >&2
exit 1
