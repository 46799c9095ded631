#!/usr/bin/env bash
# Stand-in printer: no real printer is here, and Mono's print preview draws pages only where a
# printer is installed. This starts Debian's CUPS with a cups-pdf queue "PDF" made the default
# (what it "prints" becomes a PDF file). Needs the packages cups and printer-driver-cups-pdf.
set -e
running() { lpstat -r 2>/dev/null | grep -q "is running"; }
running || /usr/sbin/cupsd
for _ in $(seq 1 40); do running && break; sleep 0.5; done
lpstat -p PDF >/dev/null 2>&1 || lpadmin -p PDF -E -v cups-pdf:/ -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd 2>/dev/null
lpadmin -d PDF
