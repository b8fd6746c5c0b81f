#!/bin/bash
# Starts (or stops) the stand-ins: an Xvfb display :99 with the openbox window manager, CUPS with the cups-pdf printer "PDF"
# (each job lands as a PDF in $HOME/PDF), tinyproxy on 127.0.0.1:8888 and the portal stand-in on
# https://portal.example (pointed at 127.0.0.1 in /etc/hosts). Usage: stubs/stubs.sh start|stop
cd "$(dirname "$0")"
RUN=/tmp/norlevio-stubs
mkdir -p $RUN
case "$1" in
start)
    grep -q ' portal.example$' /etc/hosts || echo '127.0.0.1 portal.example' >> /etc/hosts
    if ! DISPLAY=:99 xdpyinfo >/dev/null 2>&1; then
        Xvfb :99 -screen 0 1280x1024x24 >/dev/null 2>&1 & echo $! > $RUN/xvfb.pid
        sleep 1
    fi
    pgrep -x openbox >/dev/null || { DISPLAY=:99 openbox --sm-disable >/dev/null 2>&1 & echo $! > $RUN/openbox.pid; }
    if ! pgrep -x cupsd >/dev/null; then
        cupsd && echo started > $RUN/cupsd.started
    fi
    for i in $(seq 30); do lpstat -r 2>/dev/null | grep -q 'is running' && break; sleep 1; done
    lpstat -p PDF >/dev/null 2>&1 || lpadmin -p PDF -v cups-pdf:/ -P /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd -E
    tinyproxy -d -c tinyproxy.conf >/dev/null 2>&1 & echo $! > $RUN/tinyproxy.pid
    python3 portal/portal.py >$RUN/portal.log 2>&1 & echo $! > $RUN/portal.pid
    for i in $(seq 60); do curl -s --cacert portal/certs/ca.pem https://portal.example/help/test-printers >/dev/null && break; sleep 1; done
    echo "stand-ins started; DISPLAY=:99"
    ;;
stop)
    for f in $RUN/*.pid; do [ -e "$f" ] && kill $(cat "$f") 2>/dev/null; rm -f "$f"; done
    [ -e $RUN/cupsd.started ] && pkill -x cupsd; rm -f $RUN/cupsd.started
    for i in $(seq 50); do
        pgrep -x Xvfb || pgrep -x openbox || pgrep -x cupsd || pgrep -x tinyproxy || pgrep -f portal/portal.py || break
        sleep 0.2
    done >/dev/null
    echo "stand-ins stopped"
    ;;
*) echo "usage: $0 start|stop"; exit 2 ;;
esac
