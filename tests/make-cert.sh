#!/usr/bin/env bash
# Test helper: puts a self-signed certificate with its private key into the user's store
# (My, CurrentUser) under Mono, once. Usage: make-cert.sh NAME SERIAL_HEX
set -e
name=$1; serial=$2
if certmgr -list -c My 2>/dev/null | grep -qi "CN=$name\b"; then exit 0; fi
dir=$(mktemp -d)
openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj "/CN=$name" -set_serial 0x$serial \
  -keyout "$dir/k.pem" -out "$dir/c.pem" 2>/dev/null
openssl pkcs12 -export -legacy -inkey "$dir/k.pem" -in "$dir/c.pem" -out "$dir/c.pfx" -passout pass:test
openssl x509 -in "$dir/c.pem" -outform der -out "$dir/c.cer"
certmgr -importKey -c -p test My "$dir/c.pfx" >/dev/null
certmgr -add -c My "$dir/c.cer" >/dev/null
rm -rf "$dir"
