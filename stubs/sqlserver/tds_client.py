# Stand-in for the client half of SQL Server's native client library (the part sqlcmd uses):
# a minimal TDS 7.4 client for the SQL Server stand-in (tds_server.py), used by the sqlcmd
# stand-in and by the stand-in's tests. See README.md beside this file.
# It speaks only what tds_server.py sends (no encryption, SQL logins, SQL batches).

import datetime
import decimal
import socket
import struct

TDS_VERSION = 0x74000004
EPOCH_1900 = datetime.datetime(1900, 1, 1)


class TdsClientError(Exception):
    def __init__(self, messages):
        self.messages = messages
        Exception.__init__(self, "; ".join(m["text"] for m in messages if m["error"]) or
                           "TDS error")


def _ucs2(s):
    return s.encode("utf-16-le")


class Connection(object):
    def __init__(self, host="127.0.0.1", port=1433, user="", password="", database="master",
                 app="sqlcmd", timeout=30.0):
        self.sock = socket.create_connection((host, port), timeout=timeout)
        self.sock.settimeout(None)
        self.packet_size = 4096
        self.pktid = 1
        self._prelogin()
        self.messages = []
        self._login(user, password, database, app, host)

    # ---- packets ----------------------------------------------------------------------------

    def _send(self, typ, data):
        maxpay = self.packet_size - 8
        chunks = [data[i:i + maxpay] for i in range(0, len(data), maxpay)] or [b""]
        out = bytearray()
        for i, ch in enumerate(chunks):
            last = i == len(chunks) - 1
            out += struct.pack(">BBHHBB", typ, 1 if last else 0, len(ch) + 8, 0, self.pktid, 0)
            self.pktid = (self.pktid + 1) % 256
            out += ch
        self.sock.sendall(bytes(out))

    def _recv_exact(self, n):
        buf = bytearray()
        while len(buf) < n:
            c = self.sock.recv(n - len(buf))
            if not c:
                raise TdsClientError([{"error": True, "number": 0, "class": 20, "state": 0,
                                       "text": "The server closed the connection."}])
            buf += c
        return bytes(buf)

    def _recv_msg(self):
        parts = []
        while True:
            hdr = self._recv_exact(8)
            _typ, status, length = struct.unpack(">BBH", hdr[:4])
            parts.append(self._recv_exact(length - 8))
            if status & 1:
                return b"".join(parts)

    # ---- PRELOGIN / LOGIN7 ------------------------------------------------------------------

    def _prelogin(self):
        items = [(0, struct.pack(">BBHH", 11, 0, 0, 0)), (1, b"\x02"), (2, b"\x00"),
                 (3, struct.pack(">I", 0)), (4, b"\x00")]
        head_len = 5 * len(items) + 1
        head, body = bytearray(), bytearray()
        for tok, val in items:
            head += struct.pack(">BHH", tok, head_len + len(body), len(val))
            body += val
        self._send(0x12, bytes(head) + b"\xff" + bytes(body))
        self._recv_msg()

    def _login(self, user, password, database, app, server):
        host = socket.gethostname()[:128]
        pw = bytes((((b << 4) & 0xF0) | (b >> 4)) ^ 0xA5 for b in _ucs2(password))
        fields = [_ucs2(host), _ucs2(user), pw, _ucs2(app), _ucs2(server), b"",
                  _ucs2("tds_client"), b"", _ucs2(database)]
        fixed_len = 94
        offs = bytearray()
        data = bytearray()
        pos = fixed_len
        for f in fields:
            offs += struct.pack("<HH", pos + len(data), len(f) // 2)
            data += f
        offs += b"\x00" * 6                                   # ClientID
        offs += struct.pack("<HH", pos + len(data), 0)        # SSPI
        offs += struct.pack("<HH", pos + len(data), 0)        # AtchDBFile
        offs += struct.pack("<HH", pos + len(data), 0)        # ChangePassword
        offs += struct.pack("<I", 0)                          # cbSSPILong
        head = struct.pack("<IIIIII", 0, TDS_VERSION, 4096, 0x07000000, 0, 0)
        head += bytes([0xE0, 0x03, 0x00, 0x00])               # option flags 1-3
        head += struct.pack("<iI", 0, 0x0409)
        pkt = bytearray(head + offs + data)
        struct.pack_into("<I", pkt, 0, len(pkt))
        self._send(0x10, bytes(pkt))
        res = self._read_response()
        if not res["loginack"]:
            raise TdsClientError(res["messages"])

    # ---- batches ----------------------------------------------------------------------------

    def execute(self, sql):
        """Runs one SQL batch. Returns {'results': [(columns, rows, rowcount)], 'messages': [..],
        'counts': [...], 'error': bool}."""
        headers = struct.pack("<IIHQI", 22, 18, 2, 0, 1)
        self._send(1, headers + _ucs2(sql))
        return self._read_response()

    def close(self):
        try:
            self.sock.close()
        except OSError:
            pass

    # ---- token stream -------------------------------------------------------------------------

    def _read_response(self):
        data = self._recv_msg()
        res = {"results": [], "messages": [], "counts": [], "error": False, "loginack": False}
        p = 0
        cols = None
        rows = None
        while p < len(data):
            tok = data[p]
            p += 1
            if tok == 0x81:                       # COLMETADATA
                n = struct.unpack_from("<H", data, p)[0]
                p += 2
                cols = []
                for _ in range(n if n != 0xFFFF else 0):
                    p += 4 + 2                    # user type, flags
                    col, p = _read_typeinfo(data, p)
                    ln = data[p]
                    col["name"] = data[p + 1:p + 1 + 2 * ln].decode("utf-16-le")
                    p += 1 + 2 * ln
                    cols.append(col)
                rows = []
                res["results"].append((cols, rows))
            elif tok == 0xD1:                     # ROW
                row = []
                for c in cols:
                    v, p = _read_value(data, p, c)
                    row.append(v)
                rows.append(row)
            elif tok in (0xAA, 0xAB):             # ERROR / INFO
                ln = struct.unpack_from("<H", data, p)[0]
                body = data[p + 2:p + 2 + ln]
                p += 2 + ln
                number, state, cls = struct.unpack_from("<iBB", body, 0)
                tl = struct.unpack_from("<H", body, 6)[0]
                text = body[8:8 + 2 * tl].decode("utf-16-le")
                q = 8 + 2 * tl
                sl = body[q]
                server = body[q + 1:q + 1 + 2 * sl].decode("utf-16-le")
                m = {"error": tok == 0xAA and cls > 10, "number": number, "state": state,
                     "class": cls, "text": text, "server": server}
                res["messages"].append(m)
                if m["error"]:
                    res["error"] = True
            elif tok == 0xAD:                     # LOGINACK
                ln = struct.unpack_from("<H", data, p)[0]
                p += 2 + ln
                res["loginack"] = True
            elif tok == 0xE3:                     # ENVCHANGE
                ln = struct.unpack_from("<H", data, p)[0]
                body = data[p + 2:p + 2 + ln]
                p += 2 + ln
                if body[0] == 4:
                    l1 = body[1]
                    self.packet_size = int(body[2:2 + 2 * l1].decode("utf-16-le"))
            elif tok in (0xFD, 0xFE, 0xFF):       # DONE, DONEPROC, DONEINPROC
                status, _cmd, count = struct.unpack_from("<HHQ", data, p)
                p += 12
                if status & 0x10:
                    res["counts"].append(count)
                if status & 0x02:
                    res["error"] = True
            elif tok == 0x79:                     # RETURNSTATUS
                p += 4
            elif tok == 0xA9:                     # ORDER
                ln = struct.unpack_from("<H", data, p)[0]
                p += 2 + ln
            else:
                raise TdsClientError([{"error": True, "number": 0, "class": 20, "state": 0,
                                       "text": "Unexpected TDS token 0x%02X." % tok}])
        return res


def _read_typeinfo(d, p):
    kind = d[p]
    p += 1
    col = {"kind": kind}
    if kind in (0x26, 0x68, 0x6D, 0x6F, 0x6E, 0x24):
        col["size"] = d[p]
        p += 1
    elif kind in (0x6C, 0x6A):
        col["size"], col["prec"], col["scale"] = d[p], d[p + 1], d[p + 2]
        p += 3
    elif kind in (0xE7, 0xEF, 0xA7, 0xAF):
        col["size"] = struct.unpack_from("<H", d, p)[0]
        p += 2 + 5
    elif kind in (0xA5, 0xAD):
        col["size"] = struct.unpack_from("<H", d, p)[0]
        p += 2
    elif kind in (0x30, 0x32, 0x34, 0x38, 0x3E, 0x3B, 0x3D, 0x7F):
        col["size"] = {0x30: 1, 0x32: 1, 0x34: 2, 0x38: 4, 0x3E: 8, 0x3B: 4, 0x3D: 8,
                       0x7F: 8}[kind]
        col["fixed"] = True
    else:
        raise TdsClientError([{"error": True, "number": 0, "class": 20, "state": 0,
                               "text": "Unsupported column type 0x%02X." % kind}])
    return col, p


def _read_value(d, p, c):
    kind = c["kind"]
    if kind in (0xE7, 0xEF, 0xA7, 0xAF, 0xA5, 0xAD):
        if c["size"] == 0xFFFF:
            total = struct.unpack_from("<Q", d, p)[0]
            p += 8
            if total == 0xFFFFFFFFFFFFFFFF:
                return None, p
            parts = []
            while True:
                n = struct.unpack_from("<I", d, p)[0]
                p += 4
                if n == 0:
                    break
                parts.append(d[p:p + n])
                p += n
            raw = b"".join(parts)
        else:
            n = struct.unpack_from("<H", d, p)[0]
            p += 2
            if n == 0xFFFF:
                return None, p
            raw = d[p:p + n]
            p += n
        if kind in (0xE7, 0xEF):
            return raw.decode("utf-16-le"), p
        if kind in (0xA7, 0xAF):
            return raw.decode("cp1252", "replace"), p
        return bytes(raw), p
    if c.get("fixed"):
        n = c["size"]
    else:
        n = d[p]
        p += 1
        if n == 0:
            return None, p
    raw = d[p:p + n]
    p += n
    if kind in (0x26, 0x30, 0x34, 0x38, 0x7F):
        return int.from_bytes(raw, "little", signed=(n != 1)), p
    if kind in (0x68, 0x32):
        return bool(raw[0]), p
    if kind in (0x6D, 0x3B, 0x3E):
        return struct.unpack("<f" if n == 4 else "<d", raw)[0], p
    if kind in (0x6F, 0x3D):
        if n == 8:
            days, ticks = struct.unpack("<iI", raw)
            return EPOCH_1900 + datetime.timedelta(days=days,
                                                   microseconds=round(ticks * 10 ** 6 / 300)), p
        days, mins = struct.unpack("<HH", raw)
        return EPOCH_1900 + datetime.timedelta(days=days, minutes=mins), p
    if kind in (0x6C, 0x6A):
        mag = int.from_bytes(raw[1:], "little")
        v = decimal.Decimal(mag).scaleb(-c["scale"])
        return (v if raw[0] == 1 else -v), p
    return bytes(raw), p
