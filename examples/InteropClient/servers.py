#!/usr/bin/python3
# Loopback stand-ins for the example: an SMTP relay (aiosmtpd, port 25) and an FTP server (pyftpdlib) at the addresses the client's config names.
import logging, os, sys, time, xml.etree.ElementTree as ET
from urllib.parse import urlparse
from aiosmtpd.controller import Controller
from pyftpdlib.authorizers import DummyAuthorizer
from pyftpdlib.filesystems import AbstractedFS
from pyftpdlib.handlers import FTPHandler
from pyftpdlib.servers import FTPServer

config, maildir, ftproot = sys.argv[1:4]
s = {e.get('key'): e.get('value') for e in ET.parse(config).iter('add')}

class SaveMail:
    async def handle_DATA(self, server, session, envelope):
        path = os.path.join(maildir, '%d.eml' % time.time_ns())
        with open(path, 'wb') as f:
            f.write(envelope.content)
        print('smtp: mail from %s to %s, %d bytes -> %s' % (envelope.mail_from, ','.join(envelope.rcpt_tos), len(envelope.content), path), flush=True)
        return '250 OK'

class FixedColumnsFS(AbstractedFS):
    # LIST lines in the fixed columns SwFtp reads: size ends at column 45, date at 47-58, name from 60.
    def format_list(self, basedir, listing, ignore_err=True):
        for line in super().format_list(basedir, listing, ignore_err):
            p = line.decode('utf8', 'replace').rstrip('\r\n').split(None, 8)
            yield ('%s %4s %-8s %-8s %11s %s %2s %5s %s\r\n' % tuple(p)).encode('utf8')

smtp = Controller(SaveMail(), hostname=s['SmtpServer'], port=25)
smtp.start()
logging.basicConfig(level=logging.WARNING)
authorizer = DummyAuthorizer()
authorizer.add_user(s['FtpUser'], s['FtpPassword'], ftproot, perm='elr')
FTPHandler.authorizer = authorizer
FTPHandler.abstracted_fs = FixedColumnsFS
url = urlparse(s['FtpUrl'])
ftp = FTPServer((url.hostname, url.port or 21), FTPHandler)
print('ready', flush=True)
try:
    ftp.serve_forever()
finally:
    smtp.stop()
