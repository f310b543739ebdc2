#!/bin/bash
# Stand-in for the printer that the console's page setup, print and print preview need (J59): under Mono,
# System.Drawing.Printing asks CUPS for its printers and says "No printers are installed" when there is none.
# Debian's CUPS (local socket and 127.0.0.1:631 only) with one queue, "PDF", on the CUPS-PDF driver (it
# writes each print job as a PDF file under /var/spool/cups-pdf), made the default printer.
# Run as root: stubs/Printer/start.sh (installs cups and printer-driver-cups-pdf when missing, starts cupsd,
# adds the queue); stubs/Printer/start.sh stop ends the cupsd it started.
set -e
pidfile=${PRINTER_STATE:-/tmp/auditconsole-printer}.pid
if [ "$1" = stop ]; then
  [ -f "$pidfile" ] && kill "$(cat "$pidfile")" 2>/dev/null || true
  rm -f "$pidfile"; exit 0
fi
if ! command -v cupsd >/dev/null || [ ! -f /usr/share/ppd/cups-pdf/CUPS-PDF_noopt.ppd ]; then
  apt-get update && DEBIAN_FRONTEND=noninteractive apt-get install -y --no-install-recommends cups printer-driver-cups-pdf
fi
if ! lpstat -r 2>/dev/null | grep -q 'is running'; then
  cupsd -f & echo $! > "$pidfile"
  for i in $(seq 50); do lpstat -r 2>/dev/null | grep -q 'is running' && break; sleep 0.2; done
fi
lpadmin -p PDF -v cups-pdf:/ -P /usr/share/ppd/cups-pdf/CUPS-PDF_noopt.ppd -E
lpadmin -d PDF
lpstat -d -p PDF
