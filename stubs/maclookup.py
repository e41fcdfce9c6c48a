"""Stand-in for maclookup.app's CSV database pages, for the stub LAN (HTTPS on 443).
/downloads/csv-database          a page with "<span>Updated: YYYY-MM-DD</span>", the CSV's date,
                                 or CERTDIR/page.html while a test puts one there
/downloads/csv-database/get-db   the CSV file itself
Usage: maclookup.py CERTDIR CSVFILE"""
import datetime, http.server, os, ssl, sys

certdir, csvfile = sys.argv[1], sys.argv[2]


class Handler(http.server.BaseHTTPRequestHandler):
    def do_GET(self):
        path = self.path.split("?")[0]
        if path == "/downloads/csv-database":
            date = datetime.date.fromtimestamp(os.path.getmtime(csvfile))
            body = f"<html><body><span>Updated: {date:%Y-%m-%d}</span></body></html>".encode()
            kind = "text/html"
            if os.path.exists(f"{certdir}/page.html"):
                body = open(f"{certdir}/page.html", "rb").read()
        elif path == "/downloads/csv-database/get-db":
            body, kind = open(csvfile, "rb").read(), "text/csv"
        else:
            self.send_error(404)
            return
        self.send_response(200)
        self.send_header("Content-Type", kind)
        self.send_header("Content-Length", str(len(body)))
        self.end_headers()
        self.wfile.write(body)


server = http.server.ThreadingHTTPServer(("0.0.0.0", 443), Handler)
context = ssl.SSLContext(ssl.PROTOCOL_TLS_SERVER)
context.load_cert_chain(f"{certdir}/cert.pem", f"{certdir}/key.pem")
server.socket = context.wrap_socket(server.socket, server_side=True)
server.serve_forever()
