#!/usr/bin/env python3
"""Stand-in for the campaign's web service (campaign setting Web_Service_URL, Remote tab).
The program posts a form to it after Initialize, Build and Analyze (frmMain.isExecuteWebService)
and, with informational popups off, each critical message (basMess.isMessageToWebService).
It listens on 127.0.0.1:PORT (0: a free port, printed on the first line of stdout), answers each
POST with the fields it received, one NAME=value a line, and appends the same lines and a blank
line to RECORD.   Usage: python3 webservice.py PORT RECORD"""
import sys, urllib.parse
from http.server import BaseHTTPRequestHandler, HTTPServer


class Handler(BaseHTTPRequestHandler):
    def do_POST(self):
        body = self.rfile.read(int(self.headers.get('Content-Length', 0))).decode('latin-1')
        text = ''.join(f'{k}={v}\n' for k, v in urllib.parse.parse_qsl(body, keep_blank_values=True))
        with open(sys.argv[2], 'a') as record:
            record.write(text + '\n')
        reply = text.encode('utf-8')
        self.send_response(200)
        self.send_header('Content-Type', 'text/plain')
        self.send_header('Content-Length', str(len(reply)))
        self.end_headers()
        self.wfile.write(reply)

    def log_message(self, *args):
        pass


server = HTTPServer(('127.0.0.1', int(sys.argv[1])), Handler)
print(server.server_port, flush=True)
server.serve_forever()
