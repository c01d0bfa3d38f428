#!/usr/bin/env python3
# Loopback stand-in for a station's HTTP server (a device; prism, backup, command, appdb query) with basic auth.
# It answers from the station data file it is given (JSON): {"hostId": …, "stationName": …,
#   "logs": {"Station/Logs/OA_Temp": [{"TStamp": "yyyy-mm-dd hh:mm:ss", "Value": …, "Status": …}, …], …}}
# usage: station.py DATAFILE [port] [user] [password]   (defaults 8080 admin admin; listens on 127.0.0.1 only)
import base64, json, re, sys
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer
from urllib.parse import urlsplit, parse_qs
from xml.sax.saxutils import escape, quoteattr

DATAFILE = sys.argv[1]
PORT = int(sys.argv[2]) if len(sys.argv) > 2 else 8080
AUTH = "Basic " + base64.b64encode(("%s:%s" % (sys.argv[3] if len(sys.argv) > 3 else "admin",
                                               sys.argv[4] if len(sys.argv) > 4 else "admin")).encode()).decode()
with open(DATAFILE, "rb") as f:
    RAW = f.read()
STATION = json.loads(RAW)
LOGS = STATION.get("logs", {})


def archive_table(swid):
    # the archive's table of a log: the path's names, "_" doubled inside a name, joined by "_", upper case
    return "_".join(n.replace("_", "__") for n in swid.strip("/").split("/")).upper()


def record_xml(rec):
    return "<RECORD>" + "".join("<%s>%s</%s>" % (k.upper(), escape(str(v)), k.upper()) for k, v in rec.items()) + "</RECORD>\n"


def query(sql):
    m = re.search(r"\bFROM\s+(?:\w+\.)?(\w+)", sql, re.I)
    swid = next((s for s in LOGS if m and archive_table(s) == m.group(1).upper()), None)
    if swid is None:
        return None
    m = re.search(r"TStamp\s*>\s*'([^']+)'", sql, re.I)
    rows = [r for r in LOGS[swid] if m is None or r["TStamp"] > m.group(1)]
    return sorted(rows, key=lambda r: r["TStamp"], reverse=bool(re.search(r"ORDER\s+BY\s+TStamp\s+DESC", sql, re.I)))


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
            self.send(200, "hostId:%s\nstationName=%s\nlogs=%d\n" % (STATION["hostId"], STATION["stationName"], len(LOGS)))
        elif url.path == "/prism/backup":
            if q.get("format") == "sns":
                self.send(200, RAW, "application/octet-stream")
            elif q.get("format") == "xml":
                body = "".join('<log swid=%s>\n%s</log>\n' % (quoteattr(s), "".join(record_xml(r) for r in rows)) for s, rows in LOGS.items())
                self.send(200, '<?xml version="1.0"?>\n<station name=%s hostId=%s>\n%s</station>\n'
                          % (quoteattr(STATION["stationName"]), quoteattr(STATION["hostId"]), body), "text/xml")
            else:
                self.send(400, "unknown backup format")
        elif url.path == "/command/invoke":
            if q.get("command") != "archive":
                self.send(400, "unknown command")
            elif q.get("swid", "").strip("/") not in LOGS:
                self.send(404, "no such log")
            else:
                self.send(200, "OK")
        elif url.path == "/appdb/query":
            rows = query(q.get("sql", ""))
            if rows is None:
                self.send(404, "no such table")
                return
            if q.get("limit", "none") != "none":
                rows = rows[:int(q["limit"])]
            self.send(200, '<?xml version="1.0"?>\n<RESULTS>\n' + "".join(record_xml(r) for r in rows) + "</RESULTS>\n", "text/xml")
        else:
            self.send(404, "not found")

    def log_message(self, fmt, *args):
        sys.stderr.write("station: " + fmt % args + "\n")


if __name__ == "__main__":
    ThreadingHTTPServer(("127.0.0.1", PORT), Station).serve_forever()
