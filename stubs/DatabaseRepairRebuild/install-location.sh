#!/bin/bash
# Stand-in for the Windows installer's registry entry that DatabaseRepairRebuild reads to find the
# Firebird tools (gbak, gfix): HKLM\Software\BelbeTra 3.0 InstallLocation, with the tools in
# <InstallLocation>\Backend\dbserver. It writes that key into Mono's registry (/etc/mono/registry,
# needs root) and makes <InstallLocation>/"Backend\dbserver" (one name: Path.Combine keeps the
# backslash on Linux) a link to Debian's /usr/bin, where firebird3.0-utils puts gbak and gfix.
set -e
loc=${1:-/opt/sibackend}
mkdir -p "$loc"
ln -sfn /usr/bin "$loc/Backend\\dbserver"
csharp -e "var k = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(\"Software\\\\BelbeTra 3.0\"); k.SetValue(\"InstallLocation\", \"$loc\"); k.Close();"
