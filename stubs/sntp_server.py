#!/usr/bin/env python3
"""Stand-in for an NTP server (SNTP, RFC 4330) on this machine, answering with this machine's
own clock. Not a real time server. Usage: sntp_server.py [PORT] (default 123)"""
import socket
import struct
import sys
import time

NTP_EPOCH = 2208988800  # seconds from 1900-01-01 to 1970-01-01


def ntp_time(t):
    return struct.pack("!II", int(t) + NTP_EPOCH, int((t % 1) * 2**32))


port = int(sys.argv[1]) if len(sys.argv) > 1 else 123
sock = socket.socket(socket.AF_INET, socket.SOCK_DGRAM)
sock.bind(("127.0.0.1", port))
while True:
    data, addr = sock.recvfrom(1024)
    received = time.time()
    if len(data) < 48:
        continue
    # LI 0, VN 4, mode 4 (server), stratum 1, poll, precision; root delay and dispersion 0, id LOCL
    head = struct.pack("!BBbbII4s", 0x24, 1, data[2], -20, 0, 0, b"LOCL")
    reply = head + ntp_time(received) + data[40:48] + ntp_time(received) + ntp_time(time.time())
    sock.sendto(reply, addr)
