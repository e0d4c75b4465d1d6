#!/usr/bin/env bash
# Stand-in for a printer (001 File2Printer): a private CUPS scheduler with one raw queue whose
# backend (tofile, beside this script) appends each job unchanged to DIR/<queue>.out.
# Usage: queue.sh DIR [QUEUE]   (default QUEUE: File2Printer-Test)
# Starts cupsd for DIR unless it already runs; prints "CUPS_SERVER=DIR/cups.sock" and "CUPSD_PID=<pid>"
# (0 if it was already running). Point clients at it with CUPS_SERVER; stop it with kill <pid>.
set -eu
dir=$(mkdir -p "$1" && cd "$1" && pwd); queue=${2:-File2Printer-Test}
sock=$dir/cups.sock
mkdir -p "$dir/spool/tmp" "$dir/cache" "$dir/state" "$dir/log" "$dir/root/ppd" "$dir/bin/backend"
for d in filter daemon cgi-bin monitor notifier driver; do ln -sfn "/usr/lib/cups/$d" "$dir/bin/$d"; done
install -m 0755 "$(dirname "$0")/tofile" "$dir/bin/backend/tofile"
chmod 0777 "$dir" "$dir/spool/tmp"
cat > "$dir/root/cupsd.conf" <<CONF
Listen $sock
LogLevel warn
WebInterface No
Browsing No
<Location />
  Order allow,deny
  Allow all
</Location>
CONF
cat > "$dir/root/cups-files.conf" <<CONF
ServerBin $dir/bin
ServerRoot $dir/root
RequestRoot $dir/spool
TempDir $dir/spool/tmp
CacheDir $dir/cache
StateDir $dir/state
ErrorLog $dir/log/error_log
AccessLog $dir/log/access_log
PageLog $dir/log/page_log
CONF
pid=0
if ! [ -S "$sock" ] || ! lpstat -h "$sock" -r >/dev/null 2>&1; then
    rm -f "$sock"
    cupsd -f -c "$dir/root/cupsd.conf" -s "$dir/root/cups-files.conf" </dev/null >/dev/null 2>&1 &
    pid=$!
    for _ in $(seq 50); do [ -S "$sock" ] && lpstat -h "$sock" -r >/dev/null 2>&1 && break; sleep 0.1; done
fi
touch "$dir/$queue.out"; chmod 0666 "$dir/$queue.out"
lpadmin -h "$sock" -p "$queue" -E -v "tofile:$dir/$queue.out" >/dev/null
echo "CUPS_SERVER=$sock"
echo "CUPSD_PID=$pid"
