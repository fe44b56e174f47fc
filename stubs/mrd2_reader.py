#!/usr/bin/env python3
"""Stand-in for the MRD2 Microreader, an RFID reader: a device that is not here.

It makes a pseudo-terminal in raw mode, links COMn (default COM1) to it in the folder it is
given, and answers the reader's frames there until it is stopped. It keeps the reader's settings
and the pages of one tag of each kind, and computes every answer from the frame it got.

    python3 mrd2_reader.py FOLDER [COMn]

Frames both ways are 01, length L, L bytes, BCC (the XOR of the length byte and the L bytes); a
frame with a wrong BCC gets no answer. A single byte 13 (XOFF) pauses the output until 11 (XON).
The first byte of the L bytes picks the protocol: 83 setup, 80 to 82 Easy Code Mode (when the
device byte has bit 7 clear), any other with bit 7 set Bit Sequence, the rest Legacy.
"""
import os
import select
import signal
import sys
import time
import tty

XON, XOFF = 0x11, 0x13
HOST_ERROR_UNKNOWN_COMMAND = 0x03
HOST_ERROR_UNKNOWN_DEVICE = 0x05
HOST_ERROR_PARAMETER = 0x09
NO_TRANSPONDER = 0x20
REPEAT_SECONDS = 0.2

# The reader's settings by setup parameter, with values that the program shows as valid.
SETTINGS = {
    0x00: "010A", 0x01: "0201", 0x02: "0102", 0x03: "0000123456789ABC",
    0x04: "0578055000950155", 0x06: "012C06A403E803E8", 0x08: "00C800C8019000C8",
    0x0A: "0190019000C800C8019000C801900190", 0x0C: "012C012C00C800C8019000C8012C012C",
    0x11: "0032", 0x13: "0014", 0x20: "01", 0x21: "01", 0x23: "00", 0x24: "00", 0x25: "00",
    0x40: "01", 0x45: "64", 0x46: "00", 0x47: "00", 0x48: "01", 0x49: "00", 0x4A: "00",
    0x4B: "00", 0x4C: "00", 0x4D: "00", 0xF0: b"Dec 01 2026 - 10:00:00".hex(),
}
LOW_BIT_FREQUENCY = 0x41


def xor(data):
    value = 0
    for byte in data:
        value ^= byte
    return value


def frame(payload):
    body = bytes([len(payload)]) + bytes(payload)
    return b"\x01" + body + bytes([xor(body)])


def crc16(data):
    """The tags' CRC: polynomial 8408 (reflected), starting at zero, low byte first."""
    crc = 0
    for byte in data:
        crc ^= byte
        for _ in range(8):
            crc = (crc >> 1) ^ 0x8408 if crc & 1 else crc >> 1
    return bytes([crc & 0xFF, crc >> 8])


class Tag:
    def __init__(self, ident, page_size):
        self.id = bytes.fromhex(ident)
        self.page_size = page_size
        self.pages = {}

    @property
    def crc_id(self):
        return crc16(self.id) + self.id

    def page(self, number):
        return self.pages.get(number, bytes(self.page_size))

    def write(self, number, data):
        # Fewer bytes than a page (PaLFI pages 1 and 2 take one) fill its low end.
        self.pages[number] = bytes(self.page_size - len(data)) + data[:self.page_size]


