#!/usr/bin/env bash
# Stand-in for the office printer (F6): CUPS with Debian's printer-driver-cups-pdf, one queue
# H0591MT_PDF made the default printer; each job becomes a PDF in /tmp/H0591MT/PRINT.
set -euo pipefail
mkdir -p /tmp/H0591MT/PRINT
chmod 1777 /tmp/H0591MT/PRINT
sed -i -E 's|^#?Out .*|Out /tmp/H0591MT/PRINT|; s|^#?AnonDirName .*|AnonDirName /tmp/H0591MT/PRINT|' /etc/cups/cups-pdf.conf
running() { lpstat -r 2>/dev/null | grep -q "is running"; }
if ! running; then
    cupsd
    for i in $(seq 1 30); do running && break; sleep 1; done
fi
lpadmin -p H0591MT_PDF -v cups-pdf:/ -E -P /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd
lpadmin -d H0591MT_PDF
echo "printer H0591MT_PDF ready"
