#!/bin/bash
# Installs what the site needs on this machine (as root): Mono's runtime and ASP.NET libraries,
# fastcgi-mono-server4, nginx and Mono's SQLite provider from Debian, then the front-end
# packages from npm. The .NET SDK that builds the site is already on the machine.
set -euo pipefail
cd "$(dirname "$0")"
export DEBIAN_FRONTEND=noninteractive
apt-get update
apt-get install -y --no-install-recommends mono-runtime mono-fastcgi-server4 nginx libmono-sqlite4.0-cil \
    libmono-system-web4.0-cil libmono-system-web-extensions4.0-cil libmono-system-web-services4.0-cil \
    libmono-system-data4.0-cil libmono-system-configuration4.0-cil
npm ci
