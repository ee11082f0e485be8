#!/usr/bin/python3
"""Stand-in for the DataLoggerLite logger, a device that isn't here: a real FTP server
(Debian's pyftpdlib) on 127.0.0.1:21, active mode allowed, serving a scratch copy of
stubs/card (the logger's SD card). Does nothing when port 21 already answers."""
import os, shutil, socket, sys, tempfile
from pyftpdlib.authorizers import DummyAuthorizer
from pyftpdlib.handlers import FTPHandler
from pyftpdlib.servers import FTPServer


class Handler(FTPHandler):
    def ftp_SIZE(self, path):
        # Mono sends SIZE without TYPE I first; answer it as in binary mode.
        mode, self._current_type = self._current_type, 'i'
        try:
            FTPHandler.ftp_SIZE(self, path)
        finally:
            self._current_type = mode


if socket.socket().connect_ex(('127.0.0.1', 21)) == 0:
    sys.exit(0)
root = os.path.join(tempfile.mkdtemp(), 'card')
shutil.copytree(os.path.join(os.path.dirname(os.path.abspath(__file__)), 'card'), root)
users = DummyAuthorizer()
users.add_user('admin', 'password', root)
users.add_user('username', 'password', root, perm='elradfmwMT')
Handler.authorizer = users
FTPServer(('127.0.0.1', 21), Handler).serve_forever()
