#!/usr/bin/env python3
# Loopback stand-in for the station's HTTP server (prism, backup, command, appdb query) with basic auth.
# usage: station.py [port] [user] [password]   (defaults 8080 admin admin; listens on 127.0.0.1 only)
import base64, datetime, re, sys
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer
from urllib.parse import urlsplit, parse_qs
from xml.sax.saxutils import escape

PORT = int(sys.argv[1]) if len(sys.argv) > 1 else 8080
AUTH = "Basic " + base64.b64encode(("%s:%s" % (sys.argv[2] if len(sys.argv) > 2 else "admin",
                                               sys.argv[3] if len(sys.argv) > 3 else "admin")).encode()).decode()
HOURS = 24  # each log holds one record an hour for the HOURS hours before the server started
NEWEST = datetime.datetime.now().replace(minute=0, second=0, microsecond=0)


def records(sql):
    m = re.search(r"TStamp\s*>\s*'([^']+)'", sql, re.I)
    after = datetime.datetime.strptime(m.group(1), "%Y-%m-%d %H:%M:%S") if m else None
    for k in range(HOURS):  # newest first, as ORDER BY TStamp DESC asks
        t = NEWEST - datetime.timedelta(hours=k)
        if after is None or t > after:
            yield t, 20.0 + k / 2


class Station(BaseHTTPRequestHandler):
    def send(self, code, body, ctype="text/plain"):
        data = body if isinstance(body, bytes) else body.encode()
        self.send_response(code)
        self.send_header("Content-Type", ctype)
        self.send_header("Content-Length", str(len(data)))
        self.end_headers()
        self.wfile.write(data)

    def do_GET(self):
        if self.headers.get("Authorization") != AUTH:
            self.send_response(401)
            self.send_header("WWW-Authenticate", 'Basic realm="station"')
            self.send_header("Content-Length", "0")
            self.end_headers()
            return
        url = urlsplit(self.path)
        q = {k: v[0] for k, v in parse_qs(url.query).items()}
        if url.path == "/prism":
            self.send(200, "hostId:Qnx-LOOPBACK-0001\nstationName=Station\n")
        elif url.path == "/prism/backup":
            if q.get("format") == "sns":
                self.send(200, b"SNS\x00" + bytes(range(256)), "application/octet-stream")
            else:
                self.send(200, '<?xml version="1.0"?>\n<station name="Station" class="tridium.foundation.station"/>\n', "text/xml")
        elif url.path == "/command/invoke":
            self.send(200, "OK" if q.get("command") == "archive" and q.get("swid") else "unknown command")
        elif url.path == "/appdb/query":
            rows = list(records(q.get("sql", "")))
            if q.get("limit", "none") != "none":
                rows = rows[:int(q["limit"])]
            body = "".join("<RECORD><TSTAMP>%s</TSTAMP><VALUE>%s</VALUE><STATUS>%s</STATUS></RECORD>\n"
                           % (t.strftime("%Y-%m-%d %H:%M:%S"), v, escape("{ok}")) for t, v in rows)
            self.send(200, '<?xml version="1.0"?>\n<RESULTS>\n' + body + "</RESULTS>\n", "text/xml")
        else:
            self.send(404, "not found")

    def log_message(self, fmt, *args):
        sys.stderr.write("station: " + fmt % args + "\n")


if __name__ == "__main__":
    ThreadingHTTPServer(("127.0.0.1", PORT), Station).serve_forever()
