#!/bin/sh
# Starts the simulator under Mono (and Xvfb when there is no display), with the viewer stand-in
# registered where an installed PDF reader registers itself. "./run.sh exam" starts the exam part
# (MiveMex) instead, whose launcher starts the simulator from its own folder.
set -e
cd "$(dirname "$0")"
if [ "$1" = exam ]; then out=MiveMex/bin/Debug/net48 exe=MiveMex.exe project=MiveMex/MiveMex.vbproj
else out=Dorribex/bin/Debug/net48 exe=Dorribex.exe project=Dorribex/Dorribex.vbproj; fi
[ -f $out/$exe ] || dotnet build $project
key="/etc/mono/registry/LocalMachine/software/adobe/acrobat reader/stand-in/installpath"
mkdir -p "$key" && printf '<values>\n<value name="" type="string">%s</value>\n</values>\n' "$PWD/$out" > "$key/values.xml"
cd $out
if [ -n "$DISPLAY" ]; then exec env MONO_IOMAP=all mono $exe; fi
exec env MONO_IOMAP=all xvfb-run -a -s "-screen 0 1280x1024x24" mono $exe
