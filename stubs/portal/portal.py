#!/usr/bin/env python3
"""Stand-in for the web portal at https://portal.example, which can't be had here.

Serves HTTPS on 127.0.0.1:443 with a certificate for portal.example and localhost, signed by a CA
that it makes at first start (openssl) and that Mono is told to trust (cert-sync --user):
  /Reports.zip                 the templates in reports/, zipped at start
  /print/<labeltype>.json      the print data in print/, the target of the print links
  /help/connectivity-test      an answer made from the request itself
  /help/test-printers          a page listing the print links
"""
import http.server, io, os, ssl, subprocess, time, zipfile

HERE = os.path.dirname(os.path.abspath(__file__))
CERTS = os.path.join(HERE, 'certs')
PROXY_ADDRESS = '127.0.0.2'  # tinyproxy (stubs/tinyproxy.conf) connects from this address


def make_certificates():
    """A CA, and a server certificate for portal.example and localhost that it signs. The CA's name is
    new each time, so that cert-sync adds it beside any earlier one."""
    if os.path.exists(os.path.join(CERTS, 'server.pem')):
        return trust()
    os.makedirs(CERTS, exist_ok=True)
    run = lambda *args: subprocess.run(['openssl', *args], cwd=CERTS, check=True, capture_output=True)
    run('req', '-x509', '-newkey', 'rsa:2048', '-nodes', '-days', '3650', '-subj', f'/CN=Portal stand-in CA {time.time_ns()}',
        '-keyout', 'ca.key', '-out', 'ca.pem')
    run('req', '-newkey', 'rsa:2048', '-nodes', '-subj', '/CN=portal.example', '-keyout', 'server.key', '-out', 'server.csr')
    with open(os.path.join(CERTS, 'san.ext'), 'w') as f:
        f.write('subjectAltName=DNS:portal.example,DNS:localhost,IP:127.0.0.1\n')
    run('x509', '-req', '-in', 'server.csr', '-CA', 'ca.pem', '-CAkey', 'ca.key', '-CAcreateserial', '-days', '3650',
        '-extfile', 'san.ext', '-out', 'server.pem')
    trust()


def trust():
    """Mono's user store is made to hold this CA (cert-sync puts in it what the file holds)."""
    subprocess.run(['cert-sync', '--user', os.path.join(CERTS, 'ca.pem')], check=True, capture_output=True)


def reports_zip():
    data = io.BytesIO()
    with zipfile.ZipFile(data, 'w') as z:
        for name in sorted(os.listdir(os.path.join(HERE, 'reports'))):
            z.write(os.path.join(HERE, 'reports', name), name)
    return data.getvalue()


class Portal(http.server.BaseHTTPRequestHandler):
    def answer(self, body, content_type):
        self.send_response(200)
        self.send_header('Content-Type', content_type)
        self.send_header('Content-Length', str(len(body)))
        self.end_headers()
        self.wfile.write(body)

    def do_GET(self):
        path = self.path.split('?')[0]
        if path == '/Reports.zip':
            return self.answer(REPORTS, 'application/zip')
        if path == '/help/connectivity-test':
            through = 'through the proxy' if self.client_address[0] == PROXY_ADDRESS else 'directly'
            text = f"Connected {through} from {self.client_address[0]}\nVersionInfo: {self.headers.get('VersionInfo')}\n"
            return self.answer(text.encode(), 'text/plain')
        if path == '/help/test-printers':
            links = ''.join(f'<li><a href="{scheme}://portal.example/print/{name}">{scheme} {name}</a></li>'
                            for name in sorted(os.listdir(os.path.join(HERE, 'print')))
                            for scheme in ('norleviochoose', 'norlevionochoose'))
            return self.answer(f'<html><body><h1>Test prints</h1><ul>{links}</ul></body></html>'.encode(), 'text/html')
        name = os.path.basename(path)
        if path == '/print/' + name and os.path.isfile(os.path.join(HERE, 'print', name)):
            with open(os.path.join(HERE, 'print', name), 'rb') as f:
                return self.answer(f.read(), 'application/json')
        self.send_error(404)


if __name__ == '__main__':
    make_certificates()
    REPORTS = reports_zip()
    server = http.server.ThreadingHTTPServer(('127.0.0.1', 443), Portal)
    context = ssl.SSLContext(ssl.PROTOCOL_TLS_SERVER)
    context.load_cert_chain(os.path.join(CERTS, 'server.pem'), os.path.join(CERTS, 'server.key'))
    server.socket = context.wrap_socket(server.socket, server_side=True)
    server.serve_forever()
