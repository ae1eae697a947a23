#!/usr/bin/env python3
"""Stand-in for the projector (a device), for the service tool and LD_CALIB.exe.

It answers the frames both programs send, on TCP at 127.0.0.1 (DC mode) and on a
pseudo-terminal linked at a serial port name (LV mode), and keeps the state those
frames read and write: power state, model name, the 1024-byte LD EEPROM, hour
counters, MCGD and home-position blocks, light on/off and the colour sensor.
Frames: 2 command bytes, 2 zero bytes, a length byte, the data, a checksum (low byte
of the sum of all before it). Replies: first byte + 0x20, the second byte, 2 zero
bytes, length, data, checksum. "rslog off\\r\\n" is answered "<ok>\\n".
With --state FILE it writes its state there, a key=value line each, after every frame.
Mono's SerialPort needs ptyshim.so (LD_PRELOAD) to open a pseudo-terminal.
"""
import argparse
import os
import pty
import selectors
import socket
import sys
import time
import tty

STANDBY, LAMP_WARM, LAMP_ON, COOLING, POWER_SAVE = 0, 3, 4, 5, 15
WARM_SECONDS, COOL_SECONDS = 3, 5
HOUR_LAMP, HOUR_FILTER, HOUR_PJ, HOUR_DIFFUSER, HOUR_PHOSPHER = 2, 3, 5, 0x0E, 0x0F


