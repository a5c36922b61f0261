#!/usr/bin/env bash
# Makes the local certificate authority of the server stand-in (stubs/Server/ca/) and makes the
# system and Mono trust it (run as root). The stand-in signs a certificate per host with it.
set -euo pipefail
cd "$(dirname "$0")"
mkdir -p ca/hosts
if [ ! -f ca/ca.crt ]; then
    openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -sha256 -keyout ca/ca.key -out ca/ca.crt \
        -subj "/CN=Zenrerex server stand-in CA $(date +%s%N)" -addext "basicConstraints=critical,CA:TRUE" \
        -addext "keyUsage=critical,keyCertSign,cRLSign" 2>/dev/null
fi
# Named by its fingerprint: the authorities of other checkouts on this machine stay trusted.
cp ca/ca.crt "/usr/local/share/ca-certificates/zenrerex-standin-$(openssl x509 -noout -fingerprint -sha1 -in ca/ca.crt | cut -d= -f2 | tr -d : | cut -c1-16).crt"
update-ca-certificates >/dev/null 2>&1 || true
cert-sync --quiet /etc/ssl/certs/ca-certificates.crt
