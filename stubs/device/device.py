#!/usr/bin/env python3
"""Stand-in for the serial data logger (the device itself can't be had here).

Serves the logger's protocol on a pseudo-terminal whose slave is linked at the given path
(default /dev/ttyUSB0):
  "Handshake"                   -> 'H', record count (4 bytes, big-endian), sensor count, (sn, g) per channel
  0x67, start(4, BE, from 1), 0, 0, 0, count
                                -> count records (4-byte time, then one BE value per channel, 2 or 4 bytes),
                                   followed by the CRC-32 of all of it, 4 bytes little-endian
  "Erasechip"                   -> "Erasechip", and the records are gone
Channels and records are computed from a data file (default records.json beside this file).
Usage: device.py [LINK] [DATAFILE]
"""
import datetime, json, os, select, signal, struct, sys, tty, zlib

here = os.path.dirname(os.path.abspath(__file__))
link = sys.argv[1] if len(sys.argv) > 1 else '/dev/ttyUSB0'
with open(sys.argv[2] if len(sys.argv) > 2 else os.path.join(here, 'records.json')) as f:
    data = json.load(f)
channels = data['channels']
records = data['records']
first = datetime.datetime.strptime(data['first'], '%Y-%m-%d %H:%M')
step = datetime.timedelta(minutes=data['step_minutes'])


def header():
    out = b'H' + struct.pack('>IB', records, len(channels))
    return out + b''.join(bytes([c['sn'], c['g']]) for c in channels)


def record(i):
    """Record i (from 1): its time, then each channel's value by the channel's rule."""
    t = first + (i - 1) * step
    out = bytes([((t.year - 2017) << 4) | t.month, t.day, t.hour, t.minute])
    for c in channels:
        v = int(eval(c['value'], {}, {'i': i})) & (0xFFFF if c['width'] == 2 else 0xFFFFFFFF)
        out += struct.pack('>H' if c['width'] == 2 else '>I', v)
    return out


def read(start, count):
    body = b''.join(record(i) for i in range(start, min(start + count, records + 1)))
    return body + struct.pack('<I', zlib.crc32(body))


def answer(buf):
    """Answers the complete requests at the front of buf; returns (reply, rest of buf)."""
    global records
    if buf[:1] == b'\x67':
        if len(buf) < 9:
            return b'', buf
        start, count = struct.unpack('>I', buf[1:5])[0], buf[8]
        return read(start, count), buf[9:]
    for word in (b'Handshake', b'Erasechip'):
        if buf[:len(word)] == word:
            if word == b'Handshake':
                return header(), buf[len(word):]
            records = 0
            return word, buf[len(word):]
        if word.startswith(buf):
            return b'', buf
    return b'', buf[1:]


def main():
    master, slave = os.openpty()
    tty.setraw(slave)
    if os.path.lexists(link):
        os.remove(link)
    os.symlink(os.ttyname(slave), link)
    signal.signal(signal.SIGTERM, lambda *a: sys.exit(0))
    print('device on %s (%s): %d records, %d channels' % (link, os.ttyname(slave), records, len(channels)), flush=True)
    buf = b''
    try:
        while True:
            select.select([master], [], [])
            buf += os.read(master, 4096)
            while buf:
                reply, rest = answer(buf)
                if rest == buf:
                    break
                buf = rest
                if reply:
                    os.write(master, reply)
    finally:
        if os.path.islink(link):
            os.remove(link)


if __name__ == '__main__':
    main()
