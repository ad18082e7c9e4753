#!/usr/bin/env bash
# Starter stand-in-serveren (stubs/XmlDataServer) og Excel-stand-in'en med add-in'en;
# serveren stoppes, når vinduet lukkes. Uden skærm: XVFB=1 bash stubs/ExcelHost/start.sh
set -e
cd "$(dirname "$0")"
dotnet build ExcelHost.vbproj
cd bin/Debug/net48
export LANG=da_DK.UTF-8 MONO_WINFORMS_XIM_STYLE=disabled

# Stand-in for browseren: Mono giver ikke en webadresse videre til xdg-open, men kører den som en
# relativ sti (versionslabelen i FrmLogin)
side="http:/updates.webdata.example/opdateringer/bs/drift/webdata/webdata.htm"
mkdir -p "$(dirname "$side")"
printf '#!/bin/sh\necho "Browser (stand-in) åbner ${0#$PWD/}"\n' > "$side"
chmod +x "$side"

mono XmlDataServer.exe &
trap "kill $!" EXIT
${XVFB:+xvfb-run -a} mono ExcelHost.exe
