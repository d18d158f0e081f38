#!/bin/sh
# Starts swCP3report on this machine: Mono under Xvfb, from the folder that holds swCP3.xml.
set -e
cd "$(dirname "$0")"
dotnet build src/swCP3report.vbproj -nologo -v q
dotnet build stubs/rundll32/rundll32.vbproj -nologo -v q

# First start: the default start folder, c:\, does not exist here, so the saved one is set to
# $HOME, with backslashes; after that the program keeps it itself.
settings=~/.mono/registry/CurrentUser/software/swcp3report/startup
if [ ! -f $settings/values.xml ]; then
    mkdir -p $settings
    printf '<values>\n<value name="frame" type="string">0</value>\n<value name="isRecurse" type="string">False</value>\n<value name="startDir" type="string">%s</value>\n</values>\n' "$(echo "$HOME" | tr / '\\')" > $settings/values.xml
fi

# The printer: CUPS with a PDF printer, whose pages land in ~/PDF.
pgrep -x cupsd > /dev/null || /usr/sbin/cupsd
lpstat -p PDF > /dev/null 2>&1 || lpadmin -p PDF -v cups-pdf:/ -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd -E
lpadmin -d PDF

if [ -z "$DISPLAY" ]; then
    Xvfb :99 -screen 0 1280x1024x24 -noreset &
    export DISPLAY=:99
    sleep 1
    openbox &
fi
export PATH="$PWD/stubs/rundll32/bin/Debug/net48:$PATH" MONO_IOMAP=all
cd src/bin/Debug/net48
exec mono swCP3report.exe
