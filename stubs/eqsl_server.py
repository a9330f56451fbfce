#!/usr/bin/env python3
"""Stand-in for eQSL.cc's ADIF import (importADIF.cfm) on this machine, over HTTPS.

Not eQSL.cc: it stores each uploaded file in the folder given, and answers as a plain import
service would, with how many records it took. Run stubs/eqsl_setup.sh first (host name and
certificate). Usage: eqsl_server.py FOLDER [PORT]
"""
import email.parser
import http.server
import os
import ssl
import sys

folder = sys.argv[1]
port = int(sys.argv[2]) if len(sys.argv) > 2 else 443
here = os.path.dirname(os.path.abspath(__file__))


class Import(http.server.BaseHTTPRequestHandler):
    def do_POST(self):
        body = self.rfile.read(int(self.headers.get("Content-Length", 0)))
        message = email.parser.BytesParser().parsebytes(
            b"Content-Type: " + self.headers["Content-Type"].encode() + b"\r\n\r\n" + body)
        records = 0
        for part in message.walk():
            name = part.get_filename()
            if name:
                data = part.get_payload(decode=True)
                n = len([f for f in os.listdir(folder)]) + 1
                with open(os.path.join(folder, "%03d_%s" % (n, os.path.basename(name))), "wb") as f:
                    f.write(data)
                with open(os.path.join(folder, "%03d_url.txt" % n), "w") as f:
                    f.write(self.path)
                records += data.lower().count(b"<eor>")
        answer = "Result: %d out of %d records added\r\n" % (records, records)
        self.send_response(200)
        self.send_header("Content-Type", "text/html")
        self.send_header("Content-Length", str(len(answer)))
        self.end_headers()
        self.wfile.write(answer.encode())

    def log_message(self, format, *args):
        pass


os.makedirs(folder, exist_ok=True)
server = http.server.HTTPServer(("127.0.0.1", port), Import)
context = ssl.SSLContext(ssl.PROTOCOL_TLS_SERVER)
context.load_cert_chain(os.path.join(here, "eqsl_cert.pem"), os.path.join(here, "eqsl_key.pem"))
server.socket = context.wrap_socket(server.socket, server_side=True)
server.serve_forever()
