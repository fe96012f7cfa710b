#!/usr/bin/env bash
# Installs the Debian packages the program needs: Mono with its FastCGI ASP.NET server, nginx and MariaDB.
set -e
export DEBIAN_FRONTEND=noninteractive
apt-get update -qq
apt-get install -y -qq mono-devel mono-fastcgi-server4 nginx-light mariadb-server curl >/dev/null
