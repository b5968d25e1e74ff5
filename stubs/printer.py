#!/usr/bin/env python3
"""Stand-in for the serial receipt printer, a device these machines lack.

Opens a pseudo-terminal, links PORT (COM1 unless told otherwise) to its slave side, keeps the
slave open itself so the program can open and close the port for every ticket, and appends every
byte it receives to FILE (printed.txt unless told otherwise) until it is ended.
Usage: python3 stubs/printer.py [PORT [FILE]]
"""
import os, signal, sys, tty

port = sys.argv[1] if len(sys.argv) > 1 else 'COM1'
out = sys.argv[2] if len(sys.argv) > 2 else 'printed.txt'
master, slave = os.openpty()
tty.setraw(slave)
if os.path.lexists(port):
    os.remove(port)
os.symlink(os.ttyname(slave), port)
signal.signal(signal.SIGTERM, lambda *_: sys.exit(0))
try:
    with open(out, 'ab') as f:
        while True:
            f.write(os.read(master, 4096))
            f.flush()
finally:
    os.remove(port)
