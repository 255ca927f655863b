#!/usr/bin/env python3
"""Stand-in for the licence server: the registration SOAP web service that the proxy
CYVETO.Registration2002.CYVETOWebService.Registration calls (namespace http://tempuri.org/).
It holds no clients, prices, orders or keys, so it always refuses: no login (client id 0),
no known email, no price (0), no order (0) and no registration key accepted (empty result);
anything else, such as ClientDetail, gets a SOAP fault.
Run: python3 stubs/RegistrationService/registration_service.py [port]   (127.0.0.1, port 8089)
"""
import sys
from http.server import BaseHTTPRequestHandler, HTTPServer

NS = "http://tempuri.org/"
REFUSALS = {
    "ClientContactLoginSelect": "0",
    "ClientEmailExistSelect": "false",
    "ProductPriceSelect": "0",
    "RegistrationOrderInsert": "0",
    "RegistrationIDVerify": "",
}
ENVELOPE = ('<?xml version="1.0" encoding="utf-8"?><soap:Envelope '
            'xmlns:soap="http://schemas.xmlsoap.org/soap/envelope/"><soap:Body>%s</soap:Body></soap:Envelope>')


class Handler(BaseHTTPRequestHandler):
    def do_POST(self):
        self.rfile.read(int(self.headers.get("Content-Length", 0)))
        method = self.headers.get("SOAPAction", "").strip('"').rsplit("/", 1)[-1]
        if method in REFUSALS:
            status, body = 200, '<%sResponse xmlns="%s"><%sResult>%s</%sResult></%sResponse>' % (
                method, NS, method, REFUSALS[method], method, method)
        else:
            status, body = 500, ('<soap:Fault><faultcode>soap:Client</faultcode>'
                                 '<faultstring>%s refused</faultstring></soap:Fault>' % method)
        data = (ENVELOPE % body).encode("utf-8")
        self.send_response(status)
        self.send_header("Content-Type", "text/xml; charset=utf-8")
        self.send_header("Content-Length", str(len(data)))
        self.end_headers()
        self.wfile.write(data)


if __name__ == "__main__":
    port = int(sys.argv[1]) if len(sys.argv) > 1 else 8089
    HTTPServer(("127.0.0.1", port), Handler).serve_forever()
