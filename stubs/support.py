#!/usr/bin/env python3
"""Stand-in for the publisher's support server (support.example), reached through http_proxy.

net_test.php answers "ok"; mode=userchk is a sign-in stand-in that accepts the pairs listed in
support_users.txt; every other mode is a licence server that always refuses.
Usage: python3 support.py PORT
"""
import os
import sys
from http.server import BaseHTTPRequestHandler, HTTPServer
from urllib.parse import parse_qs, urlsplit

USERS = os.path.join(os.path.dirname(os.path.abspath(__file__)), "support_users.txt")


def users():
    with open(USERS, encoding="utf-8") as f:
        return {tuple(line.rstrip("\n").split(":", 1)) for line in f if ":" in line}


def answer(url):
    parts = urlsplit(url)
    if parts.path.endswith("/offline_reg_admin/net_test.php"):
        return "ok"
    if not parts.path.endswith("/support.php"):
        return None
    query = parse_qs(parts.query)
    mode = query.get("mode", [""])[0]
    if mode == "userchk":
        pair = (query.get("username", [""])[0], query.get("password", [""])[0])
        return "1" if pair in users() else "0"
    # regcount, maxreg, regtime: 0; regins, regupd: never "ok"
    return "0"


class Handler(BaseHTTPRequestHandler):
    def do_GET(self):
        body = answer(self.path)
        if body is None:
            self.send_error(404)
            return
        data = body.encode("utf-8")
        self.send_response(200)
        self.send_header("Content-Type", "text/plain; charset=utf-8")
        self.send_header("Content-Length", str(len(data)))
        self.end_headers()
        self.wfile.write(data)


if __name__ == "__main__":
    HTTPServer(("127.0.0.1", int(sys.argv[1])), Handler).serve_forever()
