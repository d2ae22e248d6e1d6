#!/bin/sh
# Installs windows-program where Mono looks for each Windows program that BYOX Connect starts.
set -e
for path in /WINDOWS/system32/cmd /WINDOWS/system32/cmd.exe /WINDOWS/system32/xcopy.exe \
    /WindowsPowershell/v1.0/powershell.exe /usr/local/bin/cmd.exe /usr/local/bin/netsh /usr/local/bin/msiexec.exe; do
    mkdir -p "${path%/*}"
    install -m 755 "$(dirname "$0")/windows-program" "$path"
done
