#!/usr/bin/env bash
# Makes sure CUPS runs and a default printer named PDF (cups-pdf) exists; its pages land as PDF
# files in ~/PDF. Needs root and Debian's cups and cups-pdf.
running() { LC_ALL=C lpstat -r 2>/dev/null | grep -q "is running"; }
if ! running; then
    cupsd || exit 1
    for i in $(seq 20); do running && break; sleep 0.5; done
fi
lpstat -p PDF >/dev/null 2>&1 || lpadmin -p PDF -v cups-pdf:/ -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd -E || exit 1
lpadmin -d PDF
