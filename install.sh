#!/bin/bash
# Installs, on a Debian machine, what the three programs, their tests and the stand-ins in stubs/
# need: Mono and libgdiplus to run them, Xvfb with openbox as the display, CUPS with cups-pdf as the
# printer, tinyproxy as the proxy, openssl for the portal's certificates. Safe to run twice.
# The .NET SDK builds them; the NuGet packages come with the first build.
set -e
export DEBIAN_FRONTEND=noninteractive
apt-get update
apt-get install -y --no-install-recommends mono-devel ca-certificates-mono libgdiplus fonts-dejavu-core \
    xvfb xauth openbox xdotool x11-utils cups printer-driver-cups-pdf poppler-utils tinyproxy openssl curl
