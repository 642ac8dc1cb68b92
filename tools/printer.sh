#!/bin/bash
# The printer the program prints to here: a CUPS PDF printer, made the default (the print
# preview needs a printer too).
SUDO=; [ "$(id -u)" = 0 ] || SUDO=sudo
pgrep -x cupsd >/dev/null || $SUDO cupsd
for wait in $(seq 20); do lpstat -r >/dev/null 2>&1 && break; sleep 0.5; done
if ! lpstat -d 2>/dev/null | grep -q "system default destination:"; then
    $SUDO lpadmin -p PDF -v cups-pdf:/ -P /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd -E 2>/dev/null
    $SUDO lpadmin -d PDF
fi
