#!/bin/sh
# Stand-in setup for the host (the railway simulator, not rebuilt) and the PDF reader.
# Writes into Mono's registry what the real installations would leave in the Windows registry:
#   ClassesRoot "Software\Software Untergrund\EEXP": ResBase = <this folder>/host/Resourcen,
#                                                    VERSION = 393216 (DWORD)
#   ClassesRoot "Software\Adobe\Acrobat\Exe": default value = <this folder>/pdfreader.sh (in quotes)
# The values are written through Mono's own Microsoft.Win32.Registry (a tiny C# program compiled
# with mcs), so they land wherever Mono keeps ClassesRoot for this user (MONO_REGISTRY_PATH, else
# /etc/mono/registry or ~/.mono/registry), and are read back as a check.
# Usage: sh stubs/setup.sh        (needs mono and mcs, e.g. from mono-complete)
set -e
here=$(cd "$(dirname "$0")" && pwd)
res="$here/host/Resourcen"
reader="$here/pdfreader.sh"
chmod +x "$reader"
tmp=$(mktemp -d)
trap 'rm -rf "$tmp"' EXIT
cat > "$tmp/setreg.cs" <<'CS'
using System;
using Microsoft.Win32;
class SetReg {
    static int Main(string[] a) {
        RegistryKey k = Registry.ClassesRoot.CreateSubKey(@"Software\Software Untergrund\EEXP");
        k.SetValue("ResBase", a[0], RegistryValueKind.String);
        k.SetValue("VERSION", 393216, RegistryValueKind.DWord);
        k.Close();
        k = Registry.ClassesRoot.CreateSubKey(@"Software\Adobe\Acrobat\Exe");
        k.SetValue("", "\"" + a[1] + "\"", RegistryValueKind.String);
        k.Close();
        k = Registry.ClassesRoot.OpenSubKey(@"Software\Software Untergrund\EEXP", false);
        Console.WriteLine("ResBase = " + k.GetValue("ResBase") + ", VERSION = " + k.GetValue("VERSION"));
        k = Registry.ClassesRoot.OpenSubKey(@"Software\Adobe\Acrobat\Exe", false);
        Console.WriteLine("PDF reader = " + k.GetValue(""));
        return 0;
    }
}
CS
mcs -nologo -out:"$tmp/setreg.exe" "$tmp/setreg.cs"
mono "$tmp/setreg.exe" "$res" "$reader"

# The printer is a device: Debian's CUPS with the cups-pdf printer stands in for it (packages
# cups-daemon, cups-client, printer-driver-cups-pdf). Starts cupsd when none runs and makes the
# cups-pdf printer "PDF" the default; what the program prints lands as a PDF in ~/PDF.
if command -v cupsd >/dev/null && command -v lpadmin >/dev/null; then
  running() { [ "$(lpstat -r 2>/dev/null)" = "scheduler is running" ]; }
  if ! running; then
    cupsd
    for i in $(seq 30); do running && break; sleep 1; done
  fi
  lpadmin -p PDF -E -v cups-pdf:/ -P /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd
  lpadmin -d PDF
  lpstat -d
fi
