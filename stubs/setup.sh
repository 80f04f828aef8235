#!/usr/bin/env bash
# Stand-in setup for this machine, run as root; safe to run again.
# - CUPS stands in for the Windows print spooler: four queues from CUPS's own sample drivers
#   (nothing is ever printed; they point at a closed local port). Mono's System.Drawing.Printing
#   reads them.
# - The printing product's installer is not here: this makes its part, the base key
#   Software\Selravio\pdf under HKCU and HKLM, in Mono's registry.
set -e
export DEBIAN_FRONTEND=noninteractive
if ! command -v mono >/dev/null || ! command -v csharp >/dev/null || ! command -v xvfb-run >/dev/null \
   || ! command -v cupsd >/dev/null || ! command -v import >/dev/null; then
    apt-get update
    apt-get install -y mono-complete xvfb cups imagemagick
fi

# cupsd fails to start where a fresh /run lacks its folder; Debian's init script makes it first.
# Ask the scheduler itself whether it runs: a cupsd that has just ended can still be listed.
mkdir -p /run/cups/certs
lpstat -r 2>/dev/null | grep -q "is running" || cupsd
for i in $(seq 1 30); do lpstat -r 2>/dev/null | grep -q "is running" && break; sleep 1; done

for queue in LaserJet:laserjet DeskJet:deskjet Dymo:dymo Epson:epson9; do
    lpadmin -p "${queue%%:*}" -E -v socket://localhost:9 -m "drv:///sample.drv/${queue##*:}.ppd"
done
lpadmin -d DeskJet

csharp -e 'Microsoft.Win32.Registry.CurrentUser.CreateSubKey(@"Software\Selravio\pdf").Close(); Microsoft.Win32.Registry.LocalMachine.CreateSubKey(@"Software\Selravio\pdf").Close();'
