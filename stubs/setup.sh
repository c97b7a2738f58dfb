# Sourced by start.sh and test.sh: makes ready what stands in for the devices on this machine.
# - The serial line: Mono opens a pseudo-terminal as a COM port only when its modem-line ioctls
#   succeed, so stubs/ptyioctl.c is compiled and preloaded.
# - The printer: CUPS with its PDF printer as the default printer, when none is set; each job's
#   PDF is named with its job number, so that one page does not overwrite another.
stubs=$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)
mkdir -p "$stubs/bin"
[ "$stubs/bin/libptyioctl.so" -nt "$stubs/ptyioctl.c" ] || gcc -shared -fPIC -O2 -o "$stubs/bin/libptyioctl.so" "$stubs/ptyioctl.c" -ldl
export LD_PRELOAD="$stubs/bin/libptyioctl.so"
if ! lpstat -d 2>/dev/null | grep -q "system default destination:"; then
  lpstat -r 2>/dev/null | grep -q "is running" || cupsd </dev/null
  for i in $(seq 50); do lpstat -r 2>/dev/null | grep -q "is running" && break; sleep 0.2; done
  lpadmin -p PDF -v cups-pdf:/ -E -m lsb/usr/cups-pdf/CUPS-PDF_noopt.ppd
  lpadmin -d PDF
  sed -i 's/^#Label 0/Label 2/' /etc/cups/cups-pdf.conf
fi
