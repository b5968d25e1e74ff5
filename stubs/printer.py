#!/usr/bin/env python3
"""Stand-in for the serial receipt printer, a device these machines lack.

Opens a pseudo-terminal, links PORT (COM1 unless told otherwise) to its slave side, keeps the
slave open itself so the program can open and close the port for every ticket, and appends every
byte it receives to FILE (printed.txt unless told otherwise) until it is ended. Told BYTES, it
takes that many bytes and then no more, as if out of paper, so the program sees DSR drop once the
pseudo-terminal's buffer is full.
Usage: python3 stubs/printer.py [PORT [FILE [BYTES]]]
"""
import os, signal, sys, tty

port = sys.argv[1] if len(sys.argv) > 1 else 'COM1'
out = sys.argv[2] if len(sys.argv) > 2 else 'printed.txt'
left = int(sys.argv[3]) if len(sys.argv) > 3 else -1
master, slave = os.openpty()
tty.setraw(slave)
if os.path.lexists(port):
    os.remove(port)
os.symlink(os.ttyname(slave), port)
signal.signal(signal.SIGTERM, lambda *_: sys.exit(0))
try:
    with open(out, 'ab') as f:
        while left != 0:
            data = os.read(master, 4096 if left < 0 else left)
            f.write(data)
            f.flush()
            if left > 0:
                left -= len(data)
        signal.pause()
finally:
    os.remove(port)
