#!/usr/bin/env python3
"""Stand-in for the ad service and the IP-lookup service that GPRSFrm asks (ad services are not rebuilt).

Points the host names the program names at 127.0.0.1 in /etc/hosts, then answers on loopback, ports 80 and 5116:
  /cityjson                          -> var returnCitySN = {"cip": ..., "cid": ..., "cname": ...};
  /api/DeviceInfo/ShowDevice?DeviceID=..&IP=..&City=..
                                     -> a SellerInfo (SellerName, FileStream, Products) from data/products.json,
                                        each FileStream the base64 of the image file it names in data/
Run as root (port 80, /etc/hosts).
"""
import base64, json, os, threading
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer
from urllib.parse import parse_qs, urlparse

HOSTS = ['www.baidu.com', 'pv.sohu.com', 'ads.example']
DATA = os.path.join(os.path.dirname(os.path.abspath(__file__)), 'data')


def point_hosts():
    with open('/etc/hosts') as f:
        known = f.read().split()
    missing = [h for h in HOSTS if h not in known]
    if missing:
        with open('/etc/hosts', 'a') as f:
            f.write('127.0.0.1 %s\n' % ' '.join(missing))


def image(name):
    with open(os.path.join(DATA, name), 'rb') as f:
        return base64.b64encode(f.read()).decode()


def seller(device, city):
    """The products whose cities include the city asked (or that name no cities)."""
    with open(os.path.join(DATA, 'products.json'), encoding='utf-8') as f:
        data = json.load(f)
    products = [{'ProductName': p['name'], 'Introduce': p['introduce'], 'Linkage': p['link'],
                 'FileName': p['image'], 'FileStream': image(p['image'])}
                for p in data['products'] if city in p.get('cities', [city])]
    return {'SellerName': data['seller'].format(device=device, city=city), 'FileName': data['title'],
            'FileStream': image(data['title']), 'Products': products}


class Handler(BaseHTTPRequestHandler):
    def do_GET(self):
        url = urlparse(self.path)
        query = {k: v[0] for k, v in parse_qs(url.query).items()}
        if url.path == '/cityjson':
            body = 'var returnCitySN = ' + json.dumps({'cip': self.client_address[0], 'cid': '110000', 'cname': '北京市'}, ensure_ascii=False) + ';'
        elif url.path == '/api/DeviceInfo/ShowDevice':
            body = json.dumps(seller(query.get('DeviceID', ''), query.get('City', '')), ensure_ascii=False)
        else:
            self.send_error(404)
            return
        data = body.encode('utf-8')
        self.send_response(200)
        self.send_header('Content-Type', 'text/html; charset=utf-8')
        self.send_header('Content-Length', str(len(data)))
        self.end_headers()
        self.wfile.write(data)


def main():
    point_hosts()
    servers = [ThreadingHTTPServer(('127.0.0.1', port), Handler) for port in (80, 5116)]
    for s in servers[1:]:
        threading.Thread(target=s.serve_forever, daemon=True).start()
    print('ad service on 127.0.0.1:80 and :5116 for %s' % ', '.join(HOSTS), flush=True)
    servers[0].serve_forever()


if __name__ == '__main__':
    main()
