#!/usr/bin/env python3
"""Stand-in for the downloads server that GSTPrint.exe fetches its print layout from.

Serves the layouts kept in FOLDER (default: this folder) by the file name at the end of the
requested path, on 127.0.0.1:PORT (0 picks a free port; the port is printed first).  GSTPrint.exe
keeps its URL and is pointed here with http_proxy=http://127.0.0.1:PORT, so requests come
proxy-style, with the whole URL in the request line.
Usage: downloads.py PORT [FOLDER]"""
import http.server, os, sys, urllib.parse

folder = sys.argv[2] if len(sys.argv) > 2 else os.path.dirname(os.path.abspath(__file__))


class Handler(http.server.BaseHTTPRequestHandler):
    def do_GET(self):
        name = os.path.basename(urllib.parse.urlsplit(self.path).path)
        path = os.path.join(folder, name)
        if not name.endswith('.xml') or not os.path.isfile(path):
            self.send_error(404)
            return
        with open(path, 'rb') as f:
            data = f.read()
        self.send_response(200)
        self.send_header('Content-Type', 'text/xml')
        self.send_header('Content-Length', str(len(data)))
        self.end_headers()
        self.wfile.write(data)


server = http.server.HTTPServer(('127.0.0.1', int(sys.argv[1])), Handler)
print(server.server_address[1], flush=True)
server.serve_forever()
