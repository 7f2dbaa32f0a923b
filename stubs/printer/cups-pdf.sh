#!/bin/sh
# Stand-in for a printer, which this machine does not have: Debian's CUPS with its PDF printer
# (packages cups and printer-driver-cups-pdf). Starts cupsd where none runs and adds a cups-pdf
# queue named PDF as the default printer, so a print lands as a PDF file (in ~/PDF as cups-pdf.conf
# sets it, or /var/spool/cups-pdf/ANONYMOUS).
lpstat -r 2>/dev/null | grep -q "is running" || { cupsd && sleep 1; }
lpstat -v PDF >/dev/null 2>&1 || lpadmin -p PDF -E -v cups-pdf:/ -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd
lpadmin -d PDF
