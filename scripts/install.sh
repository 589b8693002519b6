#!/usr/bin/env bash
# Installs what the site needs on Debian: Mono with its FastCGI server, nginx and MariaDB,
# and links the vbnc stand-in where Mono's ASP.NET looks for it.
set -euo pipefail
cd "$(dirname "$0")/.."
apt-get update
DEBIAN_FRONTEND=noninteractive apt-get install -y mono-complete mono-fastcgi-server4 nginx mariadb-server curl
ln -sf "$PWD/stubs/vbnc" /usr/bin/vbnc
