#!/bin/sh
# Starts the simulator under Mono (and Xvfb when there is no display), with the viewer stand-in
# registered where an installed PDF reader registers itself.
set -e
cd "$(dirname "$0")"
out=003_Dorribex/src/bin/Debug/net48
[ -f $out/Dorribex.exe ] || dotnet build 003_Dorribex/src/Dorribex.vbproj
key="/etc/mono/registry/LocalMachine/software/adobe/acrobat reader/stand-in/installpath"
mkdir -p "$key" && printf '<values>\n<value name="" type="string">%s</value>\n</values>\n' "$PWD/$out" > "$key/values.xml"
cd $out
if [ -n "$DISPLAY" ]; then exec env MONO_IOMAP=all mono Dorribex.exe; fi
exec env MONO_IOMAP=all xvfb-run -a -s "-screen 0 1280x1024x24" mono Dorribex.exe
