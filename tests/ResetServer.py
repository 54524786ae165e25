# Test server for a download that breaks off: it answers every link with a length of 100000 bytes,
# sends 99600 of them (so that 99.6 % arrive) and resets the connection. Started as AppRun.StartServer's Script.
import http.server, socket, struct, sys, time


class Handler(http.server.BaseHTTPRequestHandler):
    def do_HEAD(self):
        self.send_response(200)
        self.send_header("Content-Length", "100000")
        self.end_headers()

    def do_GET(self):
        self.do_HEAD()
        self.wfile.write(b"x" * 99600)
        self.wfile.flush()
        time.sleep(2)
        self.connection.setsockopt(socket.SOL_SOCKET, socket.SO_LINGER, struct.pack("ii", 1, 0))
        self.connection.close()


http.server.HTTPServer(("127.0.0.1", int(sys.argv[1])), Handler).serve_forever()
