#!/usr/bin/env python3
"""Stand-in for the ad network's server, which is not to be had here: enough of it for AdManager.

Serves the ads of ads.txt in turn, one per /ad request, with the network's name; accepts /show
(impression) and /click reports; answers a request for an unknown app id with a Message line and
no ad; serves the placeholder images beside it.
Answers are UTF-8 name=value lines. Prints one line for each request.
Usage: adserver.py PORT
"""
import os
import sys
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer
from urllib.parse import parse_qs, urlsplit

HERE = os.path.dirname(os.path.abspath(__file__))
PORT = int(sys.argv[1])
APPS = {"YOUR_APP_ID"}
NETWORK = "Stand-in Ads"
with open(os.path.join(HERE, "ads.txt"), encoding="utf-8") as data:
    ADS = [block.strip().replace("{server}", "http://127.0.0.1:%d" % PORT)
           for block in data.read().split("\n\n") if block.strip()]
served = 0


class Handler(BaseHTTPRequestHandler):
    def do_GET(self):
        global served
        url = urlsplit(self.path)
        query = {name: values[0] for name, values in parse_qs(url.query).items()}
        image = os.path.join(HERE, os.path.basename(url.path))
        if url.path.endswith(".png") and os.path.isfile(image):
            with open(image, "rb") as f:
                return self.answer(f.read(), "image/png")
        if url.path not in ("/ad", "/show", "/click"):
            return self.send_error(404)
        if query.get("app") not in APPS:
            body = "Message=unknown app id"
        elif url.path == "/ad":
            body = "Network=%s\n%s" % (NETWORK, ADS[served % len(ADS)])
            served += 1
        else:
            body = "Result=OK"
        self.answer(body.encode("utf-8"), "text/plain; charset=utf-8")

    def answer(self, body, kind):
        self.send_response(200)
        self.send_header("Content-Type", kind)
        self.send_header("Content-Length", str(len(body)))
        self.end_headers()
        self.wfile.write(body)


ThreadingHTTPServer(("127.0.0.1", PORT), Handler).serve_forever()
