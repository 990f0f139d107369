#!/bin/sh
# Stand-in for the EDI server's certificate: makes a CA "CN=misavio" and a server certificate
# signed by it, valid from two days ago (the client refuses one that starts today), as a
# PKCS#12 file that Mono can read.  Usage: make-cert.sh <out.pfx>
set -e
out=$1
dir=$(mktemp -d)
faketime -f -2d openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj "/CN=misavio" \
  -keyout "$dir/ca.key" -out "$dir/ca.crt" 2>/dev/null
faketime -f -2d openssl req -newkey rsa:2048 -nodes -keyout "$dir/server.key" -out "$dir/server.csr" \
  -subj "/C=JP/ST=Aichi/L=Toyohashi/O=ixsatro/OU=it/CN=yume" 2>/dev/null
faketime -f -2d openssl x509 -req -in "$dir/server.csr" -CA "$dir/ca.crt" -CAkey "$dir/ca.key" \
  -CAcreateserial -days 3650 -out "$dir/server.crt" 2>/dev/null
openssl pkcs12 -export -legacy -passout pass: -inkey "$dir/server.key" -in "$dir/server.crt" \
  -out "$out"
rm -rf "$dir"
