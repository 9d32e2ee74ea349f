#!/bin/sh
# Stand-in for a Windows client machine: lays out in DIR what the tool finds on one, as Mono
# sees Windows paths (shared/NOTES.md): a folder is one directory whose name holds the
# backslashes, listing empty entries, and each file is the file of the whole name beside it.
# Usage: stubs/machine.sh DIR, then start the program with DIR as its working directory.
set -e
mkdir -p "$1" && cd "$1"
swhandelj='C:\swhandelj\' conf='C:\swcjava\klassen\servicewrapper\conf\'
mkdir -p "$swhandelj" "$conf"
touch "$swhandelj/run.vbs" "$conf/wrapper.conf"
printf '%s\r\n' 'Set WshShell = CreateObject("WScript.Shell")' 'WshShell.run "javaw.exe -jar swhandelj.jar", 0' > "${swhandelj}run.vbs"
printf '%s\r\n' '[swhandelj]' 'url=jdbc:db://logsrv/swhandel' > "${swhandelj}swhandelj.ini"
printf '%s\r\n' 'wrapper.java.command=java' '#wrapper.java.additional.1=' > "${conf}wrapper.conf"
echo 'SWServiceWrapper=Running' > services.txt
printf '%s\n' 'WinNT://NORDHAFEN Domain' 'WinNT://NORDHAFEN/PC0815 Computer' 'WinNT://NORDHAFEN/PC0816 Computer' 'WinNT://NORDHAFEN/mueller User' > network.txt
