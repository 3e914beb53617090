#!/bin/bash
# Stand-in for the restaurant's printers (not real printers): Debian's CUPS with cups-pdf.
# Starts cupsd when it is not running and makes a queue named Impresora (the default destination)
# whose jobs land as PDF files in /var/spool/cups-pdf/<user>/ (root's jobs: /var/spool/cups-pdf/root/).
# Usage: configura-cups.sh [folder]: when it starts cupsd itself, it writes cupsd's pid to folder/cups.pid.
# Idempotent; prints nothing but errors.
set -u

PPD=lsb/usr/cups-pdf/CUPS-PDF_opt.ppd
CONF=/etc/cups/cups-pdf.conf

# apt may still be installing cups and printer-driver-cups-pdf.
for i in $(seq 600); do
    [ -x /usr/sbin/cupsd ] && [ -x /usr/sbin/lpadmin ] && [ -x /usr/lib/cups/backend/cups-pdf ] &&
        [ -f /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd ] && [ -f "$CONF" ] && break
    sleep 1
done
if [ ! -x /usr/lib/cups/backend/cups-pdf ] || [ ! -x /usr/sbin/cupsd ]; then
    echo "configura-cups: cups o printer-driver-cups-pdf no están instalados" >&2
    exit 1
fi

# Where cups-pdf writes: one folder per user that sent the job.
if ! grep -qx 'Out /var/spool/cups-pdf/${USER}' "$CONF"; then
    sed -i 's|^#\?Out .*|Out /var/spool/cups-pdf/${USER}|' "$CONF"
fi

# No systemd here: run the scheduler directly (it goes to the background by itself).
if ! pgrep -x cupsd >/dev/null; then
    nohup cupsd -f >/dev/null 2>&1 &
    [ -n "${1:-}" ] && echo $! > "$1/cups.pid"
fi
for i in $(seq 30); do
    lpstat -r 2>/dev/null | grep -q 'is running' && break
    sleep 1
done
if ! lpstat -r 2>/dev/null | grep -q 'is running'; then
    echo "configura-cups: cupsd no responde" >&2
    exit 1
fi

if ! lpstat -v Impresora >/dev/null 2>&1; then
    # lpadmin warns that printer drivers are deprecated; only a failure is shown.
    if ! salida=$(lpadmin -p Impresora -E -v cups-pdf:/ -m "$PPD" 2>&1); then
        echo "configura-cups: lpadmin: $salida" >&2
        exit 1
    fi
fi
cupsenable Impresora && cupsaccept Impresora && lpadmin -d Impresora || exit 1
