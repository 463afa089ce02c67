#!/bin/bash
# Installs the Debian packages that the program and its tests need, where they are missing.
set -e
need=()
for package in mono-complete mono-fastcgi-server4 nginx-light postgresql libjs-jquery; do
    dpkg -s "$package" >/dev/null 2>&1 || need+=("$package")
done
if [ ${#need[@]} -gt 0 ]; then
    apt-get update
    DEBIAN_FRONTEND=noninteractive apt-get install -y "${need[@]}"
fi
