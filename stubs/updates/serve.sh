#!/bin/sh
# Stand-in for the program's update server (www.slotupdates.example), which can't be had here.
# Serves, on http://127.0.0.1:80, what the update check in fCarreraSlot.Corredores.vb reads:
#   /CS/versionActual.txt          (this folder's versionActual.txt: newest version, then its notes)
#   /CS/CarreraSlot<version>.zip   (zipped here from the program's build output)
# Needs root (port 80) and the hosts line "127.0.0.1 www.slotupdates.example" in /etc/hosts.
# Usage: stubs/updates/serve.sh [folder to serve from, default /tmp/cs-updates]
set -e
here=$(cd "$(dirname "$0")" && pwd)
www=${1:-/tmp/cs-updates}
programa="$here/../../CarreraSlot/src/bin/Debug/net48"
version=$(head -n 1 "$here/versionActual.txt" | tr -d '\r')

mkdir -p "$www/CS"
cp "$here/versionActual.txt" "$www/CS/versionActual.txt"
python3 -c '
import os, sys, zipfile
origen, destino = sys.argv[1], sys.argv[2]
with zipfile.ZipFile(destino, "w", zipfile.ZIP_DEFLATED) as z:
    for carpeta, _, archivos in os.walk(origen):
        for a in archivos:
            ruta = os.path.join(carpeta, a)
            z.write(ruta, os.path.join("CarreraSlot", os.path.relpath(ruta, origen)))
' "$programa" "$www/CS/CarreraSlot$version.zip"
echo "Serving $www on 127.0.0.1:80 (CarreraSlot$version.zip)"
exec python3 -m http.server 80 --bind 127.0.0.1 --directory "$www"
