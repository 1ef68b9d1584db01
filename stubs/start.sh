#!/bin/bash
# Starts, when not already up, the stand-ins that the program and its tests need on this machine
# (see README): an X display, the organisation's API stand-in, the directory stand-in (slapd),
# and CUPS with its PDF printer as the default printer.
here=$(cd "$(dirname "$0")" && pwd)
: "${DISPLAY:=:99}"
if ! xdpyinfo -display "$DISPLAY" >/dev/null 2>&1; then
    Xvfb "$DISPLAY" -screen 0 1280x1024x24 -nolisten tcp -noreset >/tmp/xvfb.log 2>&1 &
fi
if ! curl -s -o /dev/null http://127.0.0.1:18080/; then
    (cd "$here/ApiServer/bin/Debug/net48" && exec mono ApiServer.exe 18080 >/tmp/api-standin.log 2>&1 &)
fi
if ! ldapsearch -x -H ldap://127.0.0.1:3899 -b dc=example,dc=com -s base >/dev/null 2>&1; then
    db=/tmp/quavavan-ldap
    rm -rf "$db" && mkdir -p "$db"
    sed "s|STUBDIR|$here/ldap|; s|DBDIR|$db|g" "$here/ldap/slapd.conf" >"$db/slapd.conf"
    slapadd -q -f "$db/slapd.conf" -l "$here/ldap/sample.ldif" && slapd -f "$db/slapd.conf" -h ldap://127.0.0.1:3899/
fi
if ! lpstat -r 2>/dev/null | grep -q "is running"; then
    /usr/sbin/cupsd
    for i in $(seq 50); do lpstat -r 2>/dev/null | grep -q "is running" && break; sleep 0.2; done
fi
if ! lpstat -d 2>/dev/null | grep -q PDF; then
    lpadmin -p PDF -v cups-pdf:/ -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd -E 2>/dev/null && lpadmin -d PDF
fi
for i in $(seq 50); do
    xdpyinfo -display "$DISPLAY" >/dev/null 2>&1 && curl -s -o /dev/null http://127.0.0.1:18080/ &&
        ldapsearch -x -H ldap://127.0.0.1:3899 -b dc=example,dc=com -s base >/dev/null 2>&1 &&
        lpstat -d 2>/dev/null | grep -q PDF && exit 0
    sleep 0.2
done
echo "a stand-in did not start" >&2
exit 1