class Reader:
    def __init__(self):
        self.settings = {code: bytearray.fromhex(value) for code, value in SETTINGS.items()}
        self.trim = 0
        self.ro = Tag("3412CDAB78563412", 10)
        self.rw = {1: Tag("0011223344556677", 10), 17: Tag("8899AABBCCDDEEFF", 10)}
        for tag in self.rw.values():
            tag.write(0, tag.crc_id)
        self.mpt = Tag("0102030405060708", 10)
        self.hdx = Tag("2143658709BADCFE", 4)
        self.hdx.uid = bytes.fromhex("A1B2C3D4E5F6")
        self.hdx.config = bytes.fromhex("0103")
        self.palfi = Tag("5566778899AABBCC", 5)
        self.palfi.address = 0x5A
        self.battery = 0x40

    def frequency(self):
        hertz = 134200 - 20 * self.trim
        return hertz.to_bytes(3, "big")

    def answer(self, payload):
        """The answer's payload to a frame's payload, and whether a continuous mode repeats it."""
        first = payload[0]
        try:
            if first == 0x83:
                return self.setup(payload[1], payload[2:]), False
            if first in (0x80, 0x81, 0x82) and not payload[1] & 0x80:
                return self.easy_code(payload[1], payload[2], payload[3:]), first != 0x80
            if first & 0x80:
                return self.bit_sequence(payload[-1]), False
            return self.legacy(payload), first & 3 in (1, 2)
        except IndexError:
            return bytes([HOST_ERROR_PARAMETER, 0]), False

    def setup(self, code, values):
        if code == LOW_BIT_FREQUENCY:
            return self.frequency()
        stored = self.settings.get(code)
        if stored is None:
            return bytes([HOST_ERROR_UNKNOWN_COMMAND, 0])
        if values and values != b"\xff":
            if len(values) != len(stored):
                return bytes([HOST_ERROR_PARAMETER, 0])
            stored[:] = values
        return bytes(stored)

    def raw_status(self, data):
        if self.settings[0x4B][0] == 1:
            return bytes([0, 0x90]) + self.frequency() + data
        return bytes([0, 0x80]) + data

    def easy_code(self, device_byte, command, params):
        device = device_byte & 0x3F
        if device == 0:
            data = self.ro.crc_id if command == 0 else HOST_ERROR_UNKNOWN_COMMAND
        elif device in self.rw:
            data = self.read_write(self.rw[device], command, params)
        elif device == 2:
            data = self.multipage(command, params)
        elif device == 3:
            data = self.hdx_plus(command, params)
        elif device == 7:
            data = self.palfi_tag(command, params)
        else:
            data = HOST_ERROR_UNKNOWN_DEVICE
        if isinstance(data, int):
            return bytes([data, 0])
        if device_byte & 0x40:
            return self.raw_status(data)
        return bytes([0, 0]) + data

    def read_write(self, tag, command, params):
        if command == 0x00:
            return tag.page(0)
        if command == 0x11:  # keyword, password, 10 bytes
            tag.write(0, params[2:12])
            return tag.page(0)
        if command == 0x15:  # keyword, password, 8 ID bytes; the reader adds the CRC
            tag.write(0, crc16(params[2:10]) + params[2:10])
            return tag.page(0)
        return HOST_ERROR_UNKNOWN_COMMAND

    def multipage(self, command, params):
        if command not in (0x00, 0x01, 0x11, 0x15, 0x20):
            return HOST_ERROR_UNKNOWN_COMMAND
        page = params[0] if command else 1
        if command == 0x11:
            self.mpt.write(page, params[1:11])
        elif command == 0x15:
            self.mpt.write(page, crc16(params[1:9]) + params[1:9])
        return self.mpt.page(page) + bytes([page])

    def hdx_plus(self, command, params):
        tag = self.hdx
        if command in (0x02, 0x04, 0x12, 0x14, 0x22):  # selective: the tag's UID comes first
            if params[:6] != tag.uid:
                return NO_TRANSPONDER
            params = params[6:]
        if command in (0x00, 0x17):
            if command == 0x17:  # Write AID
                tag.id = params[:8]
            return tag.crc_id
        if command in (0x01, 0x02):
            return tag.page(params[0])
        if command in (0x03, 0x04):
            return tag.page(params[0]) + tag.page(params[0] + 1)
        if command == 0x05:
            return tag.uid
        if command in (0x06, 0x16):
            if command == 0x16:
                tag.config = params[:2]
            return tag.config
        if command in (0x11, 0x12):
            tag.write(params[0], params[1:5])
            return b""
        if command in (0x13, 0x14):
            tag.write(params[0], params[1:5])
            tag.write(params[0] + 1, params[5:9])
            return b""
        if command == 0x36:  # successive approximation: the reader takes the trim
            self.trim = params[0]
            return b""
        if command in (0x20, 0x22, 0x37):
            return b""
        if command == 0x18:
            return params[:10]
        if command == 0x19:
            return params[:1]
        return HOST_ERROR_UNKNOWN_COMMAND

    def palfi_tag(self, command, params):
        tag = self.palfi
        if command in (0x02, 0x12, 0x22, 0x24):  # selective: the tag's address comes first
            if params[0] != tag.address:
                return NO_TRANSPONDER
            params = params[1:]
        if command in (0x11, 0x12):
            tag.write(params[0], params[1:])
        if command in (0x01, 0x02, 0x11, 0x12, 0x20, 0x22, 0x23, 0x24):
            return tag.page(params[0]) + bytes([params[0]])
        if command == 0x35:  # MSP access: 6 data bytes and the access time
            return params[:6]
        if command == 0x33:
            return bytes([self.battery])
        if command == 0x34:
            self.battery = 0xFF
            return b""
        return HOST_ERROR_UNKNOWN_COMMAND

    def bit_sequence(self, expected):
        count = 10 if expected == 0xFF else expected
        data = (self.hdx.crc_id * (count // 10 + 1))[:count]
        return self.raw_status(data)

    def legacy(self, payload):
        command = payload[0]
        if command & 3 == 3:
            return bytes([0x20]) + bytes(self.settings[0x00])
        if command & 0x40:
            # Command field 2, the power bytes and the special write timings come before the data.
            at = 1 + (command >> 7 & 1) + (command >> 3 & 1) + (command >> 4 & 1) + (command >> 5 & 1)
            if command & 0x80 and payload[1] & 1:
                at += 8
            data = payload[at + 1:at + 1 + payload[at]]
            self.rw[1].write(0, data)
            return bytes([0x1D]) + data
        return bytes([0x1C]) + self.ro.id + crc16(self.ro.id)


def serve(master, reader):
    received = b""
    started = 0.0
    paused = False
    held = b""
    repeat = None
    due = 0.0
    while True:
        ready, _, _ = select.select([master], [], [], 0.02)
        now = time.monotonic()
        if ready:
            if not received:
                started = now
            received += os.read(master, 4096)
        while received:
            if received[0] in (XON, XOFF):
                paused = received[0] == XOFF
                received = received[1:]
            elif received[0] != 0x01:
                received = received[1:]
            elif len(received) < 2 or len(received) < received[1] + 3:
                # An unfinished frame is dropped when the rest does not come.
                if now - started > 0.5:
                    received = received[1:]
                    started = now
                    continue
                break
            else:
                length = received[1]
                body, check = received[1:length + 2], received[length + 2]
                received = received[length + 3:]
                started = now
                repeat = None
                if xor(body) == check and length:
                    payload, repeats = reader.answer(body[1:])
                    held += frame(payload)
                    if repeats:
                        repeat, due = frame(payload), now + REPEAT_SECONDS
        if repeat and now >= due:
            due = now + REPEAT_SECONDS
            if not paused:
                held += repeat
        if held and not paused:
            os.write(master, held)
            held = b""


def main():
    folder = sys.argv[1]
    link = os.path.join(folder, sys.argv[2] if len(sys.argv) > 2 else "COM1")
    master, slave = os.openpty()
    tty.setraw(slave)
    # The stand-in keeps the terminal's own end open, so that it lives on while the program
    # closes and opens the port.
    if os.path.lexists(link):
        os.remove(link)
    os.symlink(os.ttyname(slave), link)
    signal.signal(signal.SIGTERM, lambda *_: sys.exit(0))
    try:
        serve(master, Reader())
    finally:
        os.remove(link)


if __name__ == "__main__":
    main()