class Projector:
    def __init__(self, model, power, state_file):
        self.model = model
        self.power = power
        self.since = time.monotonic()
        self.light = False
        self.hours = {HOUR_LAMP: 0, HOUR_FILTER: 0, HOUR_PJ: 0, HOUR_DIFFUSER: 0, HOUR_PHOSPHER: 0}
        self.blocks = {}
        self.serial_number = ""
        self.lens_center_stored = 0
        self.memory_copies = 0
        self.state_file = state_file
        # The LD driver image: LDY table from Y, LDB table from 800, 64 little-endian words.
        y = 870 if model.startswith("NC1101L-A") else 1023
        self.eeprom = bytearray(1024)
        for i in range(32):
            self.set_word(i, round(y * (32 - i) / 32))
            self.set_word(32 + i, round(800 * (32 - i) / 32))
        self.save()

    def word(self, i):
        return self.eeprom[2 * i] | self.eeprom[2 * i + 1] << 8

    def set_word(self, i, value):
        self.eeprom[2 * i:2 * i + 2] = bytes((value & 0xFF, value >> 8))

    def status(self):
        elapsed = time.monotonic() - self.since
        if self.power == LAMP_WARM and elapsed >= WARM_SECONDS:
            self.power = LAMP_ON
        elif self.power == COOLING and elapsed >= COOL_SECONDS:
            self.power = STANDBY
            self.light = False
        return self.power

    def set_power(self, state):
        self.power = state
        self.since = time.monotonic()

    def sensor(self, color):
        if not self.light:
            return 0
        y = self.word(0)
        return {1: y * 9 // 10, 2: y, 7: self.word(32)}.get(color, 0)

    def save(self):
        if not self.state_file:
            return
        state = {
            "model": self.model, "power": self.status(), "light": int(self.light),
            "eeprom": self.eeprom.hex(), "serial_number": self.serial_number,
            "lens_center_stored": self.lens_center_stored, "memory_copies": self.memory_copies,
        }
        state.update(("hour%02X" % k, v) for k, v in self.hours.items())
        state.update(("block" + k, v.hex()) for k, v in self.blocks.items())
        tmp = self.state_file + ".tmp"
        with open(tmp, "w") as f:
            f.writelines("%s=%s\n" % kv for kv in state.items())
        os.replace(tmp, self.state_file)

    def answer(self, frame, dc):
        """Returns the reply data for one checked frame, or None when it has no answer."""
        cmd, d = (frame[0], frame[1]), frame[5:-1]
        if cmd == (0x00, 0xBF):
            return bytes((0x02, self.status())) + bytes(14)
        if cmd == (0x00, 0x85) and d[:1] == b"\x01":
            return bytes(5) + bytes((self.status(),)) + bytes(10)
        if cmd == (0x00, 0x85) and d[:1] == b"\x04":
            return self.model.encode("ascii")[:32].ljust(32, b"\0")
        if cmd == (0x02, 0x00):
            if self.status() in (STANDBY, POWER_SAVE):
                self.set_power(LAMP_WARM)
            return b""
        if cmd == (0x02, 0x01):
            if self.status() in (LAMP_WARM, LAMP_ON):
                self.set_power(COOLING)
            return b""
        if cmd == (0x01, 0xCE) and d[:1] == b"\x31":
            if self.status() == POWER_SAVE:
                self.set_power(STANDBY)
            return b"\x31\x00"
        if cmd == (0x01, 0xCE) and d[:1] == b"\x47" or cmd == (0x01, 0xDE):
            self.lens_center_stored += 1
            return b"\x47\x00" if cmd[1] == 0xCE else b"\x00"
        if cmd in ((0x03, 0xCC), (0x03, 0x10)):
            return b"\x00\x00"
        if cmd == (0x01, 0xE2):
            return b"\x00"
        if cmd == (0x03, 0xC9):
            return d[:1] + b"\x00"
        if cmd == (0x03, 0x8B):
            self.hours[d[0]] = int.from_bytes(d[1:5], "little")
            return d[:1] + b"\x00"
        if cmd == (0x03, 0x8A):
            data = bytearray(98)
            for item, at in ((HOUR_LAMP, 82), (HOUR_FILTER, 86), (HOUR_PJ, 94)):
                data[at:at + 4] = self.hours[item].to_bytes(4, "little")
            return bytes(data)
        if cmd in ((0x03, 0x9D), (0x03, 0x9E)):
            item = HOUR_DIFFUSER if cmd[1] == 0x9D else HOUR_PHOSPHER
            return self.hours[item].to_bytes(4, "little") + bytes(4)
        if cmd == (0x01, 0xFC):
            self.blocks[d[:4].hex()] = bytes(d[7:7 + d[4]])
            return d[:7] + b"\x00"
        if cmd == (0x01, 0xFB):
            return self.blocks.get(d[:4].hex(), bytes(d[4])).ljust(d[4], b"\0")
        if cmd == (0x01, 0xDD):
            self.serial_number = d[:16].rstrip(b"\0").decode("latin-1")
            return b"\x00"
        if cmd == (0x03, 0xCD):
            self.light = d[0] == 1
            return d[:1] + b"\x00"
        if cmd == (0x03, 0x2F):
            self.light = d[1] == 1
            return d[:1] + b"\x00"
        if cmd == (0x01, 0xDC) and d[:1] == b"\x00":
            return self.ld_driver(d, dc)
        return None

    def ld_driver(self, d, dc):
        unit, sub, payload = d[6], d[7], b""
        if (unit, sub) == (0xA0, 0xA7):
            addr, n = int.from_bytes(d[8:12], "big"), int.from_bytes(d[12:14], "big")
            payload = bytes(self.eeprom[addr:addr + n])
        elif (unit, sub) == (0xA0, 0xA6):
            addr, n = int.from_bytes(d[8:12], "big"), int.from_bytes(d[12:14], "big")
            self.eeprom[addr:addr + n] = d[14:14 + n]
        elif (unit, sub) == (0xA0, 0xA9):
            self.memory_copies += 1
        elif (unit, sub) == (0x80, 0xFF):
            payload = self.sensor(d[9]).to_bytes(2, "big")
        elif (unit, sub) not in ((0xA0, 0xA5), (0xA0, 0xA8), (0x80, 0x04)):
            return None
        # DC replies echo the unit (+1) and the sub-command; LV replies do not.
        return (bytes((0x01, unit | 0x01, sub, 0x00)) if dc else b"\x01\x00") + payload


def checksum(data):
    return sum(data) & 0xFF


class Link:
    """One byte stream (a TCP connection or the pty) with its unread input."""

    def __init__(self, projector, dc, write):
        self.projector, self.dc, self.write, self.buf = projector, dc, write, b""

    def feed(self, data):
        self.buf += data
        while self.buf:
            if self.buf[:1] == b"r":
                if len(self.buf) < 11:
                    return
                self.buf = self.buf[11:]
                self.write(b"<ok>\n")
                continue
            if len(self.buf) < 5 or len(self.buf) < 6 + self.buf[4]:
                return
            size = 6 + self.buf[4]
            frame, self.buf = self.buf[:size], self.buf[size:]
            if checksum(frame[:-1]) != frame[-1] or frame[2:4] != b"\0\0":
                print("bad frame:", frame.hex(" "), file=sys.stderr, flush=True)
                continue
            data = self.projector.answer(frame, self.dc)
            if data is None:
                print("no answer for:", frame.hex(" "), file=sys.stderr, flush=True)
                continue
            reply = bytes((frame[0] + 0x20, frame[1], 0, 0, len(data))) + data
            self.projector.save()
            self.write(reply + bytes((checksum(reply),)))


def main():
    ap = argparse.ArgumentParser(description=__doc__.splitlines()[0])
    ap.add_argument("--model", default="PH1202HL")
    ap.add_argument("--power", choices=("standby", "on", "save"), default="standby")
    ap.add_argument("--tcp-port", type=int, default=43728)
    ap.add_argument("--serial", default="/dev/ttyUSB0", help="link made to the pty; '' for none")
    ap.add_argument("--state", default="", help="file of the state (key=value lines), written after each frame")
    args = ap.parse_args()
    power = {"standby": STANDBY, "on": LAMP_ON, "save": POWER_SAVE}[args.power]
    projector = Projector(args.model, power, args.state)
    sel = selectors.DefaultSelector()

    server = socket.create_server(("127.0.0.1", args.tcp_port), reuse_port=False)
    server.setsockopt(socket.SOL_SOCKET, socket.SO_REUSEADDR, 1)
    sel.register(server, selectors.EVENT_READ, "accept")
    if args.serial:
        master, slave = pty.openpty()
        tty.setraw(slave)
        if os.path.lexists(args.serial):
            os.remove(args.serial)
        os.symlink(os.ttyname(slave), args.serial)
        sel.register(master, selectors.EVENT_READ, Link(projector, False, lambda b: os.write(master, b)))
    print("projector ready: %s, tcp 127.0.0.1:%d, serial %s" % (args.model, args.tcp_port, args.serial or "-"), flush=True)
    try:
        while True:
            for key, _ in sel.select():
                if key.data == "accept":
                    conn, _ = server.accept()
                    sel.register(conn, selectors.EVENT_READ, Link(projector, True, conn.sendall))
                    continue
                try:
                    data = os.read(key.fd, 4096) if isinstance(key.fileobj, int) else key.fileobj.recv(4096)
                except OSError:
                    data = b"" if not isinstance(key.fileobj, int) else None
                if data is None:
                    continue
                if not data:
                    sel.unregister(key.fileobj)
                    key.fileobj.close()
                    continue
                key.data.feed(data)
    except KeyboardInterrupt:
        pass
    finally:
        if args.serial and os.path.islink(args.serial):
            os.remove(args.serial)


if __name__ == "__main__":
    main()
