#!/bin/sh
# Set-up for the eQSL.cc stand-in (stubs/eqsl_server.py), never a change of the program:
# points www.eqsl.cc at this machine (/etc/hosts, as root) and makes Mono trust the stand-in's
# own certificate, made here once.
set -e
here=$(cd "$(dirname "$0")" && pwd)
if [ ! -f "$here/eqsl_cert.pem" ]; then
  openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj "/CN=www.eqsl.cc" \
    -addext "subjectAltName=DNS:www.eqsl.cc" -keyout "$here/eqsl_key.pem" -out "$here/eqsl_cert.pem" 2>/dev/null
fi
grep -q " www.eqsl.cc" /etc/hosts || echo "127.0.0.1 www.eqsl.cc" >> /etc/hosts
# a stand-in certificate of an earlier checkout has the same name in Mono's store: replace it
rm -f ~/.config/.mono/new-certs/Trust/"$(openssl x509 -noout -subject_hash -in "$here/eqsl_cert.pem")".*
cert-sync --quiet --user "$here/eqsl_cert.pem" >/dev/null
